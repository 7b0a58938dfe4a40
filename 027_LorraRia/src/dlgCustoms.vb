''' <summary>
''' Edits a one-column list of text entries that is loaded from and saved to a ".dat" file in the
''' preferences folder's Customs subfolder. The caller sets Customs before the form is shown. Load
''' then resets the grid to 25 blank rows and fills it through populateGrid when that title is not
''' empty. Cell edits and row moves set a shared dirty flag, which Save clears and which FormClosing
''' checks to offer saving or to cancel the close. The window's position and size are kept in the
''' registry between runs.
''' </summary>
Public Class dlgCustoms
    ''' <summary>
    ''' Title used to build the data file name; an empty title means nothing is loaded or saved.
    ''' </summary>
    Private m_strCustoms As String
    ''' <summary>
    ''' Dirty flag: set by edits and moves, cleared after loading and after a successful Save click.
    ''' </summary>
    Private m_bDataChanged As Boolean

#Region "Main Form"
    Public Sub New()

        'set active language
        setActiveLanguage()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load reads this value only once, so it must be set before the form is shown to have any
    ''' effect.
    ''' </summary>
    Public WriteOnly Property Customs() As String
        Set(ByVal Value As String)
            m_strCustoms = Value
        End Set
    End Property

    Private Sub dlgCustoms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'get settings from registry
        Me.Top = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", Me.Top))
        ' Val returns 0 for a non-numeric stored value, and the checks below then pull the window
        ' back onto the screen.
        Me.Left = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", Me.Height))

        ' A left edge saved beyond the screen width is re-centred, e.g. a saved Left of 2500 on a
        ' 1920-wide screen becomes 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' Values below the screen origin, such as negatives from an old multi-monitor layout, are
        ' clamped to the screen's X/Y.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If
        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If

        'reset grid
        With GridData
            .Columns.Clear()
            .ColumnCount = 1
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            ' With user-added rows disabled, the row count changes only through the Rows.Add,
            ' Insert and RemoveAt calls in this class.
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Rows.Clear()
            ' populateGrid writes into existing rows by index, so these rows must exist first; it
            ' adds more one at a time when the file is longer.
            .Rows.Add(25)
            .Refresh()
        End With

        ' An empty title leaves all 25 rows blank and the status label unchanged.
        If m_strCustoms <> "" Then
            'populate Grid with data from file if any
            populateGrid(m_strCustoms)
            StatusLabel.Text = m_strCustoms
        End If

        ' Filling the cells raises CellValueChanged, which sets the flag, so it is reset here to
        ' treat freshly loaded data as unchanged.
        m_bDataChanged = False

    End Sub

    Private Sub dlgCustoms_FormClosing(ByVal sender As Object, ByVal e As Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'store settings to registry
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveManager", "DialogCustom", "Height", Me.Height)

        Dim result As Integer
        If m_bDataChanged Then

            ' Yes saves, Cancel keeps the dialog open, and No closes without saving.
            result = MsgBox(My.Resources.SN_WOULDYOUSAVECHANGES, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, Nothing)

            If result = MsgBoxResult.Yes Then
                ' When no title was set, answering Yes closes without writing anything.
                If m_strCustoms <> "" Then saveGrid(m_strCustoms)

            ElseIf result = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If

    End Sub
#End Region

#Region "ToolStrip"
    ''' <summary>
    ''' Without a title nothing is written and the dirty flag stays set, so closing will still
    ''' prompt.
    ''' </summary>
    Private Sub tsBtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsBtnSave.Click

        If m_strCustoms <> "" Then
            saveGrid(m_strCustoms)
            m_bDataChanged = False
        End If

    End Sub

    Private Sub tsInsertRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsInsertRow.Click

        If GridData.CurrentRow Is Nothing Then
            'cannot insert until some value is present - only changes in current row are possible
        ElseIf GridData.CurrentRow.Index >= 1 Then
            ' Inserts a blank row above the current one. The first row (index 0) is excluded, so
            ' nothing can be inserted above it.
            GridData.Rows.Insert(GridData.CurrentRow.Index)
        End If
    End Sub

    Private Sub tsRemoveRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsRemoveRow.Click

        If GridData.CurrentRow Is Nothing Then
            'cannot delete until some value is present - only changes in current row are possible
        ElseIf GridData.CurrentRow.Index >= 1 Then
            ' The first row cannot be removed. Removing a row does not touch the dirty flag.
            GridData.Rows.RemoveAt(GridData.CurrentRow.Index)
        End If
    End Sub

#End Region

#Region "Grid"

    Private Sub GridData_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridData.CellValueChanged
        ' This also fires while populateGrid fills cells during Load, which is why Load clears the
        ' flag afterwards.
        m_bDataChanged = True
    End Sub

    ''' <summary>
    ''' Moves the current row up by swapping cell values and tags with the previous row rather than
    ''' moving row objects. Row 0 is excluded because it has no row above it.
    ''' </summary>
    Private Sub tsMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveUp.Click

        If GridData.CurrentRow Is Nothing Then
        ElseIf GridData.CurrentRow.Index >= 1 Then
            'move row up

            'stop edit
            GridData.EndEdit()

            'get index of previous row
            Dim index As Integer = GridData.CurrentRow.Index - 1

            'create temp array for val and tag of previous row
            Dim val_array As Object() = Nothing
            Dim tag_array As Object() = Nothing
            ' Sized to the column count, which is 1 here after Load's reset, so the swap also
            ' works for wider grids.
            Array.Resize(val_array, GridData.CurrentRow.Cells.Count)
            Array.Resize(tag_array, GridData.CurrentRow.Cells.Count)

            'populate temp arrays
            For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                val_array(i) = GridData.Rows(index).Cells(i).Value
                tag_array(i) = GridData.Rows(index).Cells(i).Tag
            Next

            ' Any failure during the swap is ignored silently and leaves the dirty flag unchanged.
            Try

                'populate previous row with values from current row
                For count As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(index).Cells(count).Value = GridData.CurrentRow.Cells(count).Value
                    GridData.Rows(index).Cells(count).Tag = GridData.CurrentRow.Cells(count).Tag
                Next

                'populate current row with values from previous row (stored in array above)
                For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(index + 1).Cells(i).Value = val_array(i)
                    GridData.Rows(index + 1).Cells(i).Tag = tag_array(i)
                Next

                'update grid
                GridData.ClearSelection()
                GridData.Rows(index).Selected = True
                ' Focus follows the moved data, so repeated clicks keep moving the same entry
                ' upward.
                GridData.CurrentCell = GridData.Rows(index).Cells(0)
                GridData.Refresh()
                GridData.Update()

                m_bDataChanged = True

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Mirrors tsMoveUp with the next row. The last row is excluded, e.g. with 25 rows, index 24
    ''' cannot move down.
    ''' </summary>
    Private Sub tsMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsMoveDown.Click

        If GridData.CurrentRow Is Nothing Then
        ElseIf GridData.CurrentRow.Index >= 0 And GridData.CurrentRow.Index < GridData.Rows.Count - 1 Then
            'move row down

            'stop edit
            GridData.EndEdit()

            'get index of desired row
            Dim index As Integer = GridData.CurrentRow.Index + 1

            'create temp array for val and tag of desired row
            Dim val_array As Object() = Nothing
            Dim tag_array As Object() = Nothing
            Array.Resize(val_array, GridData.CurrentRow.Cells.Count)
            Array.Resize(tag_array, GridData.CurrentRow.Cells.Count)

            'populate temp arrays
            For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                val_array(i) = GridData.Rows(index).Cells(i).Value
                tag_array(i) = GridData.Rows(index).Cells(i).Tag
            Next

            Try
                'populate desired row with values from current row
                For count As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(index).Cells(count).Value = GridData.CurrentRow.Cells(count).Value
                    GridData.Rows(index).Cells(count).Tag = GridData.CurrentRow.Cells(count).Tag
                Next

                'populate current row with values from desired row (stored in array above)
                For i As Integer = 0 To GridData.CurrentRow.Cells.Count - 1
                    GridData.Rows(index - 1).Cells(i).Value = val_array(i)
                    GridData.Rows(index - 1).Cells(i).Tag = tag_array(i)
                Next

                'update grid
                GridData.ClearSelection()
                GridData.Rows(index).Selected = True
                ' Making the destination row current lets repeated clicks keep moving the same
                ' entry down.
                GridData.CurrentCell = GridData.Rows(index).Cells(0)
                GridData.Refresh()
                GridData.Update()

                m_bDataChanged = True

            Catch ex As Exception

            End Try
        End If

    End Sub

#End Region

#Region "Data Store"
    ''' <summary>
    ''' Reads the file in the system default code page. Each line not starting with "#" puts its
    ''' text before the first tab, trimmed, into the next row, e.g. "abc&lt;tab&gt;def" gives "abc".
    ''' A missing file leaves the grid untouched.
    ''' </summary>
    Public Sub populateGrid(ByVal strTitle As String)
        Dim strFileName As String
        strFileName = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"

        If My.Computer.FileSystem.FileExists(strFileName) Then

            Try
                Dim objReader As System.IO.StreamReader
                objReader = New System.IO.StreamReader(strFileName, System.Text.Encoding.Default)

                Dim strInput As String
                Dim strArray() As String
                Dim tab() As Char = {Microsoft.VisualBasic.ControlChars.Tab}
                Dim i As Integer = 0

                'Now loop through each line in the file and fill grid
                Do
                    'read a line
                    strInput = objReader.ReadLine()

                    If Not strInput Is Nothing Then
                        If Not strInput.StartsWith("#") Then

                            ' Splitting an empty line returns one empty element, so strArray(0) is
                            ' always present and blank lines produce blank rows.
                            strArray = strInput.Split(tab, StringSplitOptions.None)

                            'add 
                            GridData.Rows(i).Cells(0).Value = strArray(0).Trim()
                            i += 1

                            ' Keeps one spare row beyond the last filled row, so the next line
                            ' always has a row to write into.
                            If i >= GridData.Rows.Count Then
                                GridData.Rows.Add(1)
                            End If
                        End If
                    End If

                Loop Until strInput Is Nothing

                objReader.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Writes only the first-column text of each row, with one line per non-blank row and no "#"
    ''' lines.
    ''' </summary>
    Public Sub saveGrid(ByVal strTitle As String)
        Dim objStream As System.IO.StreamWriter
        Dim strFileName As String
        strFileName = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"

        'stop edit
        GridData.EndEdit()

        Try
            'write Grid data to file
            objStream = System.IO.File.CreateText(strFileName)
            objStream.Flush()
            objStream.Close()
            objStream = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.Default)

            ' Blank rows are skipped, so gaps between entries are lost and a reload packs the
            ' entries from row 0.
            For i As Integer = 0 To GridData.Rows.Count - 1
                'output only non empty line to file
                If GridData.Rows(i).Cells(0).Value <> "" Then
                    objStream.WriteLine(GridData.Rows(i).Cells(0).Value.ToString())
                End If
            Next

            objStream.Flush()
            objStream.Close()

        Catch ex As Exception
            ' The error is shown and not rethrown, so a caller such as tsBtnSave_Click still
            ' clears the dirty flag.
            MessageBox.Show(ex.ToString(), "File Writing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
