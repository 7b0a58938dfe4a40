Imports Microsoft.Win32

''' <summary>
''' The add-in's settings under HKEY_CURRENT_USER\Software\Prirevo\IronPROXT.
''' </summary>
Module Utils

    ''' <summary>
    ''' Sets the thread's UI culture from the Language value; a missing or unknown value leaves it.
    ''' </summary>
    Public Sub setActiveLanguage()
        Try
            Using xLang As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
                If xLang IsNot Nothing AndAlso CStr(xLang.GetValue("Language", "")) <> "" Then
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(CStr(xLang.GetValue("Language")))
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The ApplDir value, or "" when it is not set.
    ''' </summary>
    Public Function GetAppFolder() As String
        Using aRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If aRegKey Is Nothing Then Return ""
            Return CStr(aRegKey.GetValue("ApplDir", ""))
        End Using
    End Function

End Module
