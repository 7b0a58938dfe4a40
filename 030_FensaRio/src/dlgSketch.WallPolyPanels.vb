Imports WW.Cad.Model

''' <summary>
''' The sketcher's panels for walls and polygons, the floor and roof read from the settings that
''' dlgSettings saves, and the file choosers.
''' </summary>
Partial Public Class dlgSketch

    ''' <summary>Floor from the settings: created or not, thickness in the sketch units, reflection.</summary>
    Friend Sub GetActiveFloorInfo()
        ' Val turns the stored text into a number, so a missing key (default 1) makes the floor
        ' active, and "0" or text that does not start with a number makes it inactive.
        m_cActiveFloor.IsActive = Val(GetSetting("Sketcher", "Settings", "CreateFloor", 1)) <> 0
        ' The key ends with the sketch's unit, which VB turns into its underlying number when it
        ' joins the string, so each unit keeps its own thickness. When the unit changes after a
        ' CAD file is loaded, calling this again picks up that unit's value, or 0 if none was
        ' saved.
        m_cActiveFloor.Thickness = Val(GetSetting("Sketcher", "Settings", "ThFloor_" & Me.SketcherCtrl.Units, 0))
        ' Reflection is read from the numbered keys RefFloor1 to RefFloor3. Option 0 has no key
        ' and is the fallback.
        m_cActiveFloor.Reflection = ReflectionSetting("RefFloor")
    End Sub

    ''' <summary>
    ''' Same as GetActiveFloorInfo but for the roof keys. The two objects must exist before either
    ''' method is called, because both write straight into them.
    ''' </summary>
    Friend Sub GetActiveRoofInfo()
        m_cActiveRoof.IsActive = Val(GetSetting("Sketcher", "Settings", "CreateRoof", 1)) <> 0
        ' Thickness is kept per unit, as for the floor: a value saved under millimetres is not
        ' seen after switching to inches.
        m_cActiveRoof.Thickness = Val(GetSetting("Sketcher", "Settings", "ThRoof_" & Me.SketcherCtrl.Units, 0))
        ' Reflection is read from the keys RefRoof1 to RefRoof3.
        m_cActiveRoof.Reflection = ReflectionSetting("RefRoof")
    End Sub

    ''' <summary>The checked reflection option 0-3 as 0, 20, 40, 70 (as dlgWall's options).</summary>
    Private Function ReflectionSetting(ByVal strKey As String) As Integer
        ' The loop counts down, so the highest numbered key that is set wins. Example: RefFloor3 =
        ' "0" and RefFloor2 = "1" gives i = 2, which returns 40. If keys 1 to 3 are all unset or
        ' zero, the result is 0.
        For i As Integer = 3 To 1 Step -1
            ' The array index is the option number, so entry 0 is only reached through the final
            ' Return.
            If Val(GetSetting("Sketcher", "Settings", strKey & i, 0)) <> 0 Then Return {0, 20, 40, 70}(i)
        Next
        Return 0
    End Function

    ''' <summary>The paint last chosen in the wall and polygon panels ("R,G,B" or a texture file): the next one gets it too.</summary>
    Private m_strWallPaint As String = ""
    Private m_strPolyPaint As String = ""

    ''' <summary>The wall panel opens as it was left (its type with that type's sizes); what it shows goes to the wall about to be drawn.</summary>
    Private Sub DisplayPanelWall(ByVal dx As Integer, ByVal dy As Integer)
        ' While this flag is set, the type, size and light handlers return at once. Filling the
        ' combos and restoring the type therefore does not write settings or change the element
        ' halfway through.
        m_bOnInit = True
        DataUtils.populateComboDimension(ComboWallH, "Wall_H", Me.SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboWallTh, "Wall_Th", Me.SketcherCtrl.Units)
        ' This restores the saved wall type and shows that type's sizes, so the combos hold the
        ' values the element should get.
        ShowTypeSetting("Wall", {OptWallExt, OptWallInt}, ComboWallH, ComboWallTh)
        PanelWall.Location = New Point(dx, dy)
        PanelWall.Visible = True
        ' Focus goes into the panel so that its Leave event can hide it again later.
        PanelWall.Focus()
        m_bOnInit = False
        ' Without an active wall, the panel is only shown. The paint chosen so far stays in
        ' m_strWallPaint for the next wall.
        If m_cActiveWall Is Nothing Then Exit Sub
        TakeWallSizes()
        ' If none of the four reflection options is checked, CheckedReflection throws
        ' InvalidOperationException.
        m_cActiveWall.Reflection = CheckedReflection(OptWallReflession0, OptWallReflession1, OptWallReflession2, OptWallReflession3)
        m_cActiveWall.Texture = m_strWallPaint
    End Sub

    Private Sub DisplayPanelPoly(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True
        DataUtils.populateComboDimension(ComboPolyH, "Poly_H", Me.SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboPolyTh, "Poly_Th", Me.SketcherCtrl.Units)
        ' There are three polygon types against two wall types. The settings section "Poly" keeps
        ' their flags and sizes apart from "Wall".
        ShowTypeSetting("Poly", {OptPoly1, OptPoly2, OptPoly3}, ComboPolyH, ComboPolyTh)
        PanelPoly.Location = New Point(dx, dy)
        PanelPoly.Visible = True
        PanelPoly.Focus()
        m_bOnInit = False
        ' As for walls, nothing is copied when no polygon is active.
        If m_cActivePoly Is Nothing Then Exit Sub
        TakePolySizes()
        m_cActivePoly.Reflection = CheckedReflection(OptPolyReflession0, OptPolyReflession1, OptPolyReflession2, OptPolyReflession3)
        m_cActivePoly.Texture = m_strPolyPaint
    End Sub

    ''' <summary>The sizes the wall panel shows go to the wall about to be drawn.</summary>
    Private Sub TakeWallSizes()
        ' Val only accepts "." as the decimal point, so commas are swapped first. Example: "2,5"
        ' becomes "2.5", which gives 2.5. Without the swap, Val would stop at the comma and give
        ' 2.
        m_cActiveWall.Height = Val(ComboWallH.Text.Replace(",", "."))
        m_cActiveWall.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
    End Sub

    ''' <summary>The level and thickness the polygon panel shows go to the polygon about to be drawn.</summary>
    Private Sub TakePolySizes()
        ' The H combo sets the base level (ZPosition) and the Th combo sets Height. This is the
        ' mapping the ComboPoly handlers also use.
        m_cActivePoly.ZPosition = Val(ComboPolyH.Text.Replace(",", "."))
        m_cActivePoly.Height = Val(ComboPolyTh.Text.Replace(",", "."))
    End Sub

    Private Shared Function CheckedReflection(opt0 As RadioButton, opt1 As RadioButton, opt2 As RadioButton, opt3 As RadioButton) As Integer
        ' The checked option is passed to ReflectionOf as if it were the sender, so both paths map
        ' options to values the same way.
        Return ReflectionOf({opt0, opt1, opt2, opt3}.First(Function(o) o.Checked), opt0, opt1, opt2)
    End Function

    ''' <summary>The type kept in the settings (the first one when none is) checked again, and its sizes shown.</summary>
    Private Sub ShowTypeSetting(ByVal strSection As String, ByVal cTypes() As RadioButton, ByVal cH As ComboBox, ByVal cTh As ComboBox)
        For Each o In cTypes
            ' The string "1" or "0" is turned into Boolean: "1" checks the option and "0" clears
            ' it. Only the first type defaults to "1", so a fresh setup starts on it. Text that is
            ' neither a number nor True/False throws InvalidCastException.
            o.Checked = GetSetting("Sketcher", strSection, o.Name, If(o Is cTypes(0), "1", "0"))
        Next
        ' If every stored flag is "0", no option ends up checked and First throws
        ' InvalidOperationException.
        ShowType(strSection, cTypes.First(Function(o) o.Checked), cTypes, cH, cTh)
    End Sub

    ''' <summary>
    ''' A wall type (outer, inner) or polygon type chosen: kept in the settings; the height and thickness last used with it
    ''' in these units are shown again (a type with none keeps what the panel shows); the callers copy what is shown into the element.
    ''' </summary>
    Private Sub ShowType(ByVal strSection As String, ByVal cOpt As RadioButton, ByVal cTypes() As RadioButton, ByVal cH As ComboBox, ByVal cTh As ComboBox)
        ' Only the chosen type is written as "1", so ShowTypeSetting finds exactly one type
        ' checked next time.
        For Each o In cTypes
            SaveSetting("Sketcher", strSection, o.Name, If(o Is cOpt, "1", "0"))
        Next
        ' The keys have the form <option name>_H_<unit> and <option name>_Th_<unit>, the same keys
        ' SaveTypeSize writes.
        Dim strH As String = GetSetting("Sketcher", strSection, cOpt.Name & "_H_" & Me.SketcherCtrl.Units, "")
        Dim strTh As String = GetSetting("Sketcher", strSection, cOpt.Name & "_Th_" & Me.SketcherCtrl.Units, "")
        ' An empty result means nothing was saved for this type and unit, so the combo keeps its
        ' current text. Setting Text also raises the combo's TextChanged handler, which writes the
        ' same value back.
        If strH <> "" Then cH.Text = strH
        If strTh <> "" Then cTh.Text = strTh
    End Sub

    ''' <summary>A size typed or picked in a panel is kept for its checked type, in these units.</summary>
    Private Sub SaveTypeSize(ByVal strSection As String, ByVal cTypes() As RadioButton, ByVal strSize As String, ByVal cCombo As ComboBox)
        ' The value is saved with "." as the decimal point, so Val can read it back whatever
        ' separator the user typed.
        SaveSetting("Sketcher", strSection, cTypes.First(Function(o) o.Checked).Name & "_" & strSize & "_" & Me.SketcherCtrl.Units, cCombo.Text.Replace(",", "."))
    End Sub

    Private Sub OptWallType_CheckedChanged(sender As Object, e As EventArgs) Handles OptWallExt.CheckedChanged, OptWallInt.CheckedChanged
        ' CheckedChanged fires on both the option being cleared and the one being checked. Only
        ' the newly checked one gets through, so the work runs once per switch.
        If m_cActiveWall Is Nothing OrElse m_bOnInit OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        ShowType("Wall", CType(sender, RadioButton), {OptWallExt, OptWallInt}, ComboWallH, ComboWallTh)
        ' The element takes the sizes ShowType has just put into the combos.
        TakeWallSizes()
    End Sub

    Private Sub OptPolyType_CheckedChanged(sender As Object, e As EventArgs) Handles OptPoly1.CheckedChanged, OptPoly2.CheckedChanged, OptPoly3.CheckedChanged
        ' The same guards as for walls: an active polygon, not during panel setup, and only the
        ' option that became checked.
        If m_cActivePoly Is Nothing OrElse m_bOnInit OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        ShowType("Poly", CType(sender, RadioButton), {OptPoly1, OptPoly2, OptPoly3}, ComboPolyH, ComboPolyTh)
        TakePolySizes()
    End Sub

    Private Sub HidePanelWall()
        PanelWall.Visible = False
    End Sub

    Private Sub HidePanelPoly()
        PanelPoly.Visible = False
    End Sub

    Private Sub HidePanelLigth()
        PanelLigth.Visible = False
    End Sub

    ''' <summary>
    ''' When focus moves out of the panel, the panel hides. DisplayPanelWall gives it focus so this
    ''' event can fire.
    ''' </summary>
    Private Sub PanelWall_Leave(sender As Object, e As EventArgs) Handles PanelWall.Leave
        HidePanelWall()
    End Sub

    Private Sub PanelPoly_Leave(sender As Object, e As EventArgs) Handles PanelPoly.Leave
        HidePanelPoly()
    End Sub

    Private Sub ComboWallH_TextChanged(sender As Object, e As EventArgs) Handles ComboWallH.TextChanged
        ' Changes made while the panel is being filled are ignored. With no active wall the typed
        ' value is not saved either.
        If m_cActiveWall Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActiveWall.Height = Val(ComboWallH.Text.Replace(",", "."))
        ' The typed height is saved under the currently checked wall type and unit, so choosing
        ' that type again brings it back.
        SaveTypeSize("Wall", {OptWallExt, OptWallInt}, "H", ComboWallH)
    End Sub

    Private Sub ComboWallTh_TextChanged(sender As Object, e As EventArgs) Handles ComboWallTh.TextChanged
        If m_cActiveWall Is Nothing OrElse m_bOnInit Then Exit Sub
        m_cActiveWall.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
        SaveTypeSize("Wall", {OptWallExt, OptWallInt}, "Th", ComboWallTh)
    End Sub

    ''' <summary>The polygon's height is its base level; its thickness is the height of the solid built on it.</summary>
    Private Sub ComboPolyH_TextChanged(sender As Object, e As EventArgs) Handles ComboPolyH.TextChanged
        If m_cActivePoly Is Nothing OrElse m_bOnInit Then Exit Sub
        ' Polygon H sets ZPosition, not Height. See TakePolySizes.
        m_cActivePoly.ZPosition = Val(ComboPolyH.Text.Replace(",", "."))
        SaveTypeSize("Poly", {OptPoly1, OptPoly2, OptPoly3}, "H", ComboPolyH)
    End Sub

    Private Sub ComboPolyTh_TextChanged(sender As Object, e As EventArgs) Handles ComboPolyTh.TextChanged
        If m_cActivePoly Is Nothing OrElse m_bOnInit Then Exit Sub
        ' Polygon Th sets Height.
        m_cActivePoly.Height = Val(ComboPolyTh.Text.Replace(",", "."))
        SaveTypeSize("Poly", {OptPoly1, OptPoly2, OptPoly3}, "Th", ComboPolyTh)
    End Sub

    Private Sub populateLVWallTextures()
        populateLVTextures(LVWallTexture, "Wall")
    End Sub

    Private Sub populateLVPolyTextures()
        populateLVTextures(LVPolyTexture, "Poly")
    End Sub

    ''' <summary>One item per .jpg in the arch folder's &lt;strType&gt;\Images, as dlgWall lists them.</summary>
    Private Sub populateLVTextures(ByVal cLV As ListView, ByVal strType As String)
        ' When this folder is missing, the list stays empty and nothing is thrown.
        Dim directory As New System.IO.DirectoryInfo(GetArchFolder() & strType & "\Images\")
        If Not directory.Exists Then Exit Sub
        Dim arrFile() As System.IO.FileInfo = directory.GetFiles("*.jpg")
        For i As Integer = 0 To arrFile.Length - 1
            ' Each picture is keyed by its full path. Both the wall list and the polygon list add
            ' to ImageListWallTextures.
            ImageListWallTextures.Images.Add(arrFile(i).FullName, Utils.LoadBitmapCopy(arrFile(i).FullName))
            ' Items are labelled 1 to n in the order GetFiles returns them. ImageKey holds the
            ' full path, which the selection handlers pass on as the paint.
            cLV.Items.Add(New ListViewItem((i + 1).ToString) With {.ImageKey = arrFile(i).FullName})
        Next
    End Sub

    ''' <summary>The light configurations Lights.dat lists for a light and lamp type (the names ApplyLightConfig applies).</summary>
    Private Sub populateComboLigthConfig(ByVal iLight As Integer, ByVal iLamp As Integer, ByVal strConfig As String)
        Utils.populateComboLigthConfigs(ComboLigthConf, iLight, iLamp, strConfig)
    End Sub

    ''' <summary>
    ''' An empty string means the dialog was cancelled, and every caller tests for it before acting.
    ''' strFile only pre-fills the file name box.
    ''' </summary>
    Private Function SelectFile(ByVal dlg As FileDialog, ByVal strFilter As String, ByVal strFile As String) As String
        dlg.Filter = strFilter
        dlg.FileName = strFile
        If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.FileName
        Return ""
    End Function

    Private Function SelectFileXSKToOpen() As String
        ' Opening and saving a sketch use the same .xsk filter and never pre-fill a name.
        Return SelectFile(New OpenFileDialog, "Sketch (*.xsk)|*.xsk", "")
    End Function

    Private Function SelectFileXSKToSave() As String
        Return SelectFile(New SaveFileDialog, "Sketch (*.xsk)|*.xsk", "")
    End Function

    Private Function SelectFileCADToOpen(ByVal strFile As String) As String
        ' A non-empty strFile starts the dialog on that name.
        Return SelectFile(New OpenFileDialog, "CAD drawing (*.dxf;*.dwg)|*.dxf;*.dwg", strFile)
    End Function

    Private Function SelectImageFileToOpen(ByVal strFile As String) As String
        Return SelectFile(New OpenFileDialog, "Image (*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png", strFile)
    End Function

    ''' <summary>When the settings ask for it, the CAD drawing's elements are drawn in the chosen colour ("A;R;G;B;Name").</summary>
    Private Sub VerifyIfConvertAllElementsToColor()
        ' The conversion only runs when ConvertElementsColor reads as a non-zero number. A missing
        ' key gives 0.
        If Val(GetSetting("Sketcher", "Settings", "ConvertElementsColor", 0)) = 0 Then Exit Sub
        Dim f() As String = Split(GetSetting("Sketcher", "Settings", "ConvertElementsToColor", ""), ";")
        ' A value with fewer than four fields is ignored. Any fields after the fourth, such as a
        ' name, are not used.
        If f.Length < 4 Then Exit Sub
        ' With four arguments, FromArgb takes alpha first, so the fields are read as A, R, G, B.
        ' Example: "255;200;0;0" gives opaque red. A field outside 0 to 255 makes FromArgb throw
        ' ArgumentException.
        Me.SketcherCtrl.ConvertAllElementsToColor(Color.FromArgb(CInt(Val(f(0))), CInt(Val(f(1))), CInt(Val(f(2))), CInt(Val(f(3)))))
    End Sub

    Private Sub OptWallReflession_CheckedChanged(sender As Object, e As EventArgs) Handles OptWallReflession0.CheckedChanged, OptWallReflession1.CheckedChanged, OptWallReflession2.CheckedChanged, OptWallReflession3.CheckedChanged
        ' Only the option that became checked updates the wall. There is no m_bOnInit test here,
        ' so changes during panel setup also reach an active wall.
        If m_cActiveWall Is Nothing OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        m_cActiveWall.Reflection = ReflectionOf(sender, OptWallReflession0, OptWallReflession1, OptWallReflession2)
    End Sub

    Private Sub OptPolyReflession_CheckedChanged(sender As Object, e As EventArgs) Handles OptPolyReflession0.CheckedChanged, OptPolyReflession1.CheckedChanged, OptPolyReflession2.CheckedChanged, OptPolyReflession3.CheckedChanged
        If m_cActivePoly Is Nothing OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        m_cActivePoly.Reflection = ReflectionOf(sender, OptPolyReflession0, OptPolyReflession1, OptPolyReflession2)
    End Sub

    ''' <summary>
    ''' Any sender other than the three given options gives 70, which is how option 3 is mapped
    ''' without being passed in. The values match ReflectionSetting's table.
    ''' </summary>
    Private Shared Function ReflectionOf(sender As Object, opt0 As RadioButton, opt1 As RadioButton, opt2 As RadioButton) As Integer
        If sender Is opt0 Then Return 0
        If sender Is opt1 Then Return 20
        If sender Is opt2 Then Return 40
        Return 70
    End Function

    ''' <summary>A colour swatch paints the wall (or polygon) "R,G,B", as dlgWall stores a colour.</summary>
    Private Sub WallSwatch_Click(sender As Object, e As EventArgs) Handles PC1.Click, PC2.Click, PC3.Click, PC4.Click, PC5.Click, PC6.Click, PC7.Click, PC8.Click, PC9.Click, PC10.Click, PC11.Click, PC12.Click, PC13.Click, PC14.Click, PC15.Click, PC16.Click, PC17.Click, PC18.Click, PC19.Click, PC20.Click, PC21.Click, PC22.Click, PC23.Click, PC24.Click, PC25.Click
        ' The swatch's own BackColor is the paint. For example, 200,120,40 becomes "200,120,40";
        ' alpha is dropped.
        SetWallPaint(ColorText(CType(sender, Panel).BackColor))
    End Sub

    Private Sub PolySwatch_Click(sender As Object, e As EventArgs) Handles PP1.Click, PP2.Click, PP3.Click, PP4.Click, PP5.Click, PP6.Click, PP7.Click, PP8.Click, PP9.Click, PP10.Click, PP11.Click, PP12.Click, PP13.Click, PP14.Click, PP15.Click, PP16.Click, PP17.Click, PP18.Click, PP19.Click, PP20.Click, PP21.Click, PP22.Click, PP23.Click, PP24.Click, PP25.Click
        SetPolyPaint(ColorText(CType(sender, Panel).BackColor))
    End Sub

    Private Sub SetWallPaint(ByVal strPaint As String)
        ' The paint is kept even when no wall is active, so DisplayPanelWall can give it to the
        ' next wall.
        m_strWallPaint = strPaint
        If m_cActiveWall IsNot Nothing Then m_cActiveWall.Texture = strPaint
    End Sub

    Private Sub SetPolyPaint(ByVal strPaint As String)
        m_strPolyPaint = strPaint
        If m_cActivePoly IsNot Nothing Then m_cActivePoly.Texture = strPaint
    End Sub

    Private Shared Function ColorText(c As Color) As String
        ' The format is "R,G,B" in decimal with no spaces. Texture paints are file paths instead,
        ' from the list views.
        Return c.R & "," & c.G & "," & c.B
    End Function

    Private Sub WallSwatch_MouseEnter(sender As Object, e As EventArgs) Handles PC1.MouseEnter, PC2.MouseEnter, PC3.MouseEnter, PC4.MouseEnter, PC5.MouseEnter, PC6.MouseEnter, PC7.MouseEnter, PC8.MouseEnter, PC9.MouseEnter, PC10.MouseEnter, PC11.MouseEnter, PC12.MouseEnter, PC13.MouseEnter, PC14.MouseEnter, PC15.MouseEnter, PC16.MouseEnter, PC17.MouseEnter, PC18.MouseEnter, PC19.MouseEnter, PC20.MouseEnter, PC21.MouseEnter, PC22.MouseEnter, PC23.MouseEnter, PC24.MouseEnter, PC25.MouseEnter
        ' The previously highlighted swatch gets its 3D border back before the new one is marked
        ' with a single border. Wall and polygon swatches track their highlight separately.
        If CurrSwatch IsNot Nothing Then CurrSwatch.BorderStyle = BorderStyle.Fixed3D
        CurrSwatch = CType(sender, Panel)
        CurrSwatch.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub PolySwatch_MouseEnter(sender As Object, e As EventArgs) Handles PP1.MouseEnter, PP2.MouseEnter, PP3.MouseEnter, PP4.MouseEnter, PP5.MouseEnter, PP6.MouseEnter, PP7.MouseEnter, PP8.MouseEnter, PP9.MouseEnter, PP10.MouseEnter, PP11.MouseEnter, PP12.MouseEnter, PP13.MouseEnter, PP14.MouseEnter, PP15.MouseEnter, PP16.MouseEnter, PP17.MouseEnter, PP18.MouseEnter, PP19.MouseEnter, PP20.MouseEnter, PP21.MouseEnter, PP22.MouseEnter, PP23.MouseEnter, PP24.MouseEnter, PP25.MouseEnter
        If CurrPSwatch IsNot Nothing Then CurrPSwatch.BorderStyle = BorderStyle.Fixed3D
        CurrPSwatch = CType(sender, Panel)
        CurrPSwatch.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub Swatch_MouseLeave(sender As Object, e As EventArgs) Handles PC1.MouseLeave, PC2.MouseLeave, PC3.MouseLeave, PC4.MouseLeave, PC5.MouseLeave, PC6.MouseLeave, PC7.MouseLeave, PC8.MouseLeave, PC9.MouseLeave, PC10.MouseLeave, PC11.MouseLeave, PC12.MouseLeave, PC13.MouseLeave, PC14.MouseLeave, PC15.MouseLeave, PC16.MouseLeave, PC17.MouseLeave, PC18.MouseLeave, PC19.MouseLeave, PC20.MouseLeave, PC21.MouseLeave, PC22.MouseLeave, PC23.MouseLeave, PC24.MouseLeave, PC25.MouseLeave,
            PP1.MouseLeave, PP2.MouseLeave, PP3.MouseLeave, PP4.MouseLeave, PP5.MouseLeave, PP6.MouseLeave, PP7.MouseLeave, PP8.MouseLeave, PP9.MouseLeave, PP10.MouseLeave, PP11.MouseLeave, PP12.MouseLeave, PP13.MouseLeave, PP14.MouseLeave, PP15.MouseLeave, PP16.MouseLeave, PP17.MouseLeave, PP18.MouseLeave, PP19.MouseLeave, PP20.MouseLeave, PP21.MouseLeave, PP22.MouseLeave, PP23.MouseLeave, PP24.MouseLeave, PP25.MouseLeave
        ' Leaving any swatch, wall or polygon, resets its border. The Curr variables still point
        ' to it until another swatch is entered.
        CType(sender, Panel).BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub btnWallOtherColors_Click(sender As Object, e As EventArgs) Handles btnWallOtherColors.Click
        Using dlg As New ColorDialog
            ' A cancelled colour dialog leaves the paint unchanged.
            If dlg.ShowDialog(Me) = DialogResult.OK Then SetWallPaint(ColorText(dlg.Color))
        End Using
    End Sub

    Private Sub btnPolyOtherColors_Click(sender As Object, e As EventArgs) Handles btnPolyOtherColors.Click
        Using dlg As New ColorDialog
            If dlg.ShowDialog(Me) = DialogResult.OK Then SetPolyPaint(ColorText(dlg.Color))
        End Using
    End Sub

    ''' <summary>Paint "Color" shows the swatches, "Texture" the pictures in their place (as dlgWall).</summary>
    Private Sub ComboWallPaint_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboWallPaint.SelectedIndexChanged
        ' Index 1 means Texture. Any other index, including -1 when nothing is selected, shows the
        ' colour swatches.
        ShowPaint(ComboWallPaint.SelectedIndex = 1, LVWallTexture, PanelWallColors)
    End Sub

    Private Sub ComboPolyPaint_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboPolyPaint.SelectedIndexChanged
        ShowPaint(ComboPolyPaint.SelectedIndex = 1, LVPolyTexture, PanelPolyColors)
    End Sub

    Private Shared Sub ShowPaint(bTexture As Boolean, cLV As ListView, cColors As Panel)
        ' The list is moved into the swatch panel's parent and placed at the swatch panel's
        ' location, so switching paint swaps the two in the same spot.
        cLV.Parent = cColors.Parent
        cLV.Location = cColors.Location
        cLV.Visible = bTexture
        cColors.Visible = Not bTexture
    End Sub

    Private Sub LVWallTexture_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LVWallTexture.SelectedIndexChanged
        ' Choosing an item sets its full image path as the paint. When a selection is cleared, the
        ' event fires with no items selected, and the paint stays as it was.
        If LVWallTexture.SelectedItems.Count > 0 Then SetWallPaint(LVWallTexture.SelectedItems(0).ImageKey)
    End Sub

    Private Sub LVPolyTexture_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LVPolyTexture.SelectedIndexChanged
        If LVPolyTexture.SelectedItems.Count > 0 Then SetPolyPaint(LVPolyTexture.SelectedItems(0).ImageKey)
    End Sub

    ''' <summary>Shows or hides the panel's texture list, as btnExpandDoor does.</summary>
    Private Sub btnExpandWall_Click(sender As Object, e As EventArgs) Handles btnExpandWall.Click
        Expand(PanelWall, LVWallTexture, btnExpandWall)
    End Sub

    Private Sub btnExpandPoly_Click(sender As Object, e As EventArgs) Handles btnExpandPoly.Click
        Expand(PanelPoly, LVPolyTexture, btnExpandPoly)
    End Sub

    Private Shared Sub Expand(cPanel As Panel, cLV As ListView, btn As Button)
        ' A panel wider than the list's Left edge is taken as expanded. Example: list Left 300 and
        ' Width 200 collapse to 300 and expand to 504, leaving a 4-pixel margin.
        If cPanel.Width > cLV.Left Then
            cPanel.Width = cLV.Left
            btn.Text = ">"
        Else
            cPanel.Width = cLV.Left + cLV.Width + 4
            btn.Text = "<"
        End If
    End Sub

    ''' <summary>
    ''' A light option changed: it is kept in the settings DisplayPanelLigth reads, and the panel is read
    ''' again into the active light (a new light or lamp type lists its own configurations).
    ''' </summary>
    Private Sub LigthOptions_Changed(sender As Object, e As EventArgs) Handles OptLight1.CheckedChanged, OptLight2.CheckedChanged, OptLight3.CheckedChanged,
            OptLamp1.CheckedChanged, OptLamp2.CheckedChanged, OptLamp3.CheckedChanged, OptLamp4.CheckedChanged, OptDir1.CheckedChanged, OptDir2.CheckedChanged,
            UDLampPower.ValueChanged, ComboLigthDist.TextChanged, ComboLigthConf.SelectedIndexChanged
        ' Changes made while DisplayPanelLigth fills the panel, or while no light is active, are
        ' not saved.
        If m_bOnInit OrElse m_cActiveLigth Is Nothing Then Exit Sub
        ' Only radio buttons are filtered on Checked. The number box and combo changes always go
        ' on.
        If TypeOf sender Is RadioButton AndAlso Not CType(sender, RadioButton).Checked Then Exit Sub
        For Each o In {OptLight1, OptLight2, OptLight3, OptDir1, OptDir2, OptLamp1, OptLamp2, OptLamp3, OptLamp4}
            ' Substring(3) drops the first three characters of the control name. For example,
            ' OptLight1 is saved under "Light1".
            SaveSetting("Sketcher", "Ligth", o.Name.Substring(3), If(o.Checked, "1", "0"))
        Next
        ' Light type 1 and the other types keep separate distances per unit. The unit follows
        ' "Height_1" or "Height_2" directly, with no separator.
        SaveSetting("Sketcher", "Ligth", If(OptLight1.Checked, "Height_1", "Height_2") & Me.SketcherCtrl.Units, ComboLigthDist.Text.Replace(",", "."))
        SaveSetting("Sketcher", "Ligth", "LampPower", CStr(UDLampPower.Value))
        If sender Is ComboLigthConf Then
            ' FindIndex gives a zero-based index, or -1 when no option is checked. Example:
            ' OptLight2 and OptLamp3 give the key "LampConfig1_2".
            Dim iLight As Integer = Array.FindIndex({OptLight1, OptLight2, OptLight3}, Function(o) o.Checked)
            Dim iLamp As Integer = Array.FindIndex({OptLamp1, OptLamp2, OptLamp3, OptLamp4}, Function(o) o.Checked)
            ' The configuration is only saved when the combo itself changed. Other changes leave
            ' the stored choice for this light and lamp pair alone.
            SaveSetting("Sketcher", "Ligth", "LampConfig" & iLight & "_" & iLamp, ComboLigthConf.Text)
        End If
        ' The panel is rebuilt at its current position from the settings just written, so the
        ' light follows what was saved.
        DisplayPanelLigth(PanelLigth.Left, PanelLigth.Top)
    End Sub

    ''' <summary>1.2 s after the mouse enters the sketch, the option panels step aside.</summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        ' The timer is switched off first so the panels are hidden once per entry into the sketch.
        ' The next MouseEnter starts it again.
        Timer.Enabled = False
        HidePanelWall()
        HidePanelPoly()
        HidePanelWinDoor()
        HidePanelCamera()
        HidePanelLigth()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' The message shows the form caption and this assembly's version, with the button text as
        ' the title.
        MessageBox.Show(Me, Me.Text & vbCrLf & "Version " & GetType(dlgSketch).Assembly.GetName().Version.ToString(), ToolStripButton1.Text)
    End Sub
End Class
