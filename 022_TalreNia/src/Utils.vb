' Reads per-user settings from the registry under HKEY_CURRENT_USER\Software: the UI language and
' the application, numbering and preferences folders, plus the version, working folder and
' recent-file list of the installed CAD application. The folder getters fall back to fixed default
' paths, while the CAD getters return an empty string or zero. Nested keys are opened one level at
' a time through OpenSubKeyAndCloseParent, so callers close only the key they end up holding.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.text

Module Utils
    ''' <summary>
    ''' Sets the calling thread's UI culture from the Language value, such as de-DE, and changes
    ''' nothing when the value is missing. Errors, including an unknown culture name, are swallowed.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim activeLang As String = ""
        Try
            Dim xLang As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If xLang IsNot Nothing Then
                activeLang = xLang.GetValue("Language")
                xLang.Close()
            End If

            If (activeLang <> "") Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(activeLang)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ApplDir value, or a fixed folder on drive C when a key or the value is missing;
    ''' a missing value reads as Nothing, which VB compares equal to an empty string.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim strAppFolder As String = Nothing

        If (aRegKey IsNot Nothing) Then
            aRegKey = OpenSubKeyAndCloseParent(aRegKey, "Prirevo")
            If (aRegKey IsNot Nothing) Then
                aRegKey = OpenSubKeyAndCloseParent(aRegKey, "IronPROXT")
                If (aRegKey IsNot Nothing) Then
                    strAppFolder = aRegKey.GetValue("ApplDir")
                    aRegKey.Close()
                End If
            End If
        End If

        If (strAppFolder = "") Then
            strAppFolder = "C:\IronPROXT\"
        End If
        Return strAppFolder
    End Function

    ''' <summary>
    ''' Returns NumberingDir with a %APPDATA% token replaced by the user's application data folder;
    ''' other environment variables stay as written. An absent or empty value gives the default
    ''' Prefs folder, which the file routines extend with \FileNumbering.
    ''' </summary>
    Public Function GetNumberingFolder() As String
        Dim strNumbingFolder As String = ""

        Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (aRegKey IsNot Nothing) Then
            strNumbingFolder = aRegKey.GetValue("NumberingDir")
            aRegKey.Close()
            If (strNumbingFolder <> "") Then
                If (strNumbingFolder.Contains("%APPDATA%")) Then
                    Dim appdata As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    strNumbingFolder = strNumbingFolder.Replace("%APPDATA%", appdata)
                End If
            End If
        End If
        If (strNumbingFolder = "") Then
            strNumbingFolder = "C:\IronPROXT\Prefs"
        End If
        Return strNumbingFolder
    End Function

    ''' <summary>
    ''' Performs the same lookup as GetNumberingFolder for PrefsDir, with the same %APPDATA%
    ''' handling and the same default.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Dim strPrefsFolder As String = ""

        Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (aRegKey IsNot Nothing) Then
            strPrefsFolder = aRegKey.GetValue("PrefsDir")
            aRegKey.Close()
            If (strPrefsFolder <> "") Then
                If (strPrefsFolder.Contains("%APPDATA%")) Then
                    Dim appdata As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    strPrefsFolder = strPrefsFolder.Replace("%APPDATA%", appdata)
                End If
            End If
        End If
        If (strPrefsFolder = "") Then
            strPrefsFolder = "C:\IronPROXT\Prefs"
        End If
        Return strPrefsFolder
    End Function

    ''' <summary>
    ''' Reads ProductVersion from two nested keys of the same name, giving an empty string if
    ''' anything is missing.
    ''' </summary>
    Public Function GetIronCADVersion() As String
        Dim strIronCadVer As String = ""

        Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        If (aRegKey IsNot Nothing) Then
            aRegKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD")
            If (aRegKey IsNot Nothing) Then
                aRegKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD")
                If (aRegKey IsNot Nothing) Then
                    strIronCadVer = aRegKey.GetValue("ProductVersion")
                    aRegKey.Close()
                End If
            End If
        End If

        Return strIronCadVer
    End Function

    ''' <summary>
    ''' Reads Working from the Directories key under the version key, named as the prefix, a space
    ''' and the version. The result is empty when the version or any key is missing.
    ''' </summary>
    Public Function GetWorkingDir() As String
        Dim strWorkImages As String = ""
        Dim strIronCadVer As String = GetIronCADVersion()

        If (strIronCadVer <> "") Then
            Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
            If (aRegKey IsNot Nothing) Then
                aRegKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD")
                If (aRegKey IsNot Nothing) Then

                    Dim versionKey As RegistryKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD " + strIronCadVer)
                    If (versionKey IsNot Nothing) Then
                        aRegKey = OpenSubKeyAndCloseParent(versionKey, "Directories")
                        If (aRegKey IsNot Nothing) Then
                            strWorkImages = aRegKey.GetValue("Working")
                            aRegKey.Close()
                        End If
                    End If
                End If
            End If
        End If

        Return strWorkImages
    End Function

    ''' <summary>
    ''' Collects the non-empty File1 to FileN values of Recent File List, where N comes from the
    ''' General key, and returns how many were kept. With N = 3 and File2 empty, the list holds
    ''' File1 and File3 and the result is 2. A missing count converts to 0.
    ''' </summary>
    Public Function GetRecentlyOpenedFiles(ByRef strFileList() As String, Optional strICVer As String = "") As Integer
        Dim iFiles As Integer = 0

        Dim iNumbofRecentlyOpenedChangeFiles As Integer

        Dim strTemp As String
        Dim strFIleNoToCheck As String
        Dim strIronCadVer As String
        If (strICVer = "") Then
            strIronCadVer = GetIronCADVersion()
        Else
            strIronCadVer = strICVer
        End If

        If (strIronCadVer <> "") Then
            Dim aRegKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
            If (aRegKey IsNot Nothing) Then
                aRegKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD")
                If (aRegKey IsNot Nothing) Then
                    ' The version key is kept open because both General and Recent File List are
                    ' opened from it, and it is closed after both.
                    Dim versionKey As RegistryKey = OpenSubKeyAndCloseParent(aRegKey, "IronCAD " + strIronCadVer)
                    If (versionKey IsNot Nothing) Then
                        aRegKey = versionKey.OpenSubKey("General")
                        If (aRegKey IsNot Nothing) Then
                            iNumbofRecentlyOpenedChangeFiles = CInt(aRegKey.GetValue("NumberofRecentlyChangeFiles"))
                            aRegKey.Close()

                            aRegKey = versionKey.OpenSubKey("Recent File List")
                            If (aRegKey IsNot Nothing) Then
                                iFiles = 0
                                For i = 1 To iNumbofRecentlyOpenedChangeFiles
                                    strFIleNoToCheck = "File" & i
                                    strTemp = aRegKey.GetValue(strFIleNoToCheck)
                                    If (strTemp <> "") Then
                                        ' The array ends with one unset element more than iFiles,
                                        ' so use the return value as the count.
                                        ReDim Preserve strFileList(iFiles + 1)
                                        strFileList(iFiles) = strTemp
                                        iFiles = iFiles + 1
                                    End If
                                Next
                                GetRecentlyOpenedFiles = iFiles
                                aRegKey.Close()
                            End If
                        End If
                        versionKey.Close()
                    End If
                End If
            End If
        End If

        Return iFiles
    End Function

    ''' <summary>
    ''' Opens a named child and closes parentKey in every case, including when the child is missing
    ''' (Nothing) or OpenSubKey throws. The returned key belongs to the caller.
    ''' </summary>
    Private Function OpenSubKeyAndCloseParent(ByVal parentKey As RegistryKey, ByVal name As String) As RegistryKey
        Try
            Return parentKey.OpenSubKey(name)
        Finally
            parentKey.Close()
        End Try
    End Function

End Module
