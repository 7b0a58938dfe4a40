Imports interop.ICApiIronCAD
Imports IPROUserInput
Imports Microsoft.Win32

''' <summary>
''' Edits the sheet-metal table &lt;NormeDir&gt;\Norme\SheetMetal\SheetMet01.dat: "|"-separated rows under "#" comment
''' lines, the first of which names the columns.
''' </summary>
Public Class SMEditFileTable

    Public Sub StartEditSMFileTable(ByVal objApp As IZBaseApp)
        Dim strNorme As String = ""
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If key IsNot Nothing Then strNorme = CStr(key.GetValue("NormeDir", ""))
        End Using
        ' NormeDir comes from the current user's registry and is empty when the key or value is
        ' missing. TrimEnd keeps a trailing backslash from doubling, so "D:\Data\" and "D:\Data"
        ' both give "D:\Data\Norme\SheetMetal\SheetMet01.dat".
        Dim strFile As String = strNorme.TrimEnd("\"c) & "\Norme\SheetMetal\SheetMet01.dat"
        If Not IO.File.Exists(strFile) Then
            MessageBox.Show("The sheet-metal table " & strFile & " was not found.", "Sheet-metal table", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim lines As String() = IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
        Dim comments = lines.Where(Function(l) l.StartsWith("#")).ToList()
        ' Only the first "#" line names the columns: "# Thick | Radius" gives {"Thick", "Radius"}.
        ' A file with no comment line is edited as a single "Value" column.
        Dim columns As String() = If(comments.Count > 0, comments(0).TrimStart("#"c).Split("|"c).Select(Function(c) c.Trim()).ToArray(), {"Value"})
        Dim rows = lines.Where(Function(l) Not l.StartsWith("#") AndAlso l.Trim() <> "").Select(Function(l) l.Split("|"c))
        ' EditTable shows at most as many cells per row as there are titles, so fields past the
        ' titled columns are not written back.
        Dim edited As List(Of String()) = EditTable("Sheet-metal table", columns, rows)
        ' Nothing means the dialog was cancelled, and the file is left untouched.
        If edited Is Nothing Then Exit Sub
        ' All comment lines are written first, then the edited rows joined with "|". A comment
        ' that sat between rows ends up at the top.
        IO.File.WriteAllLines(strFile, comments.Concat(edited.Select(Function(r) String.Join("|", r))), System.Text.Encoding.Default)
    End Sub

End Class
