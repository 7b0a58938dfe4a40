' Lets the user view and edit a scene's cameras, drawn in a sketch control, and passes changes
' back to an IPROSetCameras object. The IPROSetCamera property must be set before the form loads,
' because Load reads the unit, Z range, reference images and camera list from that object;
' FormClosing hands the control's camera list back through SaveCameras. Picking a camera in
' ComboCameraList makes it m_cActiveCamera. Its angle, height, Z rotation and look-at height are
' then edited through paired combo boxes, trackbars and an up-down control, and each change is
' pushed back with SetCamera. A separate panel holds defaults for a new camera placed with the
' place-camera command. Window geometry and those defaults are kept with GetSetting/SaveSetting.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinEditors
Imports WW.Cad.Model

Public Class dlgViewCameras

    ''' <summary>
    ''' Source and sink of all camera data. It is assigned through IPROSetCamera and used from Load
    ''' onward, so it must not be Nothing when the form is shown.
    ''' </summary>
    Private m_cIPROSetCameras As IPROSetCameras

    ''' <summary>
    ''' Camera the edit controls act on. BtnSETCAMERA_Click sets it to a new camera being placed,
    ''' and ComboCameraList_SelectedIndexChanged sets it to the chosen existing one; while it is
    ''' Nothing, the value handlers exit at once.
    ''' </summary>
    Private m_cActiveCamera As Camera

    ''' <summary>
    ''' True while DisplayPanelCamera fills the new-camera combos, so their TextChanged handlers
    ''' neither overwrite the camera nor save settings during that fill.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Set around programmatic edits. It stops ComboCameraList from reacting to a renamed item, and
    ''' stops ComboCameraLookAt from writing back text copied from the height combo.
    ''' </summary>
    Private m_bDontUpdate As Boolean

    ''' <summary>
    ''' Win32 SetFocus, used on closing to return keyboard focus to the host application's window
    ''' handle.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Private Sub dlgViewCameras_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        ' Val turns the saved string into a number, and the current value is the default when
        ' nothing is stored. The checks below pull the window back if the saved position falls
        ' outside the primary screen. For example, a saved Left of 3000 on a 1920-pixel-wide
        ' screen becomes 960.
        Me.Top = Val(GetSetting("DalneRia", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("DalneRia", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("DalneRia", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("DalneRia", "Dialog", "Height", Me.Height))
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y


        Cursor.Current = Cursors.WaitCursor

        ' Double-buffered user painting reduces flicker while the sketch is redrawn.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.UserMouse, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.UpdateStyles()
        Me.Refresh()

        ' Maps the scene's length unit onto the drawing units. Any unit not listed leaves
        ' SketcherCtrl.Units as it was, and those units also form part of the key for the saved
        ' new-camera height.
        Select Case Me.m_cIPROSetCameras.SceneLengthUnit
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Centimeters
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Millimeters
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Millimeters
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Meters
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Meters
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Inches
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Inches
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Feet
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Feet
            Case interop.ICApiIronCAD.eZLengthUnit.eZLengthUnit_Yards
                Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Yards
        End Select

        ' Each height combo gets exactly two items, the lower and upper Z bound, so item 0 is the
        ' minimum and the last item is the maximum.
        populateComboH(ComboNewCameraHeight)
        populateComboH(ComboCameraHeight)
        populateComboH(ComboCameraLookAt)

        ' Both trackbars take their range from ComboCameraHeight, so the look-at range always
        ' equals the height range.
        TrackHeight.Minimum = ComboCameraHeight.Items.Item(0)
        TrackHeight.Maximum = ComboCameraHeight.Items.Item(ComboCameraHeight.Items.Count - 1)
        TrackHeight.Value = ComboCameraHeight.Items.Item(0)

        TrackLookAt.Minimum = ComboCameraHeight.Items.Item(0)
        TrackLookAt.Maximum = ComboCameraHeight.Items.Item(ComboCameraHeight.Items.Count - 1)
        TrackLookAt.Value = ComboCameraHeight.Items.Item(0)


        ' The document must exist before the reference images and camera list are loaded into it,
        ' and the list must be set before UpdateCameraList reads CamerasList.
        Me.SketcherCtrl.NewDoc()
        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.OpenImageReferenceFiles(Me.m_cIPROSetCameras)
        Me.SketcherCtrl.CamerasList = Me.m_cIPROSetCameras.CameraList

        UpdateCameraList()

        Me.SketcherCtrl.Invalidate()

        Me.SketcherCtrl.FitToScreen()
        Me.SketcherCtrl.Visible = True
        Me.SketcherCtrl.DefaultActiveCommand = commandType.Cmd_ActivateCamera
        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)

        Dim sColor As String
        Dim cColor As Color

        ' The colour is stored as "A;R;G;B". For example, "255;30;30;30" gives an opaque dark
        ' grey, and an empty setting keeps the control's own background.
        sColor = GetSetting("DalneRia", "Settings", "BackgroundColor", "")
        If Not sColor = "" Then

            Dim aColor() As String = Split(sColor, ";")

            Dim iA As Integer = Val(aColor(0))
            Dim iR As Integer = Val(aColor(1))
            Dim iG As Integer = Val(aColor(2))
            Dim iB As Integer = Val(aColor(3))

            cColor = Color.FromArgb(iA, iR, iG, iB)

            Me.SketcherCtrl.BackColor = cColor


        End If

        Cursor.Current = Cursors.Default

        ' The timer stays off until the mouse enters the sketch. It then refocuses the sketch
        ' every 1.2 seconds so the sketch keeps receiving input.
        Timer.Interval = 1200
        Timer.Enabled = False

    End Sub

    Private Sub dlgViewCameras_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate

    End Sub

    Private Sub dlgViewCameras_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


        ' Cameras are saved before anything else, so the host gets the edited list even if the
        ' focus call below throws, since that exception is swallowed.
        m_cIPROSetCameras.SaveCameras(Me.SketcherCtrl.CamerasList)

        Try

            ' Gives focus back to the host application's main window. If the host cannot be
            ' reached, the exception is ignored.
            apiSetFocus(m_cIPROSetCameras.Page.Application.HWND)

        Catch ex As Exception

        End Try

        SaveSetting("DalneRia", "Dialog", "Top", Me.Top)
        SaveSetting("DalneRia", "Dialog", "Left", Me.Left)
        SaveSetting("DalneRia", "Dialog", "Width", Me.Width)
        SaveSetting("DalneRia", "Dialog", "Height", Me.Height)

    End Sub

    Private Sub SketcherCtrl_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles SketcherCtrl.MouseEnter
        ' Together with MouseLeave, this confines the periodic refocusing in Timer_Tick to the
        ' time the pointer is over the sketch.
        Timer.Enabled = True
    End Sub

    Private Sub SketcherCtrl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles SketcherCtrl.MouseLeave
        Timer.Enabled = False
    End Sub

    Private Sub tsBtnZoomWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomWin.Click

        Me.SketcherCtrl.ZoomWindow()

    End Sub

    Private Sub tsBtnZoomFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsZoomFit.Click

        ' Fits the drawing and then zooms out one step, which leaves a margin around it.
        Me.SketcherCtrl.FitToScreen()
        Me.SketcherCtrl.ZoomDown()

    End Sub

    Private Sub tsBtnZoomUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomUp.Click

        Me.SketcherCtrl.ZoomUp()

    End Sub

    Private Sub tsBtnBtnZoomDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnZoomDown.Click

        Me.SketcherCtrl.ZoomDown()

    End Sub

    ''' <summary>
    ''' Cancels any placement in progress and goes back to the camera-activation command. The timer
    ''' is also stopped.
    ''' </summary>
    Private Sub BtnSELECT_Click(ByVal sender As Object, ByVal e As EventArgs)

        Timer.Enabled = False

        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.Invalidate()
        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)

    End Sub

    Private Sub BtnSETCAMERA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCamera.Click

        ' Clears the current selection and stops the refocus timer before a placement starts.
        Me.SketcherCtrl.ClearSelection()

        Timer.Enabled = False

        ' A new camera is created for placement. DisplayPanelCamera then overwrites its angle and
        ' height with the saved defaults before the interactor takes it.
        m_cActiveCamera = New Camera(180, 45)

        ' Opens the defaults panel 2 pixels to the right of the camera button, level with its top.
        DisplayPanelCamera(btnCamera.Location.X + btnCamera.Width + 2, btnCamera.Location.Y)

        Me.SketcherCtrl.ActivateInteractor(m_cActiveCamera)

        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_PlaceCamera)


    End Sub

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick

        Me.SketcherCtrl.Focus()

    End Sub

    Private Sub ComboCameraList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraList.SelectedIndexChanged
        ' Skipped while txtCameraName_Validated rewrites an item, because replacing the item text
        ' can raise this event.
        If m_bDontUpdate = True Then Exit Sub
        ' called on startup as well as upon selection of an item from the list

        ' Deactivate all active commands
        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)

        Me.SketcherCtrl.UnselectCamera()

        ' Index 0 is the blank entry added by UpdateCameraList, so camera i sits at combo index i
        ' + 1. For example, SelectedIndex 3 selects CamerasList item 2.
        If ComboCameraList.SelectedIndex > 0 Then

            ' Activate and select the selected camera
            Dim i As Integer
            i = ComboCameraList.SelectedIndex - 1


            Dim mCamera As Camera

            mCamera = CType(Me.SketcherCtrl.CamerasList.Item(i), Camera)
            mCamera.IsSelected = True

            Me.SketcherCtrl.ActiveCamera = mCamera
            m_cActiveCamera = mCamera

            Me.SketcherCtrl.Invalidate()
            ' Lets the sketch repaint the new selection before UpdateCameraInfo fills the edit
            ' controls.
            Application.DoEvents()

            txtCameraName.Text = mCamera.Name
            PanelParams.Enabled = True
            ' Copies the camera's values into the edit controls. Setting their text fires the
            ' value handlers, which write the same values back through SetCamera.
            UpdateCameraInfo()
        Else
            txtCameraName.Text = ""
            PanelParams.Enabled = False
        End If

        Me.SketcherCtrl.Invalidate()


    End Sub

    Private Sub txtCameraName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCameraName.KeyPress
        ' Tab or Enter commits the rename at once, without waiting for the text box to lose focus.
        If e.KeyChar = ControlChars.Tab Or e.KeyChar = ControlChars.Cr Then
            txtCameraName_Validated(Nothing, Nothing)
        End If
    End Sub

    Private Sub txtCameraName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCameraName.Validated
        ' An empty name is ignored, so a camera never gets a blank name in the list. The combo
        ' item at the current index is replaced, which keeps the list in step with CamerasList.
        If Not txtCameraName.Text = "" Then

            m_bDontUpdate = True

            ' update name of active camera
            ' update entry in camera name list on the left
            Dim i As Integer = ComboCameraList.SelectedIndex
            Me.SketcherCtrl.ActiveCamera.Name = txtCameraName.Text
            ComboCameraList.Items.Item(i) = txtCameraName.Text

            Me.SketcherCtrl.Invalidate()

            m_bDontUpdate = False

        End If
    End Sub

    Private Sub ComboCameraAngle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraAngle.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        ' Commas become points because Val only reads a point as the decimal separator. For
        ' example, "12,5" gives 12.5, not 12.
        m_cActiveCamera.Angle = Val(ComboCameraAngle.Text.Replace(",", "."))

        Me.SketcherCtrl.Invalidate()
        Try
            If Not m_cIPROSetCameras Is Nothing Then
                m_cIPROSetCameras.SetCamera(m_cActiveCamera)
            End If
        Catch ex As Exception

        End Try

        ' The trackbar only mirrors the angle, so out-of-range angles are clamped to its ends. The
        ' camera keeps the exact typed value.
        If m_cActiveCamera.Angle >= TrackAngle.Minimum And m_cActiveCamera.Angle <= TrackAngle.Maximum Then
            TrackAngle.Value = m_cActiveCamera.Angle
        ElseIf m_cActiveCamera.Angle < TrackAngle.Minimum Then
            TrackAngle.Value = TrackAngle.Minimum
        ElseIf m_cActiveCamera.Angle > TrackAngle.Maximum Then
            TrackAngle.Value = TrackAngle.Maximum
        End If
    End Sub

    Private Sub TrackAngle_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackAngle.Scroll
        ' Setting the text raises TextChanged, which parses the value and updates the camera.
        ComboCameraAngle.Text = (TrackAngle.Value)
    End Sub

    Private Sub ComboCameraHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraHeight.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        ' Holds off ComboCameraLookAt's write-back while the look-at text is copied from the
        ' height below. That handler then only moves its trackbar.
        m_bDontUpdate = True


        m_cActiveCamera.Height = Val(ComboCameraHeight.Text.Replace(",", "."))

        ' When locked, the look-at height follows the camera height, and the look-at combo is
        ' updated to match.
        If ToggleLockToHeight.Checked = True Then
            m_cActiveCamera.LookAtZ = Val(ComboCameraHeight.Text.Replace(",", "."))
            Me.SketcherCtrl.Invalidate()
            ComboCameraLookAt.Text = ComboCameraHeight.Text
        End If

        Try
            If Not m_cIPROSetCameras Is Nothing Then
                m_cIPROSetCameras.SetCamera(m_cActiveCamera)
            End If

        Catch ex As Exception

        End Try
        m_bDontUpdate = False

        Try
            If Not m_cIPROSetCameras Is Nothing Then
                m_cIPROSetCameras.SetCamera(m_cActiveCamera)
            End If

        Catch ex As Exception

        End Try

        Try

            Dim iH As Integer

            ' Height is truncated to an Integer for the trackbar and capped at its maximum. If
            ' assigning the Value throws, the Catch swallows it and the trackbar stays where it
            ' was.
            iH = m_cActiveCamera.Height

            If iH <= TrackHeight.Maximum Then
                TrackHeight.Value = iH

            Else
                TrackHeight.Value = TrackHeight.Maximum
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TrackHeight_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackHeight.Scroll

        Try
            ComboCameraHeight.Text = (TrackHeight.Value)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub UDZRotation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDZRotation.ValueChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        ' Wraps the up-down control around a full turn: 360 becomes 0 and -1 becomes 359. Setting
        ' Value raises this handler again with the wrapped value.
        If UDZRotation.Value = 360 Then
            UDZRotation.Value = 0
        End If
        If UDZRotation.Value = -1 Then
            UDZRotation.Value = 359
        End If

        m_cActiveCamera.SetZRotation(UDZRotation.Value)

        Me.SketcherCtrl.Invalidate()

        ' The rotation trackbar works in tenths of a degree. For example, 45° puts it at 450, and
        ' TrackRotation_Scroll divides by 10 on the way back.
        TrackRotation.Value = UDZRotation.Value * 10

        Try

            If Not m_cIPROSetCameras Is Nothing Then
                m_cIPROSetCameras.SetCamera(m_cActiveCamera)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TrackRotation_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackRotation.Scroll

        UDZRotation.Value = TrackRotation.Value / 10
    End Sub

    Private Sub ComboCameraLookAt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCameraLookAt.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub

        Try
            Dim iH As Integer

            ' The trackbar follows the camera's stored look-at height, and this runs even when
            ' m_bDontUpdate is set, so a locked look-at still moves its trackbar.
            iH = m_cActiveCamera.LookAtZ

            If iH <= TrackLookAt.Maximum Then
                TrackLookAt.Value = iH
            Else
                TrackLookAt.Value = TrackLookAt.Maximum
            End If

        Catch ex As Exception

        End Try


        ' When the text was copied from the height combo, the camera already holds the value and
        ' ComboCameraHeight_ValueChanged pushes it itself.
        If m_bDontUpdate = True Then Exit Sub

        m_cActiveCamera.LookAtZ = Val(ComboCameraLookAt.Text.Replace(",", "."))

        Me.SketcherCtrl.Invalidate()
        m_cIPROSetCameras.SetCamera(m_cActiveCamera)

        m_cIPROSetCameras.SetCamera(m_cActiveCamera)
    End Sub

    Private Sub TrackLookAt_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackLookAt.Scroll
        ComboCameraLookAt.Text = (TrackLookAt.Value)
    End Sub
    Public Sub UpdateCameraList()
        ' Rebuilds the list with a blank first entry and then each camera name in CamerasList
        ' order. This is the offset ComboCameraList_SelectedIndexChanged relies on.
        ComboCameraList.Items.Clear()
        ComboCameraList.Items.Add("")

        Dim i As Integer
        Dim mCamera As Camera

        For i = 0 To (Me.SketcherCtrl.CamerasList.Count - 1)
            mCamera = CType(Me.SketcherCtrl.CamerasList.Item(i), Camera)
            ComboCameraList.Items.Add(mCamera.Name)

        Next i

    End Sub

    '
    'Nuova telecamera
    '

    Private Sub PanelCamera_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCamera.Leave

        ' The defaults panel closes as soon as focus leaves it.
        HidePanelCamera()
    End Sub
    Private Sub DisplayPanelCamera(ByVal dx As Integer, ByVal dy As Integer)
        m_bOnInit = True

        ' Defaults come from the saved settings: 45 for the focus angle, and the combo's current
        ' midpoint for the height. The height key ends with the numeric drawing-unit value, so
        ' each unit keeps its own default height.
        ComboNewCameraAngle.Text = Val(GetSetting("DalneRia", "Camera", "FocusAngle", "45"))
        ComboNewCameraHeight.Text = GetSetting("DalneRia", "Camera", "Height_" & CStr(Me.SketcherCtrl.Units), ComboNewCameraHeight.Text)

        PanelCamera.Location = New Point(dx, dy)
        PanelCamera.Visible = True
        PanelCamera.Focus()

        ' If no camera is being placed, only the panel is shown.
        If m_cActiveCamera Is Nothing Then Exit Sub

        m_cActiveCamera.Angle = Val(ComboNewCameraAngle.Text.Replace(",", "."))
        m_cActiveCamera.Height = Val(ComboNewCameraHeight.Text.Replace(",", "."))

        m_bOnInit = False

    End Sub

    Private Sub HidePanelCamera()

        PanelCamera.Visible = False

    End Sub


    Private Sub ComboCameraNewAngle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNewCameraAngle.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub
        If m_bOnInit = True Then Exit Sub
        ' A changed default is applied to the camera being placed and saved for the next
        ' placement, with a point as the decimal separator.
        m_cActiveCamera.Angle = Val(ComboNewCameraAngle.Text.Replace(",", "."))
        SaveSetting("DalneRia", "Camera", "FocusAngle", ComboNewCameraAngle.Text.Replace(",", "."))

    End Sub

    Private Sub ComboCameraNewHeigth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNewCameraHeight.TextChanged
        If m_cActiveCamera Is Nothing Then Exit Sub
        If m_bOnInit = True Then Exit Sub
        m_cActiveCamera.Height = Val(ComboNewCameraHeight.Text.Replace(",", "."))
        ' An empty height is applied as 0 but is not saved, so the last non-empty default
        ' survives.
        If Not ComboNewCameraHeight.Text = "" Then
            SaveSetting("DalneRia", "Camera", "Height_" & CStr(Me.SketcherCtrl.Units), ComboNewCameraHeight.Text.Replace(",", "."))
        End If
    End Sub
    ''' <summary>
    ''' Requires m_cActiveCamera to be set, since its values are read without a check. The two
    ''' explicit handler calls at the end sync the trackbars even when the text did not change and
    ''' TextChanged did not fire.
    ''' </summary>
    Public Sub UpdateCameraInfo()


        ComboCameraAngle.Text = m_cActiveCamera.Angle
        ComboCameraHeight.Text = m_cActiveCamera.Height
        UDZRotation.Value = Math.Round(m_cActiveCamera.RotationZ)

        ComboCameraLookAt.Text = m_cActiveCamera.LookAtZ

        ComboCameraHeight_ValueChanged(Nothing, Nothing)
        ComboCameraLookAt_ValueChanged(Nothing, Nothing)

    End Sub

    Private Sub ToggleLockToHeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleLockToHeight.CheckedChanged

        ' While locked, the look-at controls are disabled, and re-running the height handler makes
        ' the look-at height match the height at once.
        TrackLookAt.Enabled = Not ToggleLockToHeight.Checked
        ComboCameraLookAt.Enabled = Not ToggleLockToHeight.Checked
        If ToggleLockToHeight.Checked = True Then
            ComboCameraHeight_ValueChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub populateComboH(ByVal cCombo As ComboBox)

        cCombo.Sorted = False
        cCombo.Items.Clear()
        ' Min and Max make the order of ZMin and ZMax irrelevant. The text is set to the midpoint;
        ' for example, bounds 0 and 3000 give 1500, and CInt rounds a .5 midpoint to the even
        ' integer.
        Dim minH As Integer = Math.Min(m_cIPROSetCameras.ZMin, m_cIPROSetCameras.ZMax)
        Dim maxH As Integer = Math.Max(m_cIPROSetCameras.ZMin, m_cIPROSetCameras.ZMax)

        cCombo.Items.Add(minH)
        cCombo.Items.Add(maxH)

        cCombo.Text = CInt((minH + maxH) / 2)

    End Sub
    Private Sub ComboCameraList_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboCameraList.MouseEnter

        ' Moving into the camera list cancels any placement in progress and returns to the
        ' camera-activation command.
        Me.SketcherCtrl.DisableInteractor()
        Me.SketcherCtrl.Invalidate()
        Me.SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)


    End Sub

    Private Sub tsTop_Click(sender As Object, e As EventArgs) Handles tsTop.Click
        SketcherCtrl.SetView(SketcherCtrl.DrawingView.Top)
    End Sub

    Private Sub tsFront_Click(sender As Object, e As EventArgs) Handles tsFront.Click
        SketcherCtrl.SetView(SketcherCtrl.DrawingView.Front)
    End Sub

    Private Sub tsRight_Click(sender As Object, e As EventArgs) Handles tsRight.Click
        SketcherCtrl.SetView(SketcherCtrl.DrawingView.Side)
    End Sub

    Public WriteOnly Property IPROSetCamera() As IPROSetCameras
        Set(ByVal value As IPROSetCameras)
            ' Must be called before the form is shown, because Load, the height combos and
            ' FormClosing all use this object.
            m_cIPROSetCameras = value
        End Set

    End Property
End Class
