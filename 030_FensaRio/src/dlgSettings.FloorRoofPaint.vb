' Floor and roof paint settings for the settings form, each with a mode combo (index 0 is solid
' colour, any other index is texture), a 25-panel colour swatch grid, a colour-dialog button, a
' texture list view and a preview picture box whose BackColor or image shows the current choice.
' ShowPaintFloorInfo and ShowPaintRoofInfo turn a stored paint string into that state: a value
' containing a backslash is read as a texture file path, and any other value as comma-separated
' red, green and blue. Path matching only finds an item once populateLVTextures has filled both
' list views. Setting the mode combo's SelectedIndex fires its SelectedIndexChanged handler, which
' swaps the swatches and the texture list. The unit handler refills both thickness combos and
' restores the thickness last saved for the chosen unit.
Imports WW.Cad
Imports WW.Cad.Model

Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    Private Sub ShowPaintFloorInfo(ByVal strPaint As String)
        Dim nItem As Integer
        Dim lvItem As ListViewItem
        Dim l_blue As Integer
        Dim l_green As Integer
        Dim l_red As Integer
        Dim aVar() As String

        ' Empty input clears the preview to the form's colour and leaves the mode combo as it is.
        If strPaint <> "" Then ' provides defaults in case of empty data (e.g. new file)

            ' A path with no existing file, or one that matches no list item, changes nothing; a
            ' matching file that is not in the list still switches the combo to texture, but
            ' nothing gets selected or previewed.
            If strPaint.Contains("\") Then
                ' load from file .. the value is the path to a standard material file eg
                ' Standard_Floor_Concrete.jpg from which we can figure out the path
                If My.Computer.FileSystem.FileExists(strPaint) Then
                    ' Changing the index runs ComboPaint_SelectedIndexChanged, which shows the
                    ' texture list before the item is picked below.
                    ComboFloorPaint.SelectedIndex = 1 ' select paint from back end order here .. is now texture
                    For nItem = 0 To Me.LVFloorTexture.Items.Count - 1
                        lvItem = Me.LVFloorTexture.Items.Item(nItem)
                        ' ImageKey holds the full file path given by populateLVTextures, so
                        ' strPaint must be exactly that path to match.
                        If lvItem.ImageKey = strPaint Then
                            lvItem.EnsureVisible()
                            lvItem.Selected() = True
                            lvItem.Focused() = True
                            Me.LVFloorTexture.Refresh()
                            Utils.ShowPicture(PicFloorPreview, strPaint)

                            Exit For
                        End If
                    Next
                End If
            Else
                ' For example "200,150,100" gives UBound 2, so red is 200, green 150 and blue 100;
                ' "200,150" gives UBound 1 and is ignored. Parts after the third are dropped, and
                ' Val turns text that is not numeric into 0.
                aVar = Split(strPaint, ",")
                If UBound(aVar) > 1 Then
                    ComboFloorPaint.SelectedIndex = 0
                    l_red = Val(aVar(0))
                    l_green = Val(aVar(1))
                    l_blue = Val(aVar(2))
                    ' Color.FromArgb throws ArgumentException when a part is outside 0 to 255.
                    Me.PicFloorPreview.BackColor = Color.FromArgb(l_red, l_green, l_blue)
                    PicFloorPreview.Visible = True
                    PicFloorPreview.BringToFront()
                    PicFloorPreview.Refresh()
                    Me.PicFloorPreview.BorderStyle = BorderStyle.FixedSingle
                End If
            End If
        Else
            PicFloorPreview.BackColor = Me.BackColor
        End If

    End Sub
    ''' <summary>
    ''' Mirror of ShowPaintFloorInfo for the roof controls; the two must be kept in step by hand.
    ''' </summary>
    Private Sub ShowPaintRoofInfo(ByVal strPaint As String)
        Dim nItem As Integer
        Dim lvItem As ListViewItem
        Dim l_blue As Integer
        Dim l_green As Integer
        Dim l_red As Integer
        Dim aVar() As String

        If strPaint <> "" Then ' provides defaults in case of empty data (e.g. new file)

            If strPaint.Contains("\") Then
                ' load from file .. the value is the path to a standard material file eg
                ' Standard_Roof_Concrete.jpg from which we can figure out the path
                If My.Computer.FileSystem.FileExists(strPaint) Then
                    ' Runs ComboPaintRoof_SelectedIndexChanged, bringing up the roof texture list.
                    ComboRoofPaint.SelectedIndex = 1 ' select paint from back end order here .. is now texture
                    For nItem = 0 To Me.LVRoofTexture.Items.Count - 1
                        lvItem = Me.LVRoofTexture.Items.Item(nItem)
                        If lvItem.ImageKey = strPaint Then
                            lvItem.EnsureVisible()
                            lvItem.Selected() = True
                            lvItem.Focused() = True
                            Me.LVRoofTexture.Refresh()
                            Utils.ShowPicture(PicRoofPreview, strPaint)

                            Exit For
                        End If
                    Next
                End If
            Else
                aVar = Split(strPaint, ",")
                If UBound(aVar) > 1 Then
                    ComboRoofPaint.SelectedIndex = 0
                    l_red = Val(aVar(0))
                    l_green = Val(aVar(1))
                    l_blue = Val(aVar(2))
                    Me.PicRoofPreview.BackColor = Color.FromArgb(l_red, l_green, l_blue)
                    PicRoofPreview.Visible = True
                    PicRoofPreview.BringToFront()
                    PicRoofPreview.Refresh()
                    Me.PicRoofPreview.BorderStyle = BorderStyle.FixedSingle
                End If
            End If
        Else
            PicRoofPreview.BackColor = Me.BackColor
        End If

    End Sub

    Private Sub populateLVTextures()
        Dim strPath As String
        strPath = Utils.GetArchFolder
        Dim lvItem As ListViewItem
        Dim lvItemR As ListViewItem
        ' The folder value is joined without adding a separator. Both the floor and roof lists
        ' draw only from this Floor folder.
        strPath = strPath & "Floor\Images\"
        Dim d As New System.IO.DirectoryInfo(strPath)
        Dim Files() As System.IO.FileInfo
        Files = d.GetFiles("*.jpg")
        Dim bm As System.Drawing.Bitmap
        For nfile As Integer = 0 To Files.Length - 1
            Dim file As System.IO.FileInfo = Files(nfile)
            bm = Utils.LoadBitmapCopy(file.FullName)
            ' Each bitmap is keyed by its full path, the same string later used as the item's
            ' ImageKey.
            ImageListWallTextures.Images.Add(file.FullName, bm)
            ' Item text is the 1-based position, so the first file is labelled "1".
            lvItem = New ListViewItem((nfile + 1).ToString, nfile)
            lvItem.ImageKey = file.FullName
            LVFloorTexture.Items.Add(lvItem)
            ' A ListViewItem can belong to only one ListView, so the roof list gets its own item
            ' for each file.
            lvItemR = New ListViewItem((nfile + 1).ToString, nfile)
            lvItemR.ImageKey = file.FullName
            LVRoofTexture.Items.Add(lvItemR)
        Next
    End Sub

    ''' <summary>
    ''' Handles all 25 floor swatches, PC1 to PC25.
    ''' </summary>
    Private Sub ColorPanels_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PC1.MouseEnter, PC2.MouseEnter, PC3.MouseEnter, PC4.MouseEnter, PC5.MouseEnter, PC6.MouseEnter, _
    PC7.MouseEnter, PC8.MouseEnter, PC9.MouseEnter, PC10.MouseEnter, PC11.MouseEnter, PC12.MouseEnter, _
    PC13.MouseEnter, PC14.MouseEnter, PC15.MouseEnter, PC16.MouseEnter, PC17.MouseEnter, PC18.MouseEnter, _
    PC19.MouseEnter, PC20.MouseEnter, PC21.MouseEnter, PC22.MouseEnter, PC23.MouseEnter, PC24.MouseEnter, PC25.MouseEnter

        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)
        ' The earlier swatch is set back to 3D first, so only one swatch shows the flat highlight
        ' border even if its MouseLeave was missed. The Catch covers the first hover, when
        ' CurrSwatch does not yet point to a panel.
        Try
            CurrSwatch.BorderStyle = BorderStyle.Fixed3D
        Catch ex As Exception ' where name not defined yet
        End Try
        CurrSwatch = thePanel
        CurrSwatch.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub ColorPanels_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PC1.MouseLeave, PC2.MouseLeave, PC3.MouseLeave, PC4.MouseLeave, PC5.MouseLeave, PC6.MouseLeave, _
    PC7.MouseLeave, PC8.MouseLeave, PC9.MouseLeave, PC10.MouseLeave, PC11.MouseLeave, PC12.MouseLeave, _
    PC13.MouseLeave, PC14.MouseLeave, PC15.MouseLeave, PC16.MouseLeave, PC17.MouseLeave, PC18.MouseLeave, _
    PC19.MouseLeave, PC20.MouseLeave, PC21.MouseLeave, PC22.MouseLeave, PC23.MouseLeave, PC24.MouseLeave, PC25.MouseLeave
        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)

        ' Unlike MouseEnter, this leaves CurrSwatch pointing at the panel just left.
        thePanel.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub ColorPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PC1.Click, PC2.Click, PC3.Click, PC4.Click, PC5.Click, PC6.Click, _
    PC7.Click, PC8.Click, PC9.Click, PC10.Click, PC11.Click, PC12.Click, _
    PC13.Click, PC14.Click, PC15.Click, PC16.Click, PC17.Click, PC18.Click, _
    PC19.Click, PC20.Click, PC21.Click, PC22.Click, PC23.Click, PC24.Click, PC25.Click
        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)
        ' The preview's BackColor holds the chosen solid colour, the same property
        ' ShowPaintFloorInfo fills from a stored value.
        PicFloorPreview.BackColor = thePanel.BackColor
    End Sub
    Private Sub btnOtherColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFloorOtherColors.Click
        ' The ColorDialog is shared by the floor and roof buttons; Cancel leaves the preview as it
        ' was.
        If ColorDialog.ShowDialog() = DialogResult.OK Then
            PicFloorPreview.BackColor = ColorDialog.Color
        End If
    End Sub


    Private Sub ComboPaint_SelectedIndexChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles ComboFloorPaint.SelectedIndexChanged

        If ComboFloorPaint.SelectedIndex = 0 Then ' solid colour
            PanelFloorColors.Visible = True
            PicFloorPreview.Visible = True
            LVFloorTexture.Visible = False
            ' The image is cleared so that a texture picked earlier does not hide the solid
            ' BackColor.
            PicFloorPreview.Image = Nothing
        Else
            ' The list is moved into the group and given the swatch panel's Location coordinates
            ' so that it sits in the slot of the hidden swatches; this runs again on every switch
            ' to texture mode.
            LVFloorTexture.Parent = Me.GroupFloorSmartPaint
            LVFloorTexture.Location = PanelFloorColors.Location
            LVFloorTexture.Visible = True
            PanelFloorColors.Visible = False
            PicFloorPreview.Visible = True
        End If
    End Sub
    Private Sub LVTextureWall_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVFloorTexture.SelectedIndexChanged
        ' The event also fires when an item is deselected, leaving nothing selected, so the guard
        ' skips that case.
        If LVFloorTexture.SelectedItems.Count > 0 Then
            Utils.ShowPicture(PicFloorPreview, LVFloorTexture.SelectedItems(0).ImageKey)
        End If
    End Sub

    ''' <summary>
    ''' Roof copy of the floor swatch hover, using CurrSwatchR so the floor and roof highlights stay
    ''' separate.
    ''' </summary>
    Private Sub ColorPanelsRoof_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PR1.MouseEnter, PR2.MouseEnter, PR3.MouseEnter, PR4.MouseEnter, PR5.MouseEnter, PR6.MouseEnter, _
    PR7.MouseEnter, PR8.MouseEnter, PR9.MouseEnter, PR10.MouseEnter, PR11.MouseEnter, PR12.MouseEnter, _
    PR13.MouseEnter, PR14.MouseEnter, PR15.MouseEnter, PR16.MouseEnter, PR17.MouseEnter, PR18.MouseEnter, _
    PR19.MouseEnter, PR20.MouseEnter, PR21.MouseEnter, PR22.MouseEnter, PR23.MouseEnter, PR24.MouseEnter, PR25.MouseEnter
        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)
        Try
            CurrSwatchR.BorderStyle = BorderStyle.Fixed3D
        Catch ex As Exception ' where name not defined yet
        End Try
        CurrSwatchR = thePanel
        CurrSwatchR.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub ColorPanelsRoof_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles PR1.MouseLeave, PR2.MouseLeave, PR3.MouseLeave, PR4.MouseLeave, PR5.MouseLeave, PR6.MouseLeave, _
    PR7.MouseLeave, PR8.MouseLeave, PR9.MouseLeave, PR10.MouseLeave, PR11.MouseLeave, PR12.MouseLeave, _
    PR13.MouseLeave, PR14.MouseLeave, PR15.MouseLeave, PR16.MouseLeave, PR17.MouseLeave, PR18.MouseLeave, _
    PR19.MouseLeave, PR20.MouseLeave, PR21.MouseLeave, PR22.MouseLeave, PR23.MouseLeave, PR24.MouseLeave, PR25.MouseLeave

        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)
        thePanel.BorderStyle = BorderStyle.Fixed3D

    End Sub
    Private Sub ColorPanelsRoof_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles PR1.Click, PR2.Click, PR3.Click, PR4.Click, PR5.Click, PR6.Click, _
PR7.Click, PR8.Click, PR9.Click, PR10.Click, PR11.Click, PR12.Click, _
PR13.Click, PR14.Click, PR15.Click, PR16.Click, PR17.Click, PR18.Click, _
PR19.Click, PR20.Click, PR21.Click, PR22.Click, PR23.Click, PR24.Click, PR25.Click


        Dim thePanel As System.Windows.Forms.Panel
        thePanel = DirectCast(sender, System.Windows.Forms.Panel)
        ' Sets the roof preview colour, as ColorPanels_Click does for the floor.
        PicRoofPreview.BackColor = thePanel.BackColor
    End Sub
    Private Sub btnOtherColorsRoof_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRoofOtherColors.Click
        If ColorDialog.ShowDialog() = DialogResult.OK Then
            PicRoofPreview.BackColor = ColorDialog.Color
        End If
    End Sub
    Private Sub ComboPaintRoof_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRoofPaint.SelectedIndexChanged

        If ComboRoofPaint.SelectedIndex = 0 Then ' solid colour
            PanelRoofColors.Visible = True
            PicRoofPreview.Visible = True
            LVRoofTexture.Visible = False
            ' Clears any texture image so the solid roof colour shows.
            PicRoofPreview.Image = Nothing
        Else
            ' Places the roof texture list where the roof swatch panel sits, as the floor handler
            ' does.
            LVRoofTexture.Parent = Me.GroupRoofSmartPaint
            LVRoofTexture.Location = PanelRoofColors.Location
            LVRoofTexture.Visible = True
            PanelRoofColors.Visible = False
            PicRoofPreview.Visible = True
        End If
    End Sub
    Private Sub LVTextureRoof_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVRoofTexture.SelectedIndexChanged
        If LVRoofTexture.SelectedItems.Count > 0 Then
            Utils.ShowPicture(PicRoofPreview, LVRoofTexture.SelectedItems(0).ImageKey)
        End If
    End Sub


    Private Sub OptUnitOfMeasure_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptUnitOfMeasure.SelectedIndexChanged
        Dim dUnits As DrawingUnits
        ' Cases 0 to 5 follow the order of the items in OptUnitOfMeasure, as Load and ApplyChanges
        ' map them. Any other index leaves dUnits at the enum's zero value.
        Select Case OptUnitOfMeasure.SelectedIndex

            Case 0
                dUnits = DrawingUnits.Millimeters
            Case 1
                dUnits = DrawingUnits.Centimeters
            Case 2
                dUnits = DrawingUnits.Meters
            Case 3
                dUnits = DrawingUnits.Inches
            Case 4
                dUnits = DrawingUnits.Feet
            Case 5
                dUnits = DrawingUnits.Yards

        End Select

        ' Both combos are filled from the same "Wall_Th" list, scaled to the chosen unit.
        DataUtils.populateComboDimension(Me.ComboFloorTh, "Wall_Th", dUnits)
        DataUtils.populateComboDimension(Me.ComboRoofTh, "Wall_Th", dUnits)

        ' The key ends with the enum value converted to text by &, so each unit keeps its own
        ' saved floor thickness. A missing or zero setting leaves the combo text as
        ' populateComboDimension left it.
        If Val(GetSetting(AppName:="Sketcher", Section:="Settings", _
              Key:="ThFloor_" & dUnits, Default:=0)) <> 0 Then
            Me.ComboFloorTh.Text = Val(GetSetting(AppName:="Sketcher", Section:="Settings", _
           Key:="ThFloor_" & dUnits, Default:=0))
        End If
        ' Same lookup for the roof thickness under its own "ThRoof_" keys.
        If Val(GetSetting(AppName:="Sketcher", Section:="Settings", _
            Key:="ThRoof_" & dUnits, Default:=0)) <> 0 Then
            Me.ComboRoofTh.Text = Val(GetSetting(AppName:="Sketcher", Section:="Settings", _
                Key:="ThRoof_" & dUnits, Default:=0))
        End If
    End Sub
End Class
