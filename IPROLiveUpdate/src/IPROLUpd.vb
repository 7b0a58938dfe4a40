Imports Microsoft.Win32

''' <summary>
''' Installs the update files found in the LiveUpdate download folder (setting LiveUpdateDownloadFolder) into
''' the suite's folder (ApplDir): every file there that is missing or older in ApplDir, subfolders kept.
''' Nothing is downloaded here; the folder is filled by whoever fetches the updates.
''' </summary>
Public Class IPROLUpd

    Public Sub StartLiveUpdate()
        Dim strDownload As String = "", strAppl As String = ""
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT\LiveUpdate")
            If key IsNot Nothing Then strDownload = CStr(key.GetValue("LiveUpdateDownloadFolder", ""))
        End Using
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If key IsNot Nothing Then strAppl = CStr(key.GetValue("ApplDir", ""))
        End Using
        If strDownload = "" OrElse strAppl = "" OrElse Not IO.Directory.Exists(strDownload) Then Exit Sub

        For Each strFile As String In IO.Directory.GetFiles(strDownload, "*", IO.SearchOption.AllDirectories)
            Dim strTarget As String = IO.Path.Combine(strAppl, strFile.Substring(strDownload.Length).TrimStart("\"c, "/"c))
            If IO.File.Exists(strTarget) AndAlso IO.File.GetLastWriteTimeUtc(strTarget) >= IO.File.GetLastWriteTimeUtc(strFile) Then Continue For
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strTarget))
            IO.File.Copy(strFile, strTarget, True)
        Next
    End Sub

End Class
