Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Calls the Main of the IPROSetICExtensions assembly by reflection and checks what it leaves in
''' the registry. Main gets an executable path and reads ICExtensions.dat from the PrefsDir folder
''' named under the current user's key. The extensions .t26a and .t26b then get a class whose open
''' command runs that executable, while .t26c, after an empty line, gets none, and the Explorer's
''' per-user entry is removed. With no argument, or with no list file, Main returns -1.
''' </summary>
Public Class Part026_Tests

    Private Shared Function RunMain(ParamArray args As String()) As Integer
        Dim t = Reflection.Assembly.Load("IPROSetICExtensions").GetType("IPROSetICExtensions.IPROSetICExt")
        ' Main's single parameter is the string array, so args is wrapped in an object array;
        ' passed alone, its strings would be spread as separate parameters.
        Return CInt(t.GetMethod("Main").Invoke(Nothing, New Object() {args}))
    End Function

    <Fact>
    Public Sub AssociatesTheListedExtensionsWithTheGivenExe()
        Dim prefs = IO.Path.Combine(IO.Path.GetTempPath(), "p026_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(prefs)
        IO.File.WriteAllText(IO.Path.Combine(prefs, "ICExtensions.dat"), "# host files" & vbCrLf & ".t26a" & vbCrLf & ".t26b" & vbCrLf & vbCrLf & ".t26c" & vbCrLf)
        Using key = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\") ' the spelling the code reads
            key.SetValue("PrefsDir", prefs)
            key.Flush()
        End Using
        Const FileExts = "Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\FileExts\\.t26a"  ' the Explorer's own choice, spelled as the code spells it
        ' UserChoice points to another program, and the test expects Main to delete the whole
        ' .t26a key under FileExts.
        Using key = Registry.CurrentUser.CreateSubKey(FileExts & "\\UserChoice")
            key.SetValue("Progid", "Other.File")
            key.Flush()
        End Using
        Using closer As New ModalCloser()
            Assert.Equal(0, RunMain("/opt/viewer/View.exe"))
            Assert.Empty(closer.Texts)                                                          ' no extension failed
        End Using
        For Each ext In {".t26a", ".t26b"}
            Dim cls = CStr(Registry.ClassesRoot.OpenSubKey(ext).GetValue(""))
            Assert.Equal("/opt/viewer/View.exe ""%1""", Registry.ClassesRoot.OpenSubKey(cls & "\Shell\Open\Command").GetValue(""))
        Next
        Assert.Null(Registry.ClassesRoot.OpenSubKey(".t26c"))
        Assert.Null(Registry.CurrentUser.OpenSubKey(FileExts))                                  ' reset
    End Sub

    <Fact>
    Public Sub NoArgumentOrNoListExitsWithMinusOne()
        Assert.Equal(-1, RunMain())
        Using key = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            ' The folder is named by a new GUID and never created, so no list file can be found
            ' there.
            key.SetValue("PrefsDir", IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N")))   ' no ICExtensions.dat there
            key.Flush()
        End Using
        Using closer As New ModalCloser()
            Assert.Equal(-1, RunMain("/opt/viewer/View.exe"))
            Assert.Contains(closer.Texts, Function(t) t.Contains("Error in SetAssociation for : /opt/viewer/View.exe"))
        End Using
    End Sub
End Class
