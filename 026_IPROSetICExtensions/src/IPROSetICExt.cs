/*
 * Registers the executable path given as the first command-line argument as the open command for
 * every file extension listed in an extensions file found through a preferences folder. Main calls
 * SetAssociation, which gets the list from ReadICExtensions (which uses GetPrefsFolder to find the
 * file). For each extension it removes the current user's Explorer FileExts override, then
 * SetRegisterExtension maps the extension to a class name and SetAssociationToApplication writes
 * that class's Shell\Open\Command. Errors are reported in message boxes, and the exit code is 0 on
 * success or -1 otherwise.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;


namespace IPROSetICExtensions
{
	internal static class IPROSetICExt
	{
		[STAThread]
		public static int Main(string[] cmdArgs)
		{
			// With no argument, or when SetAssociation returns false, the process exits with -1.
			if (cmdArgs.Length > 0)
			{
				if (IPROSetICExt.SetAssociation(cmdArgs[0]))
				{
					return 0;
				}
			}
			return -1;
		}

		/// <summary>
		/// Causes the computer to reread the file associations table from the registry.
		/// </summary>
		/// <param name="wEventId">the event that has occurred</param>
		/// <param name="uFlags">Flag indicating the meaning of the dwItem1 and dwItem2 parameters.</param>
		/// <param name="dwItem1">First event-dependent value.</param>
		/// <param name="dwItem2">Second event-dependent value.</param>
		[DllImport("shell32.dll")]
		public static extern void SHChangeNotify(int wEventId, int uFlags, int dwItem1, int dwItem2);


		/// <summary>
		/// Set strApplication (path to .exe file) to Iron Cad extensions. 
		/// </summary>
		private static bool SetAssociation(string strApplication)
		{
			bool result = false;
			// When this returns null, reading Length below throws. The catch reports the error and
			// the method returns false.
			string[] strExtentions = ReadICExtensions();
			string strExt = null;
			string strApp = null;
		
			try
			{
				int loopTo = strExtentions.Length - 1;
				int i;
				for (i = 0; i <= loopTo; i++)
				{
					strExt = strExtentions[i];
					var subkey = My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\\\Microsoft\\\\Windows\\\\CurrentVersion\\\\Explorer\\\\FileExts\\\\" + strExt, true);
					if (!(subkey == null))
					{
						string[] subkeyNames = subkey.GetSubKeyNames();
						int loopTo1 = subkeyNames.Length - 1;
						int j;
						for (j = 0; j <= loopTo1; j++)
							subkey.DeleteSubKey(subkeyNames[j]);
						subkey.Close();
						My.MyProject.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\\\\Microsoft\\\\Windows\\\\CurrentVersion\\\\Explorer\\\\FileExts\\\\" + strExt, false);
					}
					strApp = SetRegisterExtension(strExt);
					// A failed association only shows a message. The loop carries on, and the
					// method still returns true.
					if (!SetAssociationToApplication(strApp, strApplication))
					{
						MessageBox.Show("Failed association to " + strApplication, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					}
				}
				result = true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MessageBox.Show("Error in SetAssociation for : " + strApplication + "\r\n" + ex.Message, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				ProjectData.ClearProjectError();
			}
			return result;
		}


		/// <summary>
		/// Associate a class to an application (.exe path file)
		/// </summary>
		/// <param name="strClassName">Class name</param>
		/// <param name="strProgram">Path to .exe file</param>
		private static bool SetAssociationToApplication(object strClassName, object strProgram)
		{
			bool result;
			RegistryKey keyProgram;
			RegistryKey keyShellOpen;
			try
			{
				// If the class key already exists, only its Shell\Open\Command default value is
				// rewritten, and its other values are left alone.
				keyProgram = My.MyProject.Computer.Registry.ClassesRoot.OpenSubKey(Conversions.ToString(strClassName), true);
				if (keyProgram == null)
				{
					keyProgram = Registry.ClassesRoot.CreateSubKey(Conversions.ToString(strClassName));
					keyProgram.SetValue("", strClassName);
					keyShellOpen = Registry.ClassesRoot.CreateSubKey(Conversions.ToString(Operators.ConcatenateObject(strClassName, "\\Shell\\Open\\Command")), RegistryKeyPermissionCheck.ReadWriteSubTree);
					// The program path is written unquoted, followed by a quoted %1. For example,
					// C:\app.exe becomes C:\app.exe "%1".
					keyShellOpen.SetValue("", Operators.ConcatenateObject(strProgram, " \"%1\""));
					result = true;
				}
				else
				{
					keyShellOpen = keyProgram.OpenSubKey("Shell\\Open\\Command", true);

					if (!(keyShellOpen == null))
					{
						keyShellOpen.SetValue("", Operators.ConcatenateObject(strProgram, " \"%1\""));
						keyShellOpen.Close();
						result = true;
					}
					else
					{
						keyShellOpen = keyProgram.CreateSubKey("Shell\\Open\\Command", RegistryKeyPermissionCheck.ReadWriteSubTree);
						keyShellOpen.SetValue("", Operators.ConcatenateObject(strProgram, " \"%1\""));
						keyShellOpen.Close();
						result = true;
					}
				}

				// Causes the computer to reread the file associations table from the registry.
				SHChangeNotify(134217728, 0, 0, 0);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				// Any registry exception turns into false, which the caller reports in a message
				// box.
				result = false;
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// If strExt isn't declared in registry or isn't an Iron Cad file Extension, we declare strExt as Iron Cad file Extension.
		/// </summary>
		/// <param name="strExt">String which contains the extension file.</param>
		/// <returns>return Iron Cad class otherwise string empty.</returns>
		private static string SetRegisterExtension(string strExt)
		{
			string result = "";

			RegistryKey keyValue;
			string strType;
			try
			{
				strType = "";
				keyValue = My.MyProject.Computer.Registry.ClassesRoot.OpenSubKey(strExt);
				if (!(keyValue == null))
				{
					strType = Conversions.ToString(keyValue.GetValue(""));
					keyValue.Close();
				}

				// && binds more loosely than the & operators here, so the test means: the type is
				// empty, or it matches none of the three recognized class names, compared
				// case-insensitively through ToLower. For example, an extension mapped to txtfile
				// is remapped, while one mapped to a recognized name in any letter case is kept
				// and returned unchanged.
				if (Operators.CompareString(strType, "", false) == 0 || !(Operators.CompareString(strType.ToLower(),
					"ironcad.drawing", false) == 0) & !(Operators.CompareString(strType.ToLower(),
					"ironcad.scene", false) == 0) & !(Operators.CompareString(strType.ToLower(),
					"caxadraft.document", false) == 0))
				{
					// This fixed class name becomes the extension's default value and is also what
					// the caller then associates with the program.
					strType = "IronCAD_File";
					keyValue = My.MyProject.Computer.Registry.ClassesRoot.CreateSubKey(strExt, RegistryKeyPermissionCheck.ReadWriteSubTree);
					keyValue.SetValue("", strType);
					keyValue.Close();
				}
				result = strType;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MessageBox.Show("Error in SetRegisterExtension for : " + strExt + "\r\n" + ex.Message, "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				ProjectData.ClearProjectError();
			}
			// On an exception this stays empty, and the empty string is then passed to
			// SetAssociationToApplication.
			return result;
		}


		/// <summary>
		/// Read Extensions file (ICExtensions.dat in the preferences folder)
		/// </summary>
		/// <returns>Return an array with iron cad extensions otherwise null.</returns>
		private static string[] ReadICExtensions()
		{
			string[] Tab_ICExt = null;
			string FileName = GetPrefsFolder() + "\\ICExtensions.dat";
			if (My.MyProject.Computer.FileSystem.FileExists(FileName))
			{
				try
				{
					// Encoding.Default is the system's default code page on .NET Framework.
					var reader = new StreamReader(FileName, Encoding.Default);
					int i = 0;
					string line;
					do
					{
						line = reader.ReadLine();
						if (line != null)
						{
							if (Operators.CompareString(line, "", false) == 0)
							{
								// Reading stops at the first empty line, so any entries after it
								// are ignored.
								break;
							}
							if (!line.StartsWith("#"))
							{
								// The array grows by one element for each kept line. It stays null
								// if the file is missing, holds only comment lines, or fails
								// before the first entry.
								Array.Resize(ref Tab_ICExt, checked(i + 1));
								Tab_ICExt[i] = line;
								i = checked(i + 1);
							}
						}
					}
					while (line != null);
					reader.Close();
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					MessageBox.Show(ex.ToString(), "IPROSetICExtension", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					ProjectData.ClearProjectError();
				}
			}

			return Tab_ICExt;
		}


		/// <summary>
		/// Return string Prefs.
		/// </summary>
		private static string GetPrefsFolder()
		{
			var subkey = My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\\\Prirevo\\\\IronPROXT\\\\");
			var result = "";
			
			if (!(subkey == null))
			{
				// Conversions.ToString gives null for a missing value, and CompareString below
				// treats null the same as an empty string.
				result = Conversions.ToString(subkey.GetValue("PrefsDir"));
				if (result != null && result.Contains("%APPDATA%"))
				{
					string folderPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
					// Only the literal %APPDATA% token is expanded, to the roaming application
					// data folder; other environment variables are left as written.
					result = result.Replace("%APPDATA%", folderPath);
				}
			}
			if (Operators.CompareString(result, "", false) == 0)
				result = "C:\\IronPROXT\\Prefs";
			return result;
		}

		public static void setActiveLanguage()
		{
			string strLanguage = "";
			RegistryKey subkey;
			try
			{
				subkey = My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\\\Prirevo\\\\IronPROXT\\\\");
				if (!(subkey == null))
					strLanguage = Conversions.ToString(subkey.GetValue("Language"));
				if (!(Operators.CompareString(strLanguage, "", false) == 0))
					Thread.CurrentThread.CurrentUICulture = new CultureInfo(strLanguage);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}


	}
}
