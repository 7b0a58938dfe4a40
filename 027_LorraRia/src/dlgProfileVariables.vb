' Shows a shape's variable component in a 101-row grid of names and numbers and writes the edited
' grid back to the shape when OK is pressed. The shape must be assigned through Shape before the
' form loads, because Load builds the grid with InitGrid and then fills it with PopulateGrid from
' the shape's first variable component. On OK, updateProfileVariables either removes that
' component, when no row has a name or number, or reuses or creates it and copies each filled cell
' back by row index. Window position and size are read from and saved to per-user settings on load
' and close.
Imports DordaTra

Public Class dlgProfileVariables

    ''' <summary>
    ''' Late-bound, so calls such as Components and Variable resolve only at run time; PopulateGrid
    ''' and updateProfileVariables both dereference it, so it must be set before Load.
    ''' </summary>
    Private m_objShape As Object

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ' The active language is set before InitializeComponent, so the designer controls are
        ' created after it.
        Call Utils.setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " Public Sub & Function "

    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

#End Region

#Region " Events "

    Private Sub dlgProfileVariables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' posizione della dialog
        Me.Top = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Top", Me.Top))
        ' Each stored value is parsed with Val; on first run the current designer value is the
        ' default, so nothing changes.
        Me.Left = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROProfileVariables", "Dialog", "Height", Me.Height))

        ' Pulls a window saved beyond the screen back on, for example a saved Left of 3000 on a
        ' 1920-wide screen becomes 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2

        ' Clamps a window saved left of or above the screen origin to the origin.
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' Order matters: PopulateGrid walks the RowCount rows that InitGrid creates.
        Call InitGrid()
        Call PopulateGrid()
    End Sub
    Private Sub dlgProfileVariables_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' quando si chiude salva posizione della dialog
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROProfileVariables", "Dialog", "Height", Me.Height)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'Update Profile Variables
        Call updateProfileVariables()
    End Sub

#End Region

#Region " Private Sub & Functions "

    Private Sub InitGrid()
        With Me.GridData
            .Enabled = True

            'Configure Column Headers
            .ColumnCount = 3
            ' Column 0 holds the row index, column 1 the variable name and column 2 its number.
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke

            'Configure Selection
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .RowHeadersWidth = 22

            'Let the user edit the grid cells
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False

            'Do not allow the user to add / delete new rows
            .AllowUserToAddRows = False

            'Configure Column Auto Size Mode
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

            'Do not allow sort
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            ''Configure column width
            .Columns(0).Width = 50
            .Columns(2).Width = 55

            'add the rows
            .Rows.Add(101)

            Dim index As Integer

            ' The index shown in each row is also the variable slot index used when reading and
            ' writing the shape.
            For index = 0 To 100
                'assigns to the row number the blank cell
                Me.GridData.Rows(index).Cells(0).Value = index
            Next index

            .ClearSelection()
            .Refresh()
        End With
    End Sub
    Private Sub PopulateGrid()
        Dim objVariable As Object
        Dim index As Integer

        ' Only the first component (Item(1)) is read; with no variable component the grid keeps
        ' only its row numbers.
        If m_objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            objVariable = m_objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            For index = 0 To Me.GridData.RowCount - 1
                'assigns to the row number the blank cell
                Me.GridData.Rows(index).Cells(0).Value = index

                'assigns to Column A the variable name
                Me.GridData.Rows(index).Cells(1).Value = objVariable.Variable(EyeVariableComponentVariables.triName, index).Value

                ' A zero number leaves the cell blank; because blank cells are skipped on OK, the
                ' stored zero is kept.
                If objVariable.Variable(EyeVariableComponentVariables.triNumber, index).Value <> 0 Then
                    'assigns to Column B the variable value
                    Me.GridData.Rows(index).Cells(2).Value = objVariable.Variable(EyeVariableComponentVariables.triNumber, index).Value
                End If
            Next index
        End If
    End Sub
    Private Sub updateProfileVariables()
        Dim i As Integer
        Dim projectVariable As Object
        Dim objVariable As Object
        Dim index As Integer
        Dim emptyVariable As Boolean = False

        ' Stops at the first row whose name or number cell holds anything; the flag then means the
        ' grid has at least one entry.
        For i = 0 To Me.GridData.RowCount - 1

            If Me.GridData.Rows(i).Cells(1).Value IsNot Nothing Or Me.GridData.Rows(i).Cells(2).Value IsNot Nothing Then

                emptyVariable = True
                Exit For
            End If
        Next i

        ' With every cell empty, the whole first variable component is removed rather than written
        ' back empty.
        If emptyVariable = False Then

            'Remove all variables altrimenti le variabili vengono aggiunte invece di essere sostituite
            If Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

                projectVariable = Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).remove(projectVariable)
            End If
        Else

            objVariable = Nothing

            ' Reuses the existing component so values are written over it; otherwise a new one is
            ' added to hold them.
            If Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVariable = Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            Else
                objVariable = Me.m_objShape.Components(EyeShapeComponentTypes.triVariable).add()
            End If

            For index = 0 To Me.GridData.RowCount - 1

                ' Nothing cells are skipped, so a slot whose cell holds nothing keeps its previous
                ' value in the shape.
                If Me.GridData.Rows(index).Cells(1).Value IsNot Nothing Then
                    objVariable.Variable(EyeVariableComponentVariables.triName, index).Value = Me.GridData.Rows(index).Cells(1).Value
                End If

                If Me.GridData.Rows(index).Cells(2).Value IsNot Nothing Then
                    ' Commas become dots because Val reads only a dot as decimal separator, so
                    ' "3,5" is stored as 3.5; text that Val cannot read from its start gives 0.
                    objVariable.Variable(EyeVariableComponentVariables.triNumber, index).Value = Val(Me.GridData.Rows(index).Cells(2).Value.ToString.Replace(",", "."))
                End If
            Next index
        End If
    End Sub

#End Region

End Class
