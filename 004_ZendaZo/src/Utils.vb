''' <summary>
''' The settings and installation lookups the dialog calls (the suite's other parts keep their own
''' private copies of these).
''' </summary>
Module Utils

    ''' <summary>The UI language stored as Language in the user's key (en, it, de, pl).</summary>
    Public Sub setActiveLanguage()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Dim strLanguage As String = ""
            If regKey IsNot Nothing Then
                strLanguage = CStr(regKey.GetValue("Language"))
                regKey.Close()
            End If
            If strLanguage <> "" Then System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(strLanguage)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>ApplDir of the user's key; C:\IronPROXT\ when it is missing.</summary>
    Public Function GetAppFolder() As String
        Dim strAppDir As String = Nothing
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regKey IsNot Nothing Then
            strAppDir = CStr(regKey.GetValue("ApplDir"))
            regKey.Close()
        End If
        If strAppDir = "" Then strAppDir = "C:\IronPROXT\"
        Return strAppDir
    End Function

    Public Function IsICMechanical() As Boolean
        Return NameVersionEndsWith("ICM")
    End Function

    Public Function IsICVellavik() As Boolean
        Return NameVersionEndsWith("PL")
    End Function

    ' The product variant is told by the suffix of NameVersion in the machine-wide key.
    Private Function NameVersionEndsWith(ByVal strSuffix As String) As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then Return CStr(regKey.GetValue("NameVersion")).EndsWith(strSuffix)
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Function getIronCADInstalled() As String()
        Return getHostsInstalled("IRONCAD")
    End Function

    Public Function getInovateInstalled() As String()
        Return getHostsInstalled("INOVATE")
    End Function

    ' The installed host versions are the subkeys of the host's "New User Settings" key whose name
    ' starts with the product name; Nothing when there is none.
    Private Function getHostsInstalled(ByVal strProduct As String) As String()
        Dim strRet As String() = Nothing
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            Dim lst As String() = regKey.GetSubKeyNames().Where(Function(s) s.ToUpper.StartsWith(strProduct)).ToArray()
            If lst.Length > 0 Then strRet = lst
        Catch ex As Exception
        End Try
        Return strRet
    End Function

End Module
