' Shows the layers of the sketcher's DXF model in a three-column grid (name, visibility checkbox,
' colour) and writes the user's edits back to those layers. Grid row n always stands for
' Layers(n); the visibility, colour and reset handlers all index the model through that mapping.
' Colours are edited through a floating picker placed over the clicked cell, and its Tag carries
' the row index. A second picker can recolour every element with one colour, and that choice is
' saved in user settings. Each change ends with UpdateDrawing, and Sketcher must be set before the
' form loads.
Imports WW.Cad.Model
Imports WW.Cad.Model.Tables

Public Class dlgCADLevels

#Region " Initialization "

    Private bOnInit As Boolean
    Private m_cSketcherCtrl As SketcherCtrl

    Private Sub dlgCADLevels_Load(sender As Object, e As EventArgs) Handles Me.Load

        bOnInit = True
        initGridLevels()
        ' One row is added per layer, so row index equals layer index for the rest of the dialog.
        Me.GridLevels.Rows.Add(m_cSketcherCtrl.DxfModel.Layers.Count)

        Dim index As Integer
        For index = 0 To m_cSketcherCtrl.DxfModel.Layers.Count - 1
            Dim dxfLayer As DxfLayer = m_cSketcherCtrl.DxfModel.Layers(index)
            Me.GridLevels.Rows(index).Cells(0).Value = dxfLayer.Name
            Me.GridLevels.Rows(index).Cells(1).Value = dxfLayer.Enabled
            ' The swatch is built from the layer's colour index. If the conversion throws, the
            ' cell keeps its default back colour.
            Dim cObjectColor As WW.Cad.Model.Entities.EntityColor = WW.Cad.Model.Entities.EntityColor.CreateFromColorIndex(dxfLayer.Color.ColorIndex)
            Try
                Me.GridLevels.Rows(index).Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(cObjectColor.ToArgb)
            Catch ex As Exception
                'Failed to convert color
            End Try
        Next

        ' The stored value is "-1" or "0" (Val(True) = -1) and converts implicitly to Boolean.
        ' Assigning True here raises ToggleColorElms_CheckedChanged.
        ToggleColorElms.Checked = GetSetting("Sketcher", "Settings", "ConvertElementsColor", "0")

        ' The stored format is "A;R;G;B;Name", as written by ColorPickerElms_ColorChanged; for
        ' example, "255;255;0;0;Red" gives FromArgb(255, 255, 0, 0).
        Dim meths As String = GetSetting("Sketcher", "Settings", "ConvertElementsToColor", "")
        If meths <> "" Then

            'grab the colour from the stored setting if it exists
            Dim sSeparator As String = ";"
            Dim sArray() As String = Split(meths, sSeparator)

            ' The code reads sArray(0) to sArray(3) without a length check, so the setting must
            ' hold at least four fields.
            Dim iColor(3) As Integer
            iColor(0) = CInt(Val(sArray(0)))
            iColor(1) = CInt(Val(sArray(1)))
            iColor(2) = CInt(Val(sArray(2)))
            iColor(3) = CInt(Val(sArray(3)))

            Dim mycol As System.Drawing.Color = System.Drawing.Color.FromArgb(iColor(0), iColor(1), iColor(2), iColor(3))
            ColorPickerElms.Color = mycol

            ' The fifth field, the colour name, is optional and becomes the picker's text.
            If sArray.Length > 4 Then
                If sArray(4) <> "" Then
                    ColorPickerElms.Text = sArray(4)
                End If
            End If

        End If

        bOnInit = False

    End Sub

#End Region

#Region " Actions "

    Private Sub dlgCADLevels_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        ' The picker was placed using the cell rectangle at click time, so it is hidden whenever
        ' the grid's geometry changes.
        Me.ColorPickerLevel.Visible = False
        Me.GridLevels.ClearSelection()

    End Sub

    Private Sub GridLevels_Scroll(sender As Object, e As ScrollEventArgs) Handles GridLevels.Scroll
        Me.ColorPickerLevel.Visible = False
        Me.GridLevels.ClearSelection()
    End Sub

    Private Sub GridLevels_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridLevels.CellContentClick

        ' Column 1 is the Visible checkbox, and RowIndex >= 0 skips header clicks.
        ' EditedFormattedValue gives the checkbox's new state before the edit is committed.
        If (e.ColumnIndex = 1) AndAlso e.RowIndex >= 0 Then
            Dim newLayerState As Boolean = CBool(Me.GridLevels.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)

            Dim DxfLayer As DxfLayer = m_cSketcherCtrl.DxfModel.Layers(e.RowIndex)
            DxfLayer.Enabled = newLayerState
            m_cSketcherCtrl.UpdateDrawing()

        End If

    End Sub

    Private Sub GridLevels_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridLevels.CellClick

        Me.ColorPickerLevel.Visible = False

        ' Only the Color column (2) opens the picker. Any other click just hides it, as done
        ' above.
        If (e.ColumnIndex = 2) AndAlso e.RowIndex >= 0 Then

            Dim rcell As Rectangle = Me.GridLevels.GetCellDisplayRectangle(2, e.RowIndex, True)

            ' The picker is moved into the grid's parent so that the grid's Left/Top plus the cell
            ' rectangle give its position. It is right-aligned inside the cell, inset by 1 pixel.
            ColorPickerLevel.Parent = Me.GridLevels.Parent
            ColorPickerLevel.BringToFront()
            ColorPickerLevel.Width = rcell.Width
            ColorPickerLevel.Left = Me.GridLevels.Left + rcell.Right - ColorPickerLevel.Width - 1
            ColorPickerLevel.Top = Me.GridLevels.Top + rcell.Top
            ' ColorPickerLevel_ColorChanged reads this row index to find which layer to recolour.
            ColorPickerLevel.Tag = e.RowIndex
            ColorPickerLevel.Color = Me.GridLevels.Rows(e.RowIndex).Cells(2).Style.BackColor
            ColorPickerLevel.Visible = True

        End If


    End Sub

    Private Sub ColorPickerLevel_ColorChanged(sender As Object, e As EventArgs) Handles ColorPickerLevel.ColorChanged

        ' Tag holds the row from the last colour-cell click, and through the row/layer mapping
        ' that row is also the layer index.
        Dim index As Integer = ColorPickerLevel.Tag
        Dim dxfLayer As DxfLayer = m_cSketcherCtrl.DxfModel.Layers(index)
        dxfLayer.Color = WW.Cad.Model.Entities.EntityColor.CreateFromRgb(ColorPickerLevel.Color.ToArgb())
        Me.GridLevels.Rows(index).Cells(2).Style.BackColor = ColorPickerLevel.Color
        m_cSketcherCtrl.UpdateDrawing()

    End Sub

    Private Sub ToggleColorElms_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleColorElms.CheckedChanged

        ' The setting is saved before the colours are applied or reset, so Load restores the
        ' toggle state on the next open.
        SaveSetting("Sketcher", "Settings", "ConvertElementsColor", CStr(Val(ToggleColorElms.Checked)))
        If ToggleColorElms.Checked Then
            m_cSketcherCtrl.ConvertAllElementsToColor(Me.ColorPickerElms.Color)
        Else
            ' Unchecking does not restore colours element by element; ResetAllElementColors calls
            ' ShowCadFile and then re-reads the layers.
            ResetAllElementColors()
        End If
        m_cSketcherCtrl.UpdateDrawing()

    End Sub

    Private Sub ColorPickerElms_ColorChanged(sender As Object, e As EventArgs) Handles ColorPickerElms.ColorChanged
        ' The fields are written in the same order Load parses them: A;R;G;B;Name.
        SaveSetting("Sketcher", "Settings", "ConvertElementsToColor", Me.ColorPickerElms.Color.A & ";" & Me.ColorPickerElms.Color.R & ";" & Me.ColorPickerElms.Color.G & ";" & Me.ColorPickerElms.Color.B & ";" & Me.ColorPickerElms.Color.Name)

        ' The new colour is always saved, but it is applied to the drawing only while the toggle
        ' is on.
        If Me.ToggleColorElms.Checked Then
            m_cSketcherCtrl.ConvertAllElementsToColor(Me.ColorPickerElms.Color)
            m_cSketcherCtrl.UpdateDrawing()
        End If

    End Sub

    Private Sub ResetAllElementColors()

        ' After ShowCadFile, the grid is refilled exactly as in Load. This writes into existing
        ' rows, so the grid must still have a row for each layer.
        m_cSketcherCtrl.ShowCadFile()

        Dim index As Integer
        For index = 0 To m_cSketcherCtrl.DxfModel.Layers.Count - 1
            Dim dxfLayer As DxfLayer = m_cSketcherCtrl.DxfModel.Layers(index)
            Me.GridLevels.Rows(index).Cells(0).Value = dxfLayer.Name
            Me.GridLevels.Rows(index).Cells(1).Value = dxfLayer.Enabled
            Dim cObjectColor As WW.Cad.Model.Entities.EntityColor = WW.Cad.Model.Entities.EntityColor.CreateFromColorIndex(dxfLayer.Color.ColorIndex)
            Try
                Me.GridLevels.Rows(index).Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(cObjectColor.ToArgb)
            Catch ex As Exception
                'Failed to convert color
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Builds the Name, Visible and Color columns. Only Visible is editable, and Color shows its
    ''' value as the cell's back colour. EditOnEnter lets a checkbox toggle on the first click.
    ''' Sorting is turned off so that row order stays equal to layer order.
    ''' </summary>
    Private Sub initGridLevels()

        With Me.GridLevels

            .Columns.Clear()
            .Columns.Add("Name", "Name")
            Dim newc As New DataGridViewCheckBoxColumn

            .Columns.Add(newc)
            .Columns.Add("Color", "Color")

            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            .Columns(0).ReadOnly = True
            .Columns(2).ReadOnly = True

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnEnter

            .Columns(0).Name = "Name"
            .Columns(1).Name = "Visible"
            .Columns(2).Name = "Color"

            .Rows.Clear()

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            .ClearSelection()
            .Refresh()

        End With

    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Must be set before the form's Load event, because Load reads DxfModel from this control.
    ''' </summary>
    Public WriteOnly Property Sketcher As SketcherCtrl
        Set(value As SketcherCtrl)
            m_cSketcherCtrl = value
        End Set
    End Property

#End Region


End Class
