' Dialog that shows and edits a shape object's list of up to 401 named numeric variables in a
' three-column grid, plus its authored-state flag. On load it restores the saved window bounds,
' builds the fixed grid, fills it from the shape's first variable component and shows the shape's
' normal. OK writes the grid back to the shape, while Cancel closes without writing it. The Shape
' property must be set before the form loads, because the grid and normal steps all call members
' of that object. Option Strict Off is what lets these late-bound calls on Object compile.
Option Strict Off
Option Explicit On
Public Class dlgVariables

#Region " *** Variables *** "
    ''' <summary>
    ''' Shape being edited, reached only through late binding. If it is still Nothing when the form
    ''' loads, the component lookup in PopulateGrid throws.
    ''' </summary>
    Private m_objShape As Object
#End Region

#Region " *** Accesseurs *** "
    Public WriteOnly Property Shape() As Object
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property
#End Region

    Public Sub New()
        ' Runs before InitializeComponent, so the language is set before the designer controls are
        ' created.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgVariables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---Position de la boite de dialogue
        Me.Top = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Top", CType(Me.Top, String)))
        Me.Left = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Left", CType(Me.Left, String)))
        Me.Width = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Width", CType(Me.Width, String)))
        Me.Height = Val(GetSetting("IronPROXT-IPROSetVariables", "Dialog", "Height", CType(Me.Height, String)))
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            ' A form saved off to the right is pulled back to the middle. For example, a screen
            ' width of 1920 and a Left of 2500 give a Left of 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If
        If Me.Top < My.Computer.Screen.Bounds.Y Then
            ' Top above the screen moves to Y. For example, Y 0 and Top -50 gives Top 0.
            Me.Top = My.Computer.Screen.Bounds.Y
        End If

        ' The grid must get its 401 fixed rows before PopulateGrid indexes them.
        InitGrid()
        PopulateGrid()

        Try
            ' Setting Checked raises CheckedChanged, which writes the same value back to the
            ' shape. Any failure reading the flag is ignored and leaves the box unchanged.
            ToggleAuthoredState.Checked = m_objShape.AuthoredState
        Catch ex As Exception

        End Try

        '---Récupération de la normale
        Dim dblNx As Double
        Dim dblNy As Double
        Dim dblNz As Double
        ' The three doubles are passed to the late-bound call, which fills them. They are then
        ' shown in the status bar.
        m_objShape.getnormal(dblNx, dblNy, dblNz)
        StatusLabel.Text = "Normal : " & dblNx & " ; " & dblNy & " ; " & dblNz

    End Sub

    Private Sub dlgVariables_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are saved on every close, whether OK or Cancel, so the next load restores them.
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Top", CType(Me.Top, String))
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Left", CType(Me.Left, String))
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Width", CType(Me.Width, String))
        SaveSetting("IronPROXT-IPROSetVariables", "Dialog", "Height", CType(Me.Height, String))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Grid edits are discarded here, but a toggle of the authored state has already been
        ' written to the shape.
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        UpdateVariables()
        Me.Close()
    End Sub

    Private Sub InitGrid()
        With GridData
            .Enabled = True
            .ColumnCount = 3
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .RowHeadersWidth = 22

            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            .Columns(0).Width = 50
            .Columns(2).Width = 55

            ' Rows 0 to 400 give 401 fixed slots. Users cannot add more because AllowUserToAddRows
            ' is off.
            .Rows.Add(401)

            Dim rowNum As Integer = 0
            For rowNum = 0 To 400 Step 1
                GridData.Rows(rowNum).Cells(0).Value = rowNum
            Next

            .ClearSelection()
            .Refresh()
        End With
    End Sub

    Private Sub PopulateGrid()
        If m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            ' Only the first item of the variable component collection is read, which is 1-based
            ' here. Slot indexes 0 to 400 match the grid row numbers.
            Dim Variables As Object = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            Dim nbVar As Integer = 0
            For nbVar = 0 To GridData.RowCount - 1
                GridData.Rows(nbVar).Cells(0).Value = nbVar
                GridData.Rows(nbVar).Cells(1).Value = Variables.Variable(DordaTra.EyeVariableComponentVariables.triName, nbVar).Value
                ' A stored number of 0 leaves the cell empty, and UpdateVariables writes an empty
                ' cell back as 0, so the two match on a round trip.
                If Variables.Variable(DordaTra.EyeVariableComponentVariables.triNumber, nbVar).Value <> 0 Then
                    GridData.Rows(nbVar).Cells(2).Value = Variables.Variable(DordaTra.EyeVariableComponentVariables.triNumber, nbVar).Value
                End If
            Next
        End If
    End Sub

    Private Sub UpdateVariables()

        Dim VariablesEmpty As Boolean = False
        Dim nbVar As Integer = 0
        For nbVar = 0 To GridData.RowCount - 1
            ' The flag becomes True as soon as any row has a name or a number, so the loop stops
            ' at the first filled row.
            If GridData.Rows(nbVar).Cells(1).Value IsNot Nothing Or GridData.Rows(nbVar).Cells(2).Value IsNot Nothing Then
                VariablesEmpty = True
                Exit For
            End If
        Next

        ' When every row is empty, the whole variable component is removed instead of saving 401
        ' blank slots.
        If Not VariablesEmpty Then
            '---Supprimer le component variable s'il existe
            If m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                Dim Vars As Object = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).remove(Vars)
            End If
            Exit Sub
        End If

        '---Réecriture
        Dim objVariable As Object = Nothing
        If m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objVariable = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        Else
            ' A new component is added only when the shape has none, so there is never more than
            ' the first item to write into.
            objVariable = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).add
        End If

        For nbVar = 0 To GridData.RowCount - 1
            If GridData.Rows(nbVar).Cells(1).Value IsNot Nothing Then
                objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, nbVar).Value = GridData.Rows(nbVar).Cells(1).Value
            Else
                objVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, nbVar).Value = ""
            End If
            If GridData.Rows(nbVar).Cells(2).Value IsNot Nothing Then
                ' Commas become periods because Val reads only a period as the decimal separator.
                ' For example, "3,5" becomes 3.5, whereas Val("3,5") alone would give 3.
                objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, nbVar).Value = Val(GridData.Rows(nbVar).Cells(2).Value.ToString.Replace(",", "."))
            Else
                objVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, nbVar).Value = 0
            End If
        Next

    End Sub

    Private Sub ToggleAuthoredState_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuthoredState.CheckedChanged
        ' This guards against the event firing before Shape is set. Failures when writing the flag
        ' are ignored.
        If m_objShape Is Nothing Then Exit Sub
        Try
            m_objShape.AuthoredState = ToggleAuthoredState.Checked
        Catch ex As Exception
        End Try


    End Sub

End Class
