' Loads and saves the settings dialog's options through the registry-backed GetSetting and
' SaveSetting calls, in section "Settings" under "Sketcher", with the window position kept under
' "JalsarioSketcher". The Load handler reads each stored value into its control, and ApplyChanges
' writes the same keys back from the controls, so the two must agree on key names and value
' formats. Apply saves and leaves the dialog open, OK saves and then closes, and Cancel closes
' without saving any options. Both methods map the unit combo index to a DrawingUnits value in the
' same way, and that unit forms part of the thickness keys.
Imports WW.Cad.Model
Imports WW.Cad.Drawing
Imports Infragistics.Win.UltraWinEditors

Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keys never saved fall back to the last GetSetting argument: snap, floor and roof creation
    ''' on, millimeters, reflection option 0 for floor and roof, and paint mode index 0.
    ''' </summary>
    Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sBgColor As String
        Dim sConvElmsColor As String
        Dim selFloorPaintBackColor As String
        Dim selRoofPaintBackColor As String

        ' The wait cursor covers the texture list fill and the combo population, and it is reset
        ' to the default at the end of this handler.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Top = Val(GetSetting("JalsarioSketcher", "Settings", "Top", Me.Top))
        Me.Left = Val(GetSetting("JalsarioSketcher", "Settings", "Left", Me.Left))
        ' A stored position past the screen edge is reset to half the screen size, e.g. Left 3000
        ' on a 1920-wide screen becomes 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2

        'Load Textures   
        populateLVTextures()

        'Unit of Measure retrieve
        OptUnitOfMeasure.SelectedIndex = Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", 0))

        ' The stored string is converted to Boolean when assigned to Checked, so an unsaved key
        ' gives the default 1, which means checked.
        ToggleEnableSnap.Checked = GetSetting("Sketcher", "Settings", "EnableSnap", 1)
        ToggleCreateFloor.Checked = GetSetting("Sketcher", "Settings", "CreateFloor", 1)
        ToggleCreateRoof.Checked = GetSetting("Sketcher", "Settings", "CreateRoof", 1)

        Dim UnitOfMeasure As DrawingUnits
        ' The index order must match the OptUnitOfMeasure items and the identical Select Case in
        ' ApplyChanges; an index outside 0–5 leaves UnitOfMeasure at the enum's default value.
        Select Case OptUnitOfMeasure.SelectedIndex
            Case 0
                UnitOfMeasure = DrawingUnits.Millimeters
            Case 1
                UnitOfMeasure = DrawingUnits.Centimeters
            Case 2
                UnitOfMeasure = DrawingUnits.Meters
            Case 3
                UnitOfMeasure = DrawingUnits.Inches
            Case 4
                UnitOfMeasure = DrawingUnits.Feet
            Case 5
                UnitOfMeasure = DrawingUnits.Yards
        End Select
        ' Both combos are filled from the same "Wall_Th" source in the loaded unit before any
        ' stored thickness is written into their Text.
        Call DataUtils.populateComboDimension(Me.ComboFloorTh, "Wall_Th", UnitOfMeasure)
        Call DataUtils.populateComboDimension(Me.ComboRoofTh, "Wall_Th", UnitOfMeasure)

        ' A missing, zero or non-numeric stored thickness leaves the combo text as
        ' populateComboDimension left it.
        If Val(GetSetting("Sketcher", "Settings", "ThFloor_" & UnitOfMeasure, 0)) <> 0 Then Me.ComboFloorTh.Text = Val(GetSetting("Sketcher", "Settings", "ThFloor_" & UnitOfMeasure, 0))
        If Val(GetSetting("Sketcher", "Settings", "ThRoof_" & UnitOfMeasure, 0)) <> 0 Then Me.ComboRoofTh.Text = Val(GetSetting("Sketcher", "Settings", "ThRoof_" & UnitOfMeasure, 0))

        ' Each surface has four options, and the defaults check only option 0.
        OptFloorReflession0.Checked = GetSetting("Sketcher", "Settings", "RefFloor0", 1)
        OptFloorReflession1.Checked = GetSetting("Sketcher", "Settings", "RefFloor1", 0)
        OptFloorReflession2.Checked = GetSetting("Sketcher", "Settings", "RefFloor2", 0)
        OptFloorReflession3.Checked = GetSetting("Sketcher", "Settings", "RefFloor3", 0)
        OptRoofReflession0.Checked = GetSetting("Sketcher", "Settings", "RefRoof0", 1)
        OptRoofReflession1.Checked = GetSetting("Sketcher", "Settings", "RefRoof1", 0)
        OptRoofReflession2.Checked = GetSetting("Sketcher", "Settings", "RefRoof2", 0)
        OptRoofReflession3.Checked = GetSetting("Sketcher", "Settings", "RefRoof3", 0)

        ' These indices also decide what ApplyChanges stores in TextureFloor and TextureRoof:
        ' index 0 stores a preview colour, and any other index stores a texture key.
        ComboFloorPaint.SelectedIndex = Val(GetSetting("Sketcher", "Settings", "PaintFloor", 0))
        ComboRoofPaint.SelectedIndex = Val(GetSetting("Sketcher", "Settings", "PaintRoof", 0))

        ' The stored string is either "R,G,B" or a texture image key, and it is passed on
        ' unparsed; populateLVTextures has already filled the texture lists by this point.
        selFloorPaintBackColor = GetSetting("Sketcher", "Settings", "TextureFloor", "")
        Call ShowPaintFloorInfo(selFloorPaintBackColor)
        selRoofPaintBackColor = GetSetting("Sketcher", "Settings", "TextureRoof", "")
        Call ShowPaintRoofInfo(selRoofPaintBackColor)

        'BACKGROUND COLOR
        sBgColor = GetSetting("Sketcher", "Settings", "BackgroundColor", "")
        ' ApplyChanges writes this value as "A;R;G;B;Name", e.g. "255;255;255;255;White" gives
        ' opaque white with picker text "White"; a value with fewer than four fields throws
        ' IndexOutOfRangeException.
        If sBgColor <> "" Then
            Dim vArrFields As String() = Split(sBgColor, ";")
            Dim a As Integer = Val(vArrFields(0))
            Dim r As Integer = Val(vArrFields(1))
            Dim g As Integer = Val(vArrFields(2))
            Dim b As Integer = Val(vArrFields(3))
            Dim bgColor As Color = Color.FromArgb(a, r, g, b)
            ColorPickerBackground.Color = bgColor
            ' The fifth field is optional, and when it is absent or empty the picker's Text is
            ' left as it is.
            If vArrFields.Length > 4 Then
                If vArrFields(4) <> "" Then
                    ColorPickerBackground.Text = vArrFields(4)
                End If
            End If
        End If

        'COMPENTENTS COLOR
        ToggleColorElms.Checked = GetSetting("Sketcher", "Settings", "ConvertElementsColor", 0)
        ' This uses the same five-field format as the background colour, and the toggle is read
        ' separately from the colour itself.
        sConvElmsColor = GetSetting("Sketcher", "Settings", "ConvertElementsToColor", "")
        If sConvElmsColor <> "" Then
            Dim vArrFields As String() = Split(sConvElmsColor, ";")
            Dim a As Integer = Val(vArrFields(0))
            Dim r As Integer = Val(vArrFields(1))
            Dim g As Integer = Val(vArrFields(2))
            Dim b As Integer = Val(vArrFields(3))
            Dim elmsColor As Color = Color.FromArgb(a, r, g, b)
            ColorPickerElms.Color = elmsColor
            If vArrFields.Length > 4 Then
                If vArrFields(4) <> "" Then
                    ColorPickerElms.Text = vArrFields(4)
                End If
            End If
        End If

        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Position is saved on every close, Cancel included, and under "JalsarioSketcher" rather than
    ''' "Sketcher", so it lives apart from the other settings.
    ''' </summary>
    Private Sub dlgWall_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("JalsarioSketcher", "Settings", "Top", Me.Top)
        SaveSetting("JalsarioSketcher", "Settings", "Left", Me.Left)
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyChanges()
    End Sub

    ''' <summary>
    ''' Saves before closing, while Apply saves and keeps the dialog open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ApplyChanges()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes each control's state under the keys the Load handler reads, in the formats its
    ''' parsing expects; no value is validated here.
    ''' </summary>
    Private Sub ApplyChanges()
        Dim UnitOfMeasure As DrawingUnits
        SaveSetting("Sketcher", "Settings", "UnitOfMeasure", OptUnitOfMeasure.SelectedIndex)
        SaveSetting("Sketcher", "Settings", "EnableSnap", Val(ToggleEnableSnap.Checked))
        SaveSetting("Sketcher", "Settings", "CreateFloor", Val(ToggleCreateFloor.Checked))
        SaveSetting("Sketcher", "Settings", "CreateRoof", Val(ToggleCreateRoof.Checked))

        ' Color.Name is a known colour name such as "White" or, for any other colour, its ARGB
        ' value in hex such as "ff0080ff"; Load puts it back into the picker's Text.
        SaveSetting("Sketcher", "Settings", "BackgroundColor", _
                    ColorPickerBackground.Color.A & ";" & _
                    ColorPickerBackground.Color.R & ";" & _
                    ColorPickerBackground.Color.G & ";" & _
                    ColorPickerBackground.Color.B & ";" & _
                    ColorPickerBackground.Color.Name)

        SaveSetting("Sketcher", "Settings", "ConvertElementsColor", Val(ToggleColorElms.Checked))
        SaveSetting("Sketcher", "Settings", "ConvertElementsToColor", _
                    ColorPickerElms.Color.A & ";" & _
                    ColorPickerElms.Color.R & ";" & _
                    ColorPickerElms.Color.G & ";" & _
                    ColorPickerElms.Color.B & ";" & _
                    ColorPickerElms.Color.Name)

        ' This mapping must match the one in Load, or thicknesses would be saved under a different
        ' unit key than the one they are read from.
        Select Case OptUnitOfMeasure.SelectedIndex
            Case 0
                UnitOfMeasure = DrawingUnits.Millimeters
            Case 1
                UnitOfMeasure = DrawingUnits.Centimeters
            Case 2
                UnitOfMeasure = DrawingUnits.Meters
            Case 3
                UnitOfMeasure = DrawingUnits.Inches
            Case 4
                UnitOfMeasure = DrawingUnits.Feet
            Case 5
                UnitOfMeasure = DrawingUnits.Yards
        End Select
        'THICKNESS
        SaveSetting("Sketcher", "Settings", "ThFloor_" & UnitOfMeasure, ComboFloorTh.Text.Replace(",", "."))
        ' Both thickness keys use the unit selected now, so stored values for other units stay
        ' intact; commas become periods because Val on load reads "2,5" as 2 but "2.5" as 2.5.
        SaveSetting("Sketcher", "Settings", "ThRoof_" & UnitOfMeasure, ComboRoofTh.Text.Replace(",", "."))
        'OPTIONS
        SaveSetting("Sketcher", "Settings", "RefFloor0", Val(OptFloorReflession0.Checked))
        SaveSetting("Sketcher", "Settings", "RefFloor1", Val(OptFloorReflession1.Checked))
        SaveSetting("Sketcher", "Settings", "RefFloor2", Val(OptFloorReflession2.Checked))
        SaveSetting("Sketcher", "Settings", "RefFloor3", Val(OptFloorReflession3.Checked))
        SaveSetting("Sketcher", "Settings", "RefRoof0", Val(OptRoofReflession0.Checked))
        SaveSetting("Sketcher", "Settings", "RefRoof1", Val(OptRoofReflession1.Checked))
        SaveSetting("Sketcher", "Settings", "RefRoof2", Val(OptRoofReflession2.Checked))
        SaveSetting("Sketcher", "Settings", "RefRoof3", Val(OptRoofReflession3.Checked))

        'PAINTING MODE
        SaveSetting("Sketcher", "Settings", "PaintFloor", ComboFloorPaint.SelectedIndex)
        SaveSetting("Sketcher", "Settings", "PaintRoof", ComboRoofPaint.SelectedIndex)
        ' Mode 0 stores the floor preview's back colour as "R,G,B" without alpha, e.g.
        ' "200,180,150"; other modes store the selected texture's ImageKey, and with no texture
        ' selected the previously stored TextureFloor value is kept.
        If ComboFloorPaint.SelectedIndex = 0 Then
            SaveSetting("Sketcher", "Settings", "TextureFloor", PicFloorPreview.BackColor.R & "," & PicFloorPreview.BackColor.G & "," & PicFloorPreview.BackColor.B)
        Else
            If LVFloorTexture.SelectedItems.Count > 0 Then SaveSetting("Sketcher", "Settings", "TextureFloor", LVFloorTexture.SelectedItems(0).ImageKey)
        End If

        ' The roof follows the same rule, using its own preview and texture list.
        If ComboRoofPaint.SelectedIndex = 0 Then
            SaveSetting("Sketcher", "Settings", "TextureRoof", PicRoofPreview.BackColor.R & "," & PicRoofPreview.BackColor.G & "," & PicRoofPreview.BackColor.B)
        Else
            If LVRoofTexture.SelectedItems.Count > 0 Then SaveSetting("Sketcher", "Settings", "TextureRoof", LVRoofTexture.SelectedItems(0).ImageKey)
        End If
    End Sub

End Class
