Imports interop.ICApiIronCAD
Imports IPROUserInput
Imports Microsoft.Win32

''' <summary>
''' Sets which of the suite's catalogues (ApplDir\Catalogs\*.icc) the host's "IronPRO" catalogue set holds,
''' in every language of the running host version (the keys 021 writes at install).
''' </summary>
Public Class PROCatalogSet

    Public Sub StartIPROCatalogSet(ByVal objApp As IZBaseApp)
        Dim strAppFolder As String = ""
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If key IsNot Nothing Then strAppFolder = CStr(key.GetValue("ApplDir", ""))
        End Using
        ' The trailing backslash is ensured, so "C:\IPro" and "C:\IPro\" both give
        ' "C:\IPro\Catalogs\".
        If Not strAppFolder.EndsWith("\") Then strAppFolder &= "\"
        strAppFolder &= "Catalogs\"
        If Not IO.Directory.Exists(strAppFolder) Then Exit Sub

        ' Val then CInt turns the API version into the whole major number, so "23.1" gives
        ' "IronCAD 23.0".
        Dim strLangKey As String = "Software\IronCAD\IronCAD " & CStr(CInt(Val(objApp.ApiVersion))) & ".0\LangDependent"
        Using langs As RegistryKey = Registry.CurrentUser.OpenSubKey(strLangKey)
            If langs Is Nothing Then Exit Sub
            ' The pre-ticked catalogues are read only from the first language subkey.
            Dim strSetKey As String = strLangKey & "\" & langs.GetSubKeyNames().FirstOrDefault() & "\CatalogSets\IronPRO"
            Dim current As New List(Of String)
            Using setKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strSetKey)
                ' Only values named Cat* count, reduced to file names so they match the entries
                ' built from the folder; "Count" is skipped.
                If setKey IsNot Nothing Then current.AddRange(setKey.GetValueNames().Where(Function(n) n.StartsWith("Cat")).Select(Function(n) IO.Path.GetFileName(CStr(setKey.GetValue(n)))))
            End Using

            Dim files = IO.Directory.GetFiles(strAppFolder, "*.icc").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToList()
            Dim chosen As List(Of String) = ChooseItems("IronPRO catalogue set", files, current)
            ' Nothing leaves the registry untouched; an empty list writes an empty set with Count
            ' 0.
            If chosen Is Nothing Then Exit Sub

            For Each strLang As String In langs.GetSubKeyNames()
                Dim strSets As String = strLangKey & "\" & strLang & "\CatalogSets"
                ' The whole IronPRO key is dropped before rewriting, so no CatNNNN left from a
                ' longer earlier list remains. False means an absent key is not an error.
                Registry.CurrentUser.CreateSubKey(strSets).DeleteSubKeyTree("IronPRO", False)
                Using setKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strSets & "\IronPRO")
                    For i As Integer = 0 To chosen.Count - 1
                        ' Names count from 1 in four digits, so the third catalogue becomes
                        ' "Cat0003", holding the full path.
                        setKey.SetValue("Cat" & (i + 1).ToString("0000"), strAppFolder & chosen(i), RegistryValueKind.String)
                    Next
                    ' Count always equals the number of Cat values just written.
                    setKey.SetValue("Count", chosen.Count, RegistryValueKind.DWord)
                End Using
            Next
        End Using
    End Sub

End Class
