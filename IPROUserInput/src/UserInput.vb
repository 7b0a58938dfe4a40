''' <summary>
''' The input the suite's commands ask of the user, each the same way: files from a file dialog, a choice
''' from a checked list, rows in a table. The list and table dialogs are plain forms (title = the text
''' given, OK = AcceptButton); a caller that already knows the files sets ChosenFiles instead.
''' </summary>
Public Module UserInput

    ''' <summary>Files for the next file pick (then cleared); Nothing shows the dialog.</summary>
    Public ChosenFiles As String()

    ''' <summary>The files picked in dlg (an Open- or SaveFileDialog); none when cancelled.</summary>
    Public Function PickFiles(ByVal dlg As FileDialog) As String()
        Dim files As String() = ChosenFiles
        ChosenFiles = Nothing
        If files IsNot Nothing Then Return files
        If dlg.ShowDialog() <> DialogResult.OK Then Return New String() {}
        Return dlg.FileNames
    End Function

    ''' <summary>Shows items in a checked list (those in ticked ticked); returns the ticked ones on OK, Nothing on cancel.</summary>
    Public Function ChooseItems(ByVal title As String, ByVal items As IEnumerable(Of String), Optional ByVal ticked As IEnumerable(Of String) = Nothing) As List(Of String)
        Dim lst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
        For Each s As String In items
            lst.Items.Add(s, ticked IsNot Nothing AndAlso ticked.Contains(s))
        Next
        If Not ShowDialog(title, lst) Then Return Nothing
        Return lst.CheckedItems.Cast(Of String).ToList()
    End Function

    ''' <summary>Shows rows in an editable table with the given column titles; returns the non-empty rows on OK, Nothing on cancel.</summary>
    Public Function EditTable(ByVal title As String, ByVal columns As String(), ByVal rows As IEnumerable(Of String())) As List(Of String())
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill}
        For Each c As String In columns
            grid.Columns.Add(c, c)
        Next
        For Each r As String() In rows
            grid.Rows.Add(r.Cast(Of Object).Take(columns.Length).ToArray())
        Next
        If Not ShowDialog(title, grid) Then Return Nothing
        grid.EndEdit()
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) If(c.Value Is Nothing, "", CStr(c.Value))).ToArray()).
            Where(Function(r) r.Any(Function(v) v <> "")).ToList()
    End Function

    Private Function ShowDialog(ByVal title As String, ByVal content As Control) As Boolean
        ' Not disposed here: the caller reads content after the dialog closes.
        Dim f As New Form With {.Text = title, .Width = 500, .Height = 400, .StartPosition = FormStartPosition.CenterScreen}
        Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        f.Controls.Add(content)
        f.Controls.Add(ok)
        f.AcceptButton = ok
        Return f.ShowDialog() = DialogResult.OK
    End Function

End Module
