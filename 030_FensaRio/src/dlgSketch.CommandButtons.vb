' Toolbar and button handlers for the sketch dialog: they change units and display settings,
' switch the drawing tool, fill the door and window options panel, and export the sketch to a
' room. Each tool button follows the same steps: clear the selection, stop Timer where needed,
' create a fresh object into an m_c field, show its options panel beside the button, then hand the
' object to SketcherCtrl.ActivateInteractor and set the matching command. The door and window
' panel is filled from stored settings and then synced through the OptWinDoor handlers, which
' write type, name and sizes back into m_cActiveWinDoor. Unit changes re-read the active roof and
' floor info afterwards.
Imports Sellevia
Imports IroncadInterop
Imports TreeViewScroll
Imports System.Math
Imports WW.Cad.Model.Entities
Imports WW.Actions
Imports WW.Cad.Model
Imports WW.Actions.Commands
Imports WW.Cad.Model.Tables

Partial Public Class dlgSketch
    Inherits System.Windows.Forms.Form

#Region "New Code"

    ''' <summary>
    ''' The unit dialog's result is not read back from dlg. The new unit comes from the stored
    ''' UnitOfMeasure setting, so closing the dialog without saving puts SketcherCtrl back on the
    ''' stored unit.
    ''' </summary>
    Private Sub tsBtnSetUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnSetUnit.Click
        Dim dlg As New dlgCADUnit
        dlg.CADUnit = SketcherCtrl.Units
        dlg.ShowDialog()

        ' Stored codes map to units: 0 mm, 1 cm, 2 m, 3 inches, 4 feet, 5 yards. For example, "3"
        ' gives Inches. There is no Case Else, so any other code leaves Units as it was.
        Select Case CInt(Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", "0")))
            Case 2
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
            Case 1
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
            Case 0
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
            Case 4
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
            Case 3
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
            Case 5
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
        End Select

        ' These calls come after Units is assigned, so they run with the updated unit.
        GetActiveRoofInfo()
        GetActiveFloorInfo()

    End Sub

    ''' <summary>
    ''' Exports the sketch. It stops interaction, refreshes the roof and floor info, sets their
    ''' bounds, and saves the drawing to a temp file. It reads that file back as lines and deletes
    ''' it, then passes the lines and all of the sketch's lists to m_cICApp.CreateRoom. Finally it
    ''' closes the dialog.
    ''' </summary>
    Private Sub tsBtnCrea3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnCrea3D.Click
        Cursor.Current = Cursors.WaitCursor

        ' Snapping and the current interactor are turned off before the drawing is measured and
        ' saved.
        SketcherCtrl.SnapActive = False  ' disable snap
        SketcherCtrl.DisableInteractor()

        SketcherCtrl.Invalidate()

        ' get informations for roof
        GetActiveRoofInfo()

        ' get informations for floor
        GetActiveFloorInfo()

        'set bounds
        m_cActiveFloor.Bounds = SketcherCtrl.getWallBounds(False)
        ' The roof is given the same bounds value as the floor, which comes from
        ' getWallBounds(False).
        m_cActiveRoof.Bounds = m_cActiveFloor.Bounds

        'save the file and read data to export informations in IronCad
        Dim t As System.IO.StreamReader
        Dim TextFile() As String
        ' GetTempFileName creates an empty file with a unique name, and SaveToFile then writes the
        ' drawing into it.
        Dim TempFileName As String = My.Computer.FileSystem.GetTempFileName

        SketcherCtrl.SaveToFile(TempFileName)

        t = Nothing
        Dim line As String = ""
        ' TextFile starts with one slot. Each non-empty line fills the last slot and then grows
        ' the array by one, so the final array holds every non-empty line followed by one element
        ' left as Nothing. For three lines, its length is 4.
        ReDim TextFile(0)
        Try
            t = New System.IO.StreamReader(TempFileName, System.Text.Encoding.Default)
            Do
                line = t.ReadLine
                ' In VB, Nothing compares equal to "", so the Nothing returned at end of file is
                ' never stored, while the loop condition still ends the reading.
                If line <> "" Then
                    TextFile(TextFile.Length - 1) = line
                    ReDim Preserve TextFile(TextFile.Length)
                End If
            Loop While Not line Is Nothing
        Catch ex As Exception

        Finally
            ' Read errors are swallowed in the Catch, so whatever lines were read so far are still
            ' passed on. The temp file is then deleted.
            t.Close()
        End Try
        System.IO.File.Delete(TempFileName)

        ' The wait cursor stays on until CreateRoom returns, and then the dialog closes.
        m_cICApp.CreateRoom(SketcherCtrl.WallList, SketcherCtrl.PolyList, SketcherCtrl.WinDoorsList, SketcherCtrl.LightsList, m_cActiveFloor, m_cActiveRoof, SketcherCtrl.Units, TextFile)

        Cursor.Current = Cursors.Default

        Me.Close()
    End Sub

#End Region

#Region "old click"

    Private Sub tsZoomWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomWin.Click
        'Zoom Window
        SketcherCtrl.ZoomWindow()
    End Sub

    Private Sub tsZoomFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomFit.Click
        'Zoom Extents
        SketcherCtrl.FitToScreen()
    End Sub

    Private Sub tsBtnZoomUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomUp.Click
        'Zoom In
        SketcherCtrl.ZoomUp()
    End Sub

    Private Sub tsBtnZoomDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomDown.Click
        'Zoom Out
        SketcherCtrl.ZoomDown()
    End Sub

    ''' <summary>
    ''' The projected-snap toggle is also wired to ToggleProJSnap below. Both set the same property
    ''' and then return focus to the sketch control so it gets the next keyboard input.
    ''' </summary>
    Private Sub tsTogglePrjSnap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsTogglePrjSnap.Click
        SketcherCtrl.Snap.EnabledProjectedSnaps = tsTogglePrjSnap.Checked
        SketcherCtrl.Focus()
    End Sub
    ''' <summary>
    ''' After the general settings dialog closes, the stored unit, snap, roof, floor and background
    ''' settings are all applied again. The unit mapping is the same as in tsBtnSetUnit_Click.
    ''' </summary>
    Private Sub tsBtnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnSettings.Click
        'General Settings
        Dim dlg As New dlgSettings
        dlg.ShowDialog()

        Select Case CInt(Val(GetSetting("Sketcher", "Settings", "UnitOfMeasure", "0")))
            Case 2
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
            Case 1
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
            Case 0
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
            Case 4
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
            Case 3
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
            Case 5
                SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
        End Select

        'toggle snap enabled
        SketcherCtrl.SnapEnabled = CBool(GetSetting("Sketcher", "Settings", "EnableSnap", "1"))

        'GetActiveRoof
        GetActiveRoofInfo()
        'GetActiveFloor
        GetActiveFloorInfo()

        'BackGround Color
        Dim c As String = GetSetting("Sketcher", "Settings", "BackgroundColor", "")
        Dim a As Integer
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer

        ' BackgroundColor is stored as "a;r;g;b". For example, "255;240;240;240" gives
        ' Color.FromArgb(255, 240, 240, 240). An empty setting keeps the current colour, and a
        ' value with fewer than four fields makes the indexing throw.
        If c <> "" Then
            Dim Tab() As String = Split(c, ";")
            a = Val(Tab(0))
            r = Val(Tab(1))
            g = Val(Tab(2))
            b = Val(Tab(3))
            SketcherCtrl.BackColor = Color.FromArgb(a, r, g, b)
        End If

    End Sub

    ''' <summary>
    ''' Flips grid visibility and forces a repaint so the change shows at once.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'toggle grid enabled
        SketcherCtrl.Grid.Enabled = Not (SketcherCtrl.Grid.Enabled)
        SketcherCtrl.Invalidate()
    End Sub

    ''' <summary>
    ''' Any style other than Dots switches to Dots, and Dots switches to Lines.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'toggle grid type
        If SketcherCtrl.Grid.GridStyle = eGridStyle.Dots Then
            SketcherCtrl.Grid.GridStyle = eGridStyle.Lines
        Else
            SketcherCtrl.Grid.GridStyle = eGridStyle.Dots
        End If
        SketcherCtrl.Invalidate()
    End Sub

    Private Sub ToggleProJSnap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleProJSnap.CheckedChanged
        SketcherCtrl.Snap.EnabledProjectedSnaps = ToggleProJSnap.Checked
        SketcherCtrl.Focus()
    End Sub

    ''' <summary>
    ''' Select mode turns off snapping and Timer and drops the current interactor before setting the
    ''' select command.
    ''' </summary>
    Private Sub BtnSELECT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        SketcherCtrl.SnapActive = False
        Timer.Enabled = False

        SketcherCtrl.DisableInteractor()
        SketcherCtrl.Invalidate()

        SketcherCtrl.SetActiveCommand(commandType.Cmd_Select)

    End Sub

    ''' <summary>
    ''' A new Measurement is created on each click, so no state from an earlier measurement carries
    ''' over.
    ''' </summary>
    Private Sub btnMEASUREe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMeasure.Click

        SketcherCtrl.ClearSelection()

        m_cMeasure = New Measurement
        SketcherCtrl.SnapActive = True
        SketcherCtrl.ActivateInteractor(m_cMeasure)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_Measure)

    End Sub
    ''' <summary>
    ''' Same as the measure tool, except MesureToSetUOM is set on the new Measurement and the
    ''' command is Cmd_MeasureToUOM.
    ''' </summary>
    Private Sub tsBtnSetUnit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnSetUnit1.Click

        SketcherCtrl.ClearSelection()

        m_cMeasure = New Measurement
        m_cMeasure.MesureToSetUOM = True
        SketcherCtrl.SnapActive = True
        SketcherCtrl.ActivateInteractor(m_cMeasure)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_MeasureToUOM)

    End Sub

    ''' <summary>
    ''' Places walls. A fresh Wall is built each time, and its options panel is placed 2 pixels to
    ''' the right of the button, level with its top.
    ''' </summary>
    Private Sub BtnWALL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWall.Click
        Timer.Enabled = False
        SketcherCtrl.ClearSelection()

        m_cActiveWall = New Wall(30, 300)
        DisplayPanelWall(btnWall.Location.X + btnWall.Width + 2, btnWall.Location.Y)

        SketcherCtrl.SnapActive = True
        SketcherCtrl.ActivateInteractor(m_cActiveWall)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceWall)

    End Sub

    ''' <summary>
    ''' Unlike the other tools, this one sets the command before activating the interactor.
    ''' </summary>
    Private Sub BtnPOLY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPoly.Click

        SketcherCtrl.ClearSelection()
        Timer.Enabled = False
        m_cActivePoly = New Polyline(300)
        DisplayPanelPoly(btnPoly.Location.X + btnPoly.Width + 2, btnPoly.Location.Y)

        SketcherCtrl.SnapActive = True
        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlacePolygon)
        SketcherCtrl.ActivateInteractor(m_cActivePoly)

    End Sub

    ''' <summary>
    ''' The new WinDoor has to exist before DisplayPanelWinDoor runs, because the OptWinDoor
    ''' handlers exit early while m_cActiveWinDoor is Nothing.
    ''' </summary>
    Private Sub BtnDOOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoor.Click

        SketcherCtrl.ClearSelection()
        Timer.Enabled = False
        m_cActiveWinDoor = New WinDoor(2, 220, 90, "")
        DisplayPanelWinDoor(btnDoor.Location.X + btnDoor.Width + 2, btnDoor.Location.Y)

        SketcherCtrl.SnapActive = True
        SketcherCtrl.ActivateInteractor(m_cActiveWinDoor)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceWinDoor)

    End Sub

    ''' <summary>
    ''' The camera and light tools never set SnapActive, so snapping stays in whatever state the
    ''' previous tool left it.
    ''' </summary>
    Private Sub BtnSETCAMERA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCamera.Click
        SketcherCtrl.ClearSelection()
        Timer.Enabled = False
        m_cActiveCamera = New Camera(180, 45)
        DisplayPanelCamera(btnCamera.Location.X + btnCamera.Width + 2, btnCamera.Location.Y)

        SketcherCtrl.ActivateInteractor(m_cActiveCamera)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceCamera)

    End Sub

    Private Sub BtnLIGTH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLigth.Click
        SketcherCtrl.ClearSelection()
        Timer.Enabled = False
        m_cActiveLigth = New Ligth(1, 300)
        DisplayPanelLigth(btnLigth.Location.X + btnLigth.Width + 2, btnLigth.Location.Y)

        SketcherCtrl.ActivateInteractor(m_cActiveLigth)

        SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceLigth)

    End Sub

#End Region

#Region "Windoor"

    ''' <summary>
    ''' The options panel hides itself as soon as focus leaves it.
    ''' </summary>
    Private Sub PanelWinDoor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelWinDoor.Leave
        HidePanelWinDoor()
    End Sub

    ''' <summary>
    ''' Fills the dimension combos for the current unit and restores the stored door or window type,
    ''' then positions, shows and focuses the panel. m_bOnInit is True during the whole fill and
    ''' goes back to False only at the end.
    ''' </summary>
    Private Sub DisplayPanelWinDoor(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True

        DataUtils.populateComboDimension(ComboWinDoorH, "Windoor_H", SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboWinDoorW, "Windoor_W", SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboWinDoorDist, "Windoor_Z", SketcherCtrl.Units)

        ' The stored "1" and "0" strings convert to True and False. With no stored values, only
        ' type 1 is checked.
        OptWinDoor1.Checked = GetSetting("Sketcher", "WinDoor", "Type1", "1")
        OptWinDoor2.Checked = GetSetting("Sketcher", "WinDoor", "Type2", "0")
        OptWinDoor3.Checked = GetSetting("Sketcher", "WinDoor", "Type3", "0")
        OptWinDoor4.Checked = GetSetting("Sketcher", "WinDoor", "Type4", "0")
        OptWinDoor5.Checked = GetSetting("Sketcher", "WinDoor", "Type5", "0")

        ' Each checked option's handler is called directly, so the panel and m_cActiveWinDoor
        ' match the restored type. Assigning Checked may already have raised the same handler, and
        ' the handlers give the same result when run twice.
        If OptWinDoor1.Checked Then OptWinDoor1_CheckedChanged(Nothing, Nothing)
        If OptWinDoor2.Checked Then OptWinDoor2_CheckedChanged(Nothing, Nothing)
        If OptWinDoor3.Checked Then OptWinDoor3_CheckedChanged(Nothing, Nothing)
        If OptWinDoor4.Checked Then OptWinDoor4_CheckedChanged(Nothing, Nothing)
        If OptWinDoor5.Checked Then OptWinDoor5_CheckedChanged(Nothing, Nothing)

        ' dx and dy are the panel's position in the form, worked out by the caller from the
        ' button's location.
        PanelWinDoor.Location = New Point(dx, dy)
        PanelWinDoor.Visible = True
        PanelWinDoor.Focus()

        m_bOnInit = False

    End Sub

    ''' <summary>
    ''' Sets up the panel for type 1. It hides the distance controls, sizes the panel, restores the
    ''' saved height, width and item name for this type and unit, selects that item in LVWinDoor1,
    ''' and copies everything into m_cActiveWinDoor with ZPosition 0.
    ''' </summary>
    Private Sub OptWinDoor1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWinDoor1.CheckedChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If OptWinDoor1.Checked Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            ' When btnExpandDoor shows "<", the panel is widened to include the list plus a
            ' 4-pixel margin. Otherwise it is cut off at the list's left edge. Types 1 to 3 all
            ' use LVWinDoor1's position and width for this.
            If btnExpandDoor.Text = "<" Then
                PanelWinDoor.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 4
            Else
                PanelWinDoor.Width = LVWinDoor1.Location.X
            End If

            ' restore last size
            If Val(GetSetting("Sketcher", "WinDoor", "Type1_Height_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ' Saved sizes are keyed by type and current unit. A missing or zero value leaves
                ' the combo text as populateComboDimension set it.
                ComboWinDoorH.Text = Val(GetSetting("Sketcher", "WinDoor", "Type1_Height_" & CStr(SketcherCtrl.Units), "0"))
            End If
            If Val(GetSetting("Sketcher", "WinDoor", "Type1_Width_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorW.Text = Val(GetSetting("Sketcher", "WinDoor", "Type1_Width_" & CStr(SketcherCtrl.Units), "0"))
            End If

            ' checked last element selected
            Dim item_Height As String = GetSetting("Sketcher", "WinDoor", "Type1_Name", "")
            ' With no saved name, the first list item's ImageKey is used, which needs the list to
            ' hold at least one item.
            If item_Height = "" Then
                item_Height = LVWinDoor1.Items(0).ImageKey
            End If

            Dim item_ As ListViewItem
            ' Finds the item whose ImageKey matches and selects it, scrolls it into view and shows
            ' its preview. If none matches, nothing is selected, but the name is still stored
            ' below.
            For i As Integer = 0 To LVWinDoor1.Items.Count - 1
                item_ = LVWinDoor1.Items(i)
                If item_.ImageKey = item_Height Then
                    item_.EnsureVisible()
                    item_.Selected = True
                    item_.Focused = True
                    Utils.ShowPicture(PicPreviewWinDoor, item_Height)
                    Exit For
                End If
            Next

            LVWinDoor2.Visible = False
            LVWinDoor3.Visible = False
            LVWinDoor1.Visible = True

            m_cActiveWinDoor.Type = 1
            m_cActiveWinDoor.Name = item_Height
            ' Commas are replaced because Val only accepts a dot as the decimal separator. For
            ' example, "90,5" becomes 90.5, while Val("90,5") would give 90.
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
        End If
    End Sub

    ''' <summary>
    ''' Same as type 1, but it uses LVWinDoor2, saved keys prefixed Type2 and Type = 2.
    ''' </summary>
    Private Sub OptWinDoor2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWinDoor2.CheckedChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If OptWinDoor2.Checked Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            If btnExpandDoor.Text = "<" Then
                PanelWinDoor.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 4
            Else
                PanelWinDoor.Width = LVWinDoor1.Location.X
            End If

            ' restore last size
            If Val(GetSetting("Sketcher", "WinDoor", "Type2_Height_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorH.Text = Val(GetSetting("Sketcher", "WinDoor", "Type2_Height_" & CStr(SketcherCtrl.Units), "0"))
            End If
            If Val(GetSetting("Sketcher", "WinDoor", "Type2_Width_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorW.Text = Val(GetSetting("Sketcher", "WinDoor", "Type2_Width_" & CStr(SketcherCtrl.Units), "0"))
            End If

            ' checked last element selected
            Dim item_Height As String = GetSetting("Sketcher", "WinDoor", "Type2_Name", "")
            If item_Height = "" Then
                item_Height = LVWinDoor2.Items(0).ImageKey
            End If

            Dim item_ As ListViewItem
            For i As Integer = 0 To LVWinDoor2.Items.Count - 1
                item_ = LVWinDoor2.Items(i)
                If item_.ImageKey = item_Height Then
                    item_.EnsureVisible()
                    item_.Selected = True
                    item_.Focused = True
                    Utils.ShowPicture(PicPreviewWinDoor, item_Height)
                    Exit For
                End If
            Next

            LVWinDoor2.Visible = True
            LVWinDoor3.Visible = False
            LVWinDoor1.Visible = False

            m_cActiveWinDoor.Type = 2
            m_cActiveWinDoor.Name = item_Height
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
        End If
    End Sub

    ''' <summary>
    ''' Type 3 is the only type that shows the window picture controls and the distance combo. It
    ''' also restores a saved distance and uses it as ZPosition, while the other types set 0.
    ''' </summary>
    Private Sub OptWinDoor3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWinDoor3.CheckedChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If OptWinDoor3.Checked Then
            lblWinD.Visible = True
            PicWinD.Visible = True
            ComboWinDoorDist.Visible = True
            PicWinH.Visible = True
            PicWinW.Visible = True
            PicDoorH.Visible = False
            PicDoorW.Visible = False
            If btnExpandDoor.Text = "<" Then
                PanelWinDoor.Width = LVWinDoor1.Location.X + LVWinDoor1.Size.Width + 4
            Else
                PanelWinDoor.Width = LVWinDoor1.Location.X
            End If

            ' restore last size
            If Val(GetSetting("Sketcher", "WinDoor", "Type3_Height_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorH.Text = Val(GetSetting("Sketcher", "WinDoor", "Type3_Height_" & CStr(SketcherCtrl.Units), "0"))
            End If
            If Val(GetSetting("Sketcher", "WinDoor", "Type3_Width_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorW.Text = Val(GetSetting("Sketcher", "WinDoor", "Type3_Width_" & CStr(SketcherCtrl.Units), "0"))
            End If
            If Val(GetSetting("Sketcher", "WinDoor", "Type3_Dist_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorDist.Text = Val(GetSetting("Sketcher", "WinDoor", "Type3_Dist_" & CStr(SketcherCtrl.Units), "0"))
            End If

            ' checked last element selected
            Dim item_Height As String = GetSetting("Sketcher", "WinDoor", "Type3_Name", "")
            If item_Height = "" Then
                item_Height = LVWinDoor3.Items(0).ImageKey
            End If

            Dim item_ As ListViewItem
            For i As Integer = 0 To LVWinDoor3.Items.Count - 1
                item_ = LVWinDoor3.Items(i)
                If item_.ImageKey = item_Height Then
                    item_.EnsureVisible()
                    item_.Selected = True
                    item_.Focused = True
                    Utils.ShowPicture(PicPreviewWinDoor, item_Height)
                    Exit For
                End If
            Next

            LVWinDoor2.Visible = False
            LVWinDoor3.Visible = True
            LVWinDoor1.Visible = False

            m_cActiveWinDoor.Type = 3
            m_cActiveWinDoor.Name = item_Height
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = Val(ComboWinDoorDist.Text.Replace(",", "."))
        End If
    End Sub

    ''' <summary>
    ''' Type 4 uses no list. It narrows the panel to end at the preview picture's left edge and sets
    ''' an empty name with Type 0.
    ''' </summary>
    Private Sub OptWinDoor4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptWinDoor4.CheckedChanged
        If m_cActiveWinDoor Is Nothing Then Exit Sub
        If OptWinDoor4.Checked Then
            lblWinD.Visible = False
            PicWinD.Visible = False
            ComboWinDoorDist.Visible = False
            PicWinH.Visible = False
            PicWinW.Visible = False
            PicDoorH.Visible = True
            PicDoorW.Visible = True
            ' Unlike types 1 to 3, the width here does not depend on btnExpandDoor.
            PanelWinDoor.Width = PicPreviewWinDoor.Location.X

            ' restore last size
            If Val(GetSetting("Sketcher", "WinDoor", "Type4_Height_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorH.Text = Val(GetSetting("Sketcher", "WinDoor", "Type4_Height_" & CStr(SketcherCtrl.Units), "0"))
            End If
            If Val(GetSetting("Sketcher", "WinDoor", "Type4_Width_" & CStr(SketcherCtrl.Units), "0")) <> 0 Then
                ComboWinDoorW.Text = Val(GetSetting("Sketcher", "WinDoor", "Type4_Width_" & CStr(SketcherCtrl.Units), "0"))
            End If

            m_cActiveWinDoor.Name = ""
            m_cActiveWinDoor.Type = 0
            m_cActiveWinDoor.Height = Val(ComboWinDoorH.Text.Replace(",", "."))
            m_cActiveWinDoor.Width = Val(ComboWinDoorW.Text.Replace(",", "."))
            m_cActiveWinDoor.ZPosition = 0
        End If
    End Sub

#End Region


End Class
