''' <summary>
''' Edits one sketch wall's height, thickness, reflection and paint, where paint is either a colour
''' or a texture image. The caller must assign ActiveWall before the form loads, because Load reads
''' that wall without a Nothing check. Load copies the wall's values into the controls, and
''' ShowPaintInfo picks colour or texture mode from the stored paint string. Apply and OK write the
''' values back, recompute the wall's points and set the thickness of its doors and windows. They
''' then reconnect the neighbouring walls, or walk the whole KeyNext/KeyPrevious chain if
''' apply-to-all is on, and repaint the sketcher. The dialog position is saved when it closes and
''' restored when it loads.
''' </summary>
Public Class dlgWall

    ''' <summary>
    ''' Wall being edited, set through ActiveWall; every handler except the reflection one assumes
    ''' it is not Nothing.
    ''' </summary>
    Private m_cActiveWall As Wall
    ''' <summary>
    ''' Colour swatch panel that currently has the hover border; it stays Nothing until the mouse
    ''' first enters a swatch.
    ''' </summary>
    Private CurrSwatch As Panel

    Public WriteOnly Property ActiveWall() As Wall
        Set(ByVal value As Wall)
            m_cActiveWall = value
        End Set
    End Property

    ''' <summary>
    ''' Restores the saved position and re-centres an axis whose saved value lies beyond the screen,
    ''' e.g. saved Left 2500 on a 1920-wide screen becomes 960.
    ''' </summary>
    Private Sub dlgWall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Me.Top = Val(GetSetting("OikemaSketcher", "DialogWall", "Top", Me.Top))
        Me.Left = Val(GetSetting("OikemaSketcher", "DialogWall", "Left", Me.Left))
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' The texture list must be filled before ShowPaintInfo below, which searches its items for
        ' the wall's texture path.
        Me.populateLVWallTextures()

        Call populateComboDimension(ComboWallH, "Wall_H", m_cActiveWall.SketcherControl.Units)
        Call populateComboDimension(ComboWallTh, "Wall_Th", m_cActiveWall.SketcherControl.Units)

        ComboWallTh.Text = CStr(m_cActiveWall.Thickness)
        ComboWallH.Text = CStr(m_cActiveWall.Height)

        txtWallKey.Text = m_cActiveWall.Key
        txtNextWallKey.Text = m_cActiveWall.KeyNext
        txtPrevWallKey.Text = m_cActiveWall.KeyPrevious

        ' The length is the distance from P0 to P1 rounded to two decimals; ApplyChanges never
        ' reads this box back.
        txtLength.Text = CStr(System.Math.Round(Utils.GetPointDistance(m_cActiveWall.P0, m_cActiveWall.P1), 2))

        ShowPaintInfo(m_cActiveWall.Texture)

        ' Maps the stored reflection to one of four bands: below 20, 20 to 39, 40 to 69, and 70 or
        ' more. A value of 55 checks option 2, and applying then stores 40, that band's lower
        ' bound.
        If m_cActiveWall.Reflection < 20 Then
            OptWallReflession0.Checked = True
        ElseIf m_cActiveWall.Reflection < 40 Then
            OptWallReflession1.Checked = True
        ElseIf m_cActiveWall.Reflection < 70 Then
            OptWallReflession2.Checked = True
        Else
            OptWallReflession3.Checked = True
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every close, including Cancel, so the position is remembered either way.
    ''' </summary>
    Private Sub dlgWall_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting("OikemaSketcher", "DialogWall", "Top", CStr(Me.Top))
        SaveSetting("OikemaSketcher", "DialogWall", "Left", CStr(Me.Left))
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Me.ApplyChanges()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.ApplyChanges()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without ApplyChanges, but any reflection already set by OptReflession_CheckedChanged
    ''' stays on the wall.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Order matters: the height, reflection, paint and thickness are set first, then
    ''' CalcPointsWall rebuilds the geometry from the new thickness, and only after that are door
    ''' thicknesses and wall connections updated.
    ''' </summary>
    Private Sub ApplyChanges()

        ' Commas become dots because Val only reads a dot as the decimal separator; "2,70" would
        ' otherwise give 2 instead of 2.7.
        m_cActiveWall.Height = Val(ComboWallH.Text.Replace(",", "."))
        If OptWallReflession0.Checked = True Then
            m_cActiveWall.Reflection = 0
        End If
        If OptWallReflession1.Checked = True Then
            m_cActiveWall.Reflection = 20
        End If

        If OptWallReflession2.Checked = True Then
            m_cActiveWall.Reflection = 40
        End If

        If OptWallReflession3.Checked = True Then
            m_cActiveWall.Reflection = 70
        End If

        ' Index 1 is texture mode, which stores the image's full path. If no texture item is
        ' selected, the wall keeps its old texture.
        If ComboWallPaint.SelectedIndex = 1 Then
            If LVWallTexture.SelectedItems.Count > 0 Then
                m_cActiveWall.Texture = LVWallTexture.SelectedItems(0).ImageKey
            End If
        Else
            ' Colour mode stores the preview colour as an "R,G,B" string such as "200,180,150",
            ' which ShowPaintInfo parses back.
            m_cActiveWall.Texture = PicWallPreview.BackColor.R & "," & PicWallPreview.BackColor.G & "," & PicWallPreview.BackColor.B
        End If

        m_cActiveWall.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
        m_cActiveWall.CalcPointsWall(m_cActiveWall)

        Me.UpdateDoorWindows(m_cActiveWall)

        'RI-SISTEMO LA GEOMETRIA MURALE
        Dim cWallP As Wall = m_cActiveWall
        Dim cWallN As Wall = Nothing
        Dim cWallTemp As Wall = Nothing
        Dim cNeWall As Wall = Nothing
        Dim cPreWall As Wall = Nothing
        'AVANZO
        If ToggleApplyToAll.Checked = True Then
            Do
                cWallN = m_cActiveWall.SketcherControl.GetWallUsingID(cWallP.KeyNext)
                If IsNothing(cWallN) = False Then
                    cWallN.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
                    cWallN.CalcPointsWall(cWallN)
                    cWallP.ReConnectWalls(cWallN, cWallP, 1)
                    Me.UpdateDoorWindows(cWallN)
                    cWallN.Texture = m_cActiveWall.Texture
                    cWallN.Reflection = m_cActiveWall.Reflection
                    cWallN.Height = m_cActiveWall.Height
                    cWallP = cWallN
                End If
            Loop Until IsNothing(cWallN)

            ' INDIETREGGIO
            cWallP = m_cActiveWall
            ' The backward walk restarts from the edited wall and follows KeyPrevious,
            ' reconnecting in mode 0.
            Do
                cPreWall = m_cActiveWall.SketcherControl.GetWallUsingID(cWallP.KeyPrevious)
                If IsNothing(cPreWall) = False Then
                    cPreWall.Thickness = Val(ComboWallTh.Text.Replace(",", "."))
                    cPreWall.CalcPointsWall(cPreWall)
                    cWallP.ReConnectWalls(cPreWall, cWallP, 0)
                    Me.UpdateDoorWindows(cPreWall)
                    cPreWall.Texture = m_cActiveWall.Texture
                    cPreWall.Reflection = m_cActiveWall.Reflection
                    cPreWall.Height = m_cActiveWall.Height
                    cWallP = cPreWall
                End If
            Loop Until IsNothing(cPreWall)
        Else
            ' Without apply-to-all, only the direct neighbours are reconnected to the edited wall,
            ' and they keep their own thickness and paint. The wall connected beyond each
            ' neighbour is then reconnected to that neighbour too.
            cWallN = m_cActiveWall.SketcherControl.GetWallUsingID(cWallP.KeyNext)
            If IsNothing(cWallN) = False Then
                cWallP.ReConnectWalls(cWallN, cWallP, 1)
                cNeWall = m_cActiveWall.SketcherControl.GetNextConnectedWall(cWallN)
                If IsNothing(cNeWall) = False Then
                    m_cActiveWall.ReConnectNextWalls(cNeWall, cWallN, 1)
                End If
            End If

            cPreWall = m_cActiveWall.SketcherControl.GetWallUsingID(cWallP.KeyPrevious)
            If IsNothing(cPreWall) = False Then
                cWallP.ReConnectWalls(cPreWall, cWallP, 0)
                cWallTemp = m_cActiveWall.SketcherControl.GetPreviousConnectedWall(cPreWall)
                If IsNothing(cWallTemp) = False Then
                    m_cActiveWall.ReConnectNextWalls(cPreWall, cWallTemp, 1)
                End If
            End If

        End If


        ' Forces the sketcher to repaint with the new geometry.
        m_cActiveWall.SketcherControl.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the wall's thickness onto every WinDoor the sketcher reports for that wall's key, so
    ''' openings match the wall after a thickness change.
    ''' </summary>
    Private Sub UpdateDoorWindows(ByVal cWall As Wall)
        Dim arrDoors As ArrayList = m_cActiveWall.SketcherControl.GetDoorsOnWall(cWall.Key)
        If arrDoors.Count > 0 Then
            Dim i As Integer
            For i = 0 To arrDoors.Count - 1
                Dim cDoor As WinDoor = CType(arrDoors(i), WinDoor)
                cDoor.WallThickness = cWall.Thickness
            Next
        End If
        arrDoors.Clear()
        arrDoors = Nothing
    End Sub


    ''' <summary>
    ''' A paint string containing a backslash is treated as a texture path and is shown only if the
    ''' file exists. Otherwise it is read as comma-separated RGB and needs at least three parts. An
    ''' empty string just blanks the preview to the form colour.
    ''' </summary>
    Private Sub ShowPaintInfo(ByVal strPaint As String)
        Dim LVItem As ListViewItem
        Dim bR As Integer
        Dim bG As Integer
        Dim bB As Integer
        If strPaint <> "" Then
            If strPaint.Contains("\") Then
                If My.Computer.FileSystem.FileExists(strPaint) = True Then
                    ' Setting SelectedIndex raises ComboPaint_SelectedIndexChanged, which shows
                    ' the texture list and hides the swatches.
                    ComboWallPaint.SelectedIndex = 1
                    For i As Integer = 0 To LVWallTexture.Items.Count - 1
                        LVItem = LVWallTexture.Items.Item(i)
                        ' Items are matched by ImageKey, which populateLVWallTextures sets to each
                        ' file's full path.
                        If LVItem.ImageKey = strPaint.Trim Then
                            LVItem.EnsureVisible()
                            LVItem.Selected = True
                            LVItem.Focused = True
                            LVWallTexture.Refresh()
                            Utils.ShowPicture(Me.PicWallPreview, strPaint)
                            Exit For
                        End If
                    Next
                End If
            Else
                Dim arrR As String() = Split(strPaint, ",")
                If UBound(arrR) > 1 Then
                    ComboWallPaint.SelectedIndex = 0
                    bR = Val(arrR(0))
                    bG = Val(arrR(1))
                    bB = Val(arrR(2))
                    ' Color.FromArgb throws if any part is outside 0 to 255.
                    PicWallPreview.BackColor = Color.FromArgb(bR, bG, bB)
                    PicWallPreview.Visible = True
                    PicWallPreview.BringToFront()
                    PicWallPreview.Refresh()
                    PicWallPreview.BorderStyle = BorderStyle.FixedSingle
                End If
            End If
        Else
            Me.PicWallPreview.BackColor = Me.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Moves the hover border to the entered swatch. The Try covers the first entry, when
    ''' CurrSwatch is still Nothing and the reset would throw.
    ''' </summary>
    Private Sub ColorPanels_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PC1.MouseEnter, PC2.MouseEnter, PC3.MouseEnter, PC17.MouseEnter, PC16.MouseEnter, PC18.MouseEnter, PC19.MouseEnter, PC8.MouseEnter, PC9.MouseEnter, PC10.MouseEnter, PC23.MouseEnter, PC24.MouseEnter, PC25.MouseEnter, PC12.MouseEnter, PC13.MouseEnter, PC14.MouseEnter, PC20.MouseEnter, PC21.MouseEnter, PC22.MouseEnter, PC4.MouseEnter, PC5.MouseEnter, PC6.MouseEnter, PC7.MouseEnter, PC11.MouseEnter, PC15.MouseEnter
        Dim p As Panel = CType(sender, Panel)
        Try
            CurrSwatch.BorderStyle = BorderStyle.Fixed3D
        Catch ex As Exception

        End Try

        CurrSwatch = p
        CurrSwatch.BorderStyle = BorderStyle.FixedSingle
    End Sub
    Private Sub ColorPanels_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PC1.MouseLeave, PC2.MouseLeave, PC3.MouseLeave, PC17.MouseLeave, PC16.MouseLeave, PC18.MouseLeave, PC19.MouseLeave, PC8.MouseLeave, PC9.MouseLeave, PC10.MouseLeave, PC23.MouseLeave, PC24.MouseLeave, PC25.MouseLeave, PC12.MouseLeave, PC13.MouseLeave, PC14.MouseLeave, PC20.MouseLeave, PC21.MouseLeave, PC22.MouseLeave, PC4.MouseLeave, PC5.MouseLeave, PC6.MouseLeave, PC7.MouseLeave, PC11.MouseLeave, PC15.MouseLeave
        Dim P As Panel = CType(sender, Panel)
        P.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub ColorPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PC1.Click, PC2.Click, PC3.Click, PC17.Click, PC16.Click, PC18.Click, PC19.Click, PC8.Click, PC9.Click, PC10.Click, PC23.Click, PC24.Click, PC25.Click, PC12.Click, PC13.Click, PC14.Click, PC20.Click, PC21.Click, PC22.Click, PC4.Click, PC5.Click, PC6.Click, PC7.Click, PC11.Click, PC15.Click

        Dim PanelSel As Panel = CType(sender, Panel)
        ' The preview's BackColor is what ApplyChanges saves in colour mode.
        PicWallPreview.BackColor = PanelSel.BackColor
    End Sub

    Private Sub btnOtherColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWallOtherColors.Click
        If ColorDialog.ShowDialog() = DialogResult.OK Then
            PicWallPreview.BackColor = ColorDialog.Color
        End If
    End Sub

    ''' <summary>
    ''' Both modes share one spot: the texture list is moved into the paint group at the swatch
    ''' panel's location. Clearing the image in colour mode lets the preview's BackColor show
    ''' through.
    ''' </summary>
    Private Sub ComboPaint_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboWallPaint.SelectedIndexChanged
        If ComboWallPaint.SelectedIndex = 0 Then
            PanelWallColors.Visible = True
            PicWallPreview.Visible = True
            LVWallTexture.Visible = False
            PicWallPreview.Image = Nothing
        Else
            LVWallTexture.Parent = GroupWallSmartPaint
            LVWallTexture.Location = PanelWallColors.Location
            LVWallTexture.Visible = True
            PanelWallColors.Visible = False
            PicWallPreview.Visible = True
            ' Refills the list only when it is empty, so returning to texture mode does not add
            ' duplicate items.
            If LVWallTexture.Items.Count = 0 Then
                Me.populateLVWallTextures()
            End If
        End If
    End Sub

    Private Sub LVTextureWall_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVWallTexture.SelectedIndexChanged
        If LVWallTexture.SelectedItems.Count > 0 Then
            Utils.ShowPicture(Me.PicWallPreview, LVWallTexture.SelectedItems(0).ImageKey)
        End If
    End Sub

    ''' <summary>
    ''' Loads every .jpg from the Wall\Images folder under GetArchFolder, whose result must end with
    ''' a path separator for this concatenation. Each bitmap is keyed in the image list by its full
    ''' path, and each item's text is its 1-based position.
    ''' </summary>
    Private Sub populateLVWallTextures()
        Dim i As Integer
        Dim strPath As String = GetArchFolder()
        strPath = strPath & "Wall\Images\"
        Dim directory As New System.IO.DirectoryInfo(strPath)
        Dim arrFile() As System.IO.FileInfo = directory.GetFiles("*.jpg")
        For i = 0 To arrFile.Length - 1
            Dim file As System.IO.FileInfo = arrFile(i)
            Dim bDrawing As System.Drawing.Bitmap = Utils.LoadBitmapCopy(file.FullName)
            ImageListWallTextures.Images.Add(file.FullName, bDrawing)

            Dim item As ListViewItem
            item = New ListViewItem((i + 1).ToString, i)
            item.ImageKey = file.FullName
            LVWallTexture.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Reflection changes are written to the wall as soon as a radio button changes, without
    ''' waiting for Apply. The Nothing check lets this handler return early if it fires before a
    ''' wall is assigned.
    ''' </summary>
    Private Sub OptReflession_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptWallReflession3.CheckedChanged, OptWallReflession2.CheckedChanged, OptWallReflession1.CheckedChanged, OptWallReflession0.CheckedChanged
        If m_cActiveWall Is Nothing Then Exit Sub
        If OptWallReflession0.Checked = True Then
            m_cActiveWall.Reflection = 0
        End If
        If OptWallReflession1.Checked = True Then
            m_cActiveWall.Reflection = 20
        End If
        If OptWallReflession2.Checked = True Then
            m_cActiveWall.Reflection = 40
        End If
        If OptWallReflession3.Checked = True Then
            m_cActiveWall.Reflection = 70
        End If
    End Sub

End Class
