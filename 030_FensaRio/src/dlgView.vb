''' <summary>
''' A dialog for editing the active camera's field angle, height, Z rotation and look-at height.
''' Each edit goes through one control handler, which writes the value to the camera, redraws
''' SketcherCtrl, and then passes the camera to m_cICApp.SetCamera and SaveCameraInfo. Each combo
''' box or up-down has a paired track bar. Scrolling a track bar rewrites the paired control, and
''' that control's handler then applies the value and syncs the bar back. The height and look-at
''' bars run in millimetres and are converted from the sketcher's drawing units through UnitUtils
''' and the page object. ActiveCamera must be set before UpdateCameraInfo(True) loads its values
''' into the controls.
''' </summary>
Public Class dlgView
    Private m_cICApp As ICAppSketcher
    Private m_cActiveCamera As Camera
    Private m_objICPage As Object
    ''' <summary>
    ''' Set only while the height handler runs. Writing ComboCameraLookAt.Text there raises the
    ''' look-at handler, and this flag makes it only sync its track bar. It then does not parse,
    ''' apply and save the camera a second time.
    ''' </summary>
    Private m_bDontUpdate As Boolean 'used when we update the look at heigth because is comming from the 3d

    ''' <summary>
    ''' Typed Object, but the setter assigns into an ICAppSketcher field. Any value that is not an
    ''' ICAppSketcher fails the implicit conversion at run time.
    ''' </summary>
    Public Property ICAppSketcher() As Object
        Get
            Return m_cICApp
        End Get
        Set(ByVal value As Object)
            m_cICApp = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only to be passed as the first argument of each UnitUtils.ConvertUnits call.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objICPage = value
        End Set
    End Property

    Public Property ActiveCamera() As Camera
        Get
            Return m_cActiveCamera
        End Get
        Set(ByVal value As Camera)
            m_cActiveCamera = value
        End Set
    End Property


    Private Sub dlgView_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The wait cursor covers the combo population and the sketcher setup below, and is reset
        ' to the default at the end.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.UserMouse, True)
        SetStyle(ControlStyles.UserPaint, True)
        UpdateStyles()

        ' Both combos are filled from the same "Camera_Z" list in the sketcher's units, so height
        ' and look-at offer identical choices.
        DataUtils.populateComboDimension(ComboCameraHeight, "Camera_Z", SketcherCtrl.Units)
        DataUtils.populateComboDimension(ComboCameraLookAt, "Camera_Z", SketcherCtrl.Units)

        'scroll bar setting according with combo box content
        Me.TrackAngle.Minimum = Val(Me.ComboCameraAngle.Items(0))
        Me.TrackAngle.Maximum = Val(Me.ComboCameraAngle.Items(Me.ComboCameraAngle.Items.Count - 1))

        ' Snapping and the interactor are switched off and the camera-activation command is armed,
        ' so the sketcher is in camera mode while the dialog is open.
        SketcherCtrl.SnapActive = False
        SketcherCtrl.DisableInteractor()
        SketcherCtrl.SetActiveCommand(commandType.Cmd_ActivateCamera)
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub dlgView_Deactivate(sender As Object, e As System.EventArgs) Handles MyBase.Deactivate
        ' With no camera there is nothing to deselect.
        If (m_cActiveCamera Is Nothing) Then Exit Sub
        ' The camera is deselected and taken out of edit mode, and the panel is disabled.
        ' UpdateCameraInfo(True) is what enables the panel again.
        m_cActiveCamera.IsSelected = False
        m_cActiveCamera.OnEdit = False
        SketcherCtrl.DisableInteractor()
        SketcherCtrl.Invalidate()
        SketcherCtrl.UnselectCamera()
        PanelActiveCamera.Enabled = False
    End Sub


    Private Sub dlgView_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub btnOpenSketcher_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenSketcher.Click
        ' The dialog is closed before the sketcher is started.
        Me.Close()
        m_cICApp.StartSketcher()
    End Sub

#Region "Setting Camera"
    Private Sub ComboCameraAngle_ValueChanged(sender As Object, e As System.EventArgs) Handles ComboCameraAngle.TextChanged
        If (m_cActiveCamera Is Nothing) Then Exit Sub
        ' The comma is replaced by a dot because Val only reads a dot as the decimal point, so
        ' "45,5" gives 45.5. Text with no leading number gives 0.
        Me.m_cActiveCamera.Angle = Val(Me.ComboCameraAngle.Text.Replace(",", "."))
        SketcherCtrl.Invalidate()
        m_cICApp.SetCamera(m_cActiveCamera, SketcherCtrl.Units)

        'Save Camera on the RVM
        m_cICApp.SaveCameraInfo(m_cActiveCamera)
        ' The bar is clamped rather than given an out-of-range value. For example, with a range of
        ' 10 to 120, an angle of 150 puts the bar at 120 and an angle of 5 puts it at 10.
        If Me.m_cActiveCamera.Angle >= TrackAngle.Minimum And Me.m_cActiveCamera.Angle <= TrackAngle.Maximum Then
            Me.TrackAngle.Value = Me.m_cActiveCamera.Angle
        Else
            If Me.m_cActiveCamera.Angle < TrackAngle.Minimum Then
                Me.TrackAngle.Value = TrackAngle.Minimum
            End If
            If Me.m_cActiveCamera.Angle > TrackAngle.Maximum Then
                Me.TrackAngle.Value = TrackAngle.Maximum
            End If
        End If
    End Sub

    Private Sub TrackAngle_Scroll(sender As Object, e As System.EventArgs) Handles TrackAngle.Scroll
        ' Setting the text raises the combo's TextChanged handler, so the angle is applied and
        ' saved along that path.
        Me.ComboCameraAngle.Text = Me.TrackAngle.Value
    End Sub

    Private Sub ComboCameraHeight_ValueChanged(sender As Object, e As System.EventArgs) Handles ComboCameraHeight.TextChanged
        If (m_cActiveCamera Is Nothing) Then Exit Sub
        ' Raised before the look-at text is written below, and cleared only after the camera is
        ' saved.
        m_bDontUpdate = True
        Me.m_cActiveCamera.Height = Val(Me.ComboCameraHeight.Text.Replace(",", "."))
        ' When locked, the look-at height follows the camera height. LookAtZ is set before the
        ' look-at text changes, so the look-at handler syncs its bar to the new value.
        If ToggleLockToHeight.Checked Then
            Me.m_cActiveCamera.LookAtZ = Val(Me.ComboCameraHeight.Text.Replace(",", "."))
            SketcherCtrl.Invalidate()
            ComboCameraLookAt.Text = ComboCameraHeight.Text
        End If
        m_cICApp.SetCamera(m_cActiveCamera, SketcherCtrl.Units)

        'Save Camera on the RVM
        m_cICApp.SaveCameraInfo(m_cActiveCamera)
        m_bDontUpdate = False
        ' The height is converted from drawing units to millimetres for the bar. Unitless and any
        ' unlisted unit are treated as millimetres.
        Try
            'convert the actual height in the 3d with the scroolbar

            Dim oConvUnits As New ICAOCommon.UnitUtils
            Dim iNewValue As Int32
            Dim eUnit As ICAOCommon.UnitUtils.ICUnit
            Select Case SketcherCtrl.Units
                Case WW.Cad.Model.DrawingUnits.Meters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
                Case WW.Cad.Model.DrawingUnits.Centimeters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
                Case WW.Cad.Model.DrawingUnits.Millimeters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case WW.Cad.Model.DrawingUnits.Inches
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
                Case WW.Cad.Model.DrawingUnits.Feet
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
                Case WW.Cad.Model.DrawingUnits.Yards
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
                Case WW.Cad.Model.DrawingUnits.Unitless
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case Else
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            End Select
            ' The result is stored in an Int32, so the converted value is rounded to a whole
            ' millimetre.
            iNewValue = oConvUnits.ConvertUnits(m_objICPage, m_cActiveCamera.Height, eUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            ' Only the upper bound is clamped. For example, 2500 against a maximum of 2000 sets
            ' the bar to 2000. Any exception, including one from setting Value, is swallowed and
            ' leaves the bar unchanged.
            If iNewValue <= TrackHeight.Maximum Then
                Me.TrackHeight.Value = iNewValue
            Else
                Me.TrackHeight.Value = TrackHeight.Maximum
            End If
        Catch ex As Exception
            'the conversion do not work so we exit
        End Try
    End Sub

    Private Sub TrackHeight_Scroll(sender As Object, e As System.EventArgs) Handles TrackHeight.Scroll
        Dim oConvUnits As New ICAOCommon.UnitUtils
        Dim dValue As Double
        Dim eUnit As ICAOCommon.UnitUtils.ICUnit
        Select Case SketcherCtrl.Units
            Case WW.Cad.Model.DrawingUnits.Meters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
            Case WW.Cad.Model.DrawingUnits.Centimeters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
            Case WW.Cad.Model.DrawingUnits.Millimeters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case WW.Cad.Model.DrawingUnits.Inches
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
            Case WW.Cad.Model.DrawingUnits.Feet
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
            Case WW.Cad.Model.DrawingUnits.Yards
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
            Case WW.Cad.Model.DrawingUnits.Unitless
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case Else
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
        End Select

        ' This is the reverse conversion, from bar millimetres to drawing units. Writing the text
        ' raises the height handler, which applies and saves the camera.
        dValue = oConvUnits.ConvertUnits(m_objICPage, TrackHeight.Value, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, eUnit)
        Me.ComboCameraHeight.Text = dValue
    End Sub

    Private Sub UDZRotation_ValueChanged(sender As System.Object, e As System.EventArgs) Handles UDZRotation.ValueChanged
        If (m_cActiveCamera Is Nothing) Then Exit Sub
        ' This wraps the rotation so the up-down can pass its ends: 360 becomes 0 and -1 becomes
        ' 359. Setting Value here raises this handler again, which applies the wrapped value, and
        ' the outer call then applies the same value once more.
        If UDZRotation.Value = 360 Then UDZRotation.Value = 0
        If UDZRotation.Value = -1 Then UDZRotation.Value = 359
        Dim val As Int32 = Convert.ToInt32(UDZRotation.Value)

        m_cActiveCamera.SetZRotation(val)
        SketcherCtrl.Invalidate()
        m_cICApp.SetCamera(m_cActiveCamera, SketcherCtrl.Units)

        'Save Camera on the RVM
        m_cICApp.SaveCameraInfo(m_cActiveCamera)
        ' Setting the bar does not raise its Scroll event, so it does not feed back into the
        ' up-down.
        Me.TrackRotation.Value = Convert.ToInt32(Me.UDZRotation.Value)
    End Sub

    Private Sub TrackRotation_Scroll(sender As Object, e As System.EventArgs) Handles TrackRotation.Scroll
        Me.UDZRotation.Value = Me.TrackRotation.Value
    End Sub

    Private Sub ComboCameraLookAt_ValueChanged(sender As Object, e As System.EventArgs) Handles ComboCameraLookAt.TextChanged
        If (m_cActiveCamera Is Nothing) Then Exit Sub
        ' The bar is synced from LookAtZ as it stands on entry, with the same unit mapping and
        ' upper clamp as for height, and any exception is swallowed.
        Try
            Dim oConvUnits As New ICAOCommon.UnitUtils
            Dim iNewValue As Int32
            Dim eUnit As ICAOCommon.UnitUtils.ICUnit
            Select Case SketcherCtrl.Units
                Case WW.Cad.Model.DrawingUnits.Meters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
                Case WW.Cad.Model.DrawingUnits.Centimeters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
                Case WW.Cad.Model.DrawingUnits.Millimeters
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case WW.Cad.Model.DrawingUnits.Inches
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
                Case WW.Cad.Model.DrawingUnits.Feet
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
                Case WW.Cad.Model.DrawingUnits.Yards
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
                Case WW.Cad.Model.DrawingUnits.Unitless
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
                Case Else
                    eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            End Select
            iNewValue = oConvUnits.ConvertUnits(m_objICPage, m_cActiveCamera.LookAtZ, eUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            If iNewValue <= TrackLookAt.Maximum Then
                Me.TrackLookAt.Value = iNewValue
            Else
                Me.TrackLookAt.Value = TrackLookAt.Maximum
            End If
        Catch ex As Exception
        End Try


        ' When the height handler set this text, it has already updated LookAtZ and saved the
        ' camera, so only the bar sync above is wanted.
        If m_bDontUpdate Then Exit Sub
        Me.m_cActiveCamera.LookAtZ = Val(Me.ComboCameraLookAt.Text.Replace(",", "."))
        SketcherCtrl.Invalidate()
        m_cICApp.SetCamera(m_cActiveCamera, SketcherCtrl.Units)

        'Save Camera on the RVM
        m_cICApp.SaveCameraInfo(m_cActiveCamera)

    End Sub

    Private Sub TrackLookAt_Scroll(sender As Object, e As System.EventArgs) Handles TrackLookAt.Scroll
        Dim oConvUnits As New ICAOCommon.UnitUtils
        Dim dValue As Double
        Dim eUnit As ICAOCommon.UnitUtils.ICUnit
        Select Case SketcherCtrl.Units
            Case WW.Cad.Model.DrawingUnits.Meters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
            Case WW.Cad.Model.DrawingUnits.Centimeters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
            Case WW.Cad.Model.DrawingUnits.Millimeters
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case WW.Cad.Model.DrawingUnits.Inches
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
            Case WW.Cad.Model.DrawingUnits.Feet
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
            Case WW.Cad.Model.DrawingUnits.Yards
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
            Case WW.Cad.Model.DrawingUnits.Unitless
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case Else
                eUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
        End Select

        ' Writing the text raises the look-at handler. Because m_bDontUpdate is false on this
        ' path, that handler applies and saves the value.
        dValue = oConvUnits.ConvertUnits(m_objICPage, TrackLookAt.Value, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, eUnit)
        Me.ComboCameraLookAt.Text = dValue
    End Sub

#End Region

    Public Sub UpdateCameraInfo(bState As Boolean)
        ' The panel is disabled when bState is false. When bState is true, m_cActiveCamera must
        ' not be Nothing.
        PanelActiveCamera.Enabled = bState
        If bState Then
            ComboCameraAngle.Text = m_cActiveCamera.Angle
            ComboCameraHeight.Text = m_cActiveCamera.Height
            ' The rotation is rounded to a whole degree for the up-down. Math.Round rounds halves
            ' to even, so 2.5 gives 2.
            UDZRotation.Value = Math.Round(m_cActiveCamera.RotationZ)
            ComboCameraLookAt.Text = m_cActiveCamera.LookAtZ

            ' These are called directly because TextChanged does not fire when the new text equals
            ' the old. The calls make sure the track bars match the camera even in that case.
            ComboCameraHeight_ValueChanged(Nothing, Nothing)
            ComboCameraLookAt_ValueChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ToggleLockToHeight_CheckedChanged(sender As Object, e As System.EventArgs) Handles ToggleLockToHeight.CheckedChanged
        ' Unchecking leaves the look-at height where it is. Checking copies the current height
        ' into LookAtZ and the look-at combo.
        If ToggleLockToHeight.Checked Then
            Me.m_cActiveCamera.LookAtZ = Val(Me.ComboCameraHeight.Text.Replace(",", "."))
            SketcherCtrl.Invalidate()
            ComboCameraLookAt.Text = ComboCameraHeight.Text
            ' This is called explicitly in case the look-at text was already equal to the height
            ' text. The call still syncs the bar and saves the camera.
            ComboCameraLookAt_ValueChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ComboCameraHeight_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboCameraHeight.SelectedIndexChanged

    End Sub
End Class
