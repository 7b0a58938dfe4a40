''' <summary>
''' Measures distance and angle between two clicked points on a SketcherCtrl, or uses such a
''' measurement to set the drawing units or rescale the reference image. The first non-right button
''' release fixes the start point and sets m_bOnDrawing; mouse moves then drag the end point while
''' ProcessOnPaint draws the rubber band, and the next release completes the measurement. The two
''' mode flags choose what follows, and their setters keep them from both being True. A right click
''' cancels, and both points pass through the sketcher's snap helper.
''' </summary>
Public Class Measurement
    Private m_cSketcher As SketcherCtrl
    Private m_cP0 As WW.Math.Point2D
    Private m_cP1 As WW.Math.Point2D

    ''' <summary>
    ''' Mode flags: at most one is True when set through the properties below; with neither set, a
    ''' completed measurement shows the result dialog.
    ''' </summary>
    Private m_bMeasureToSetUOM As Boolean
    Private m_bMeasureToScaleImage As Boolean

    Private m_bIsActive As Boolean
    ''' <summary>
    ''' True from the first click on; the prompt, painting and mouse move tracking all depend on it.
    ''' </summary>
    Private m_bOnDrawing As Boolean = False

    Private m_dWidth As Double
    Private m_dHeight As Double
    Private m_corner1 As WW.Math.Point2D
    Private m_corner2 As WW.Math.Point2D

    Private m_strPrompt As String

    Public Sub New()
    End Sub

    Public Sub New(cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub
    Public Property MesureToSetUOM As Boolean
        Get
            Return m_bMeasureToSetUOM
        End Get
        Set(bValue As Boolean)
            m_bMeasureToSetUOM = bValue
            If (m_bMeasureToSetUOM = True) Then
                m_bMeasureToScaleImage = False
            End If
        End Set
    End Property

    Public Property MeasureToScaleImage As Boolean
        Get
            Return m_bMeasureToScaleImage
        End Get
        Set(bValue As Boolean)
            m_bMeasureToScaleImage = bValue
            If (m_bMeasureToScaleImage = True) Then
                m_bMeasureToSetUOM = False
            End If
        End Set
    End Property

    Public Sub ActivateInteractor(cSketch As SketcherCtrl)
        m_cSketcher = cSketch
    End Sub

    ''' <summary>
    ''' Shows the start prompt until the first point is fixed, then the end prompt.
    ''' </summary>
    Public ReadOnly Property Prompt() As String
        Get
            m_strPrompt = My.Resources.PROMPT_MEASURE_PSTART
            If m_bOnDrawing = True Then
                m_strPrompt = My.Resources.PROMPT_MEASURE_PEND
            End If
            Prompt = m_strPrompt
        End Get
    End Property

    Public Sub DisableInteractor()
    End Sub

    Public Sub ProcessOnPaint(g As System.Drawing.Graphics)
        Dim pM0 As Point
        Dim pMT As Point
        Dim pT0 As Point
        Dim pTT As Point
        Dim dTextAngle As Double
        Dim dDist As Double
        Dim FontConsolas As Font

        ' Nothing is drawn before the first click or while the end point equals the start, which
        ' it does right after the first click until the mouse moves.
        If m_bOnDrawing = False Then
            Exit Sub
        End If
        If m_cP0 = m_cP1 Then Exit Sub

        pM0 = m_cSketcher.ConvertModelPoint2Video(m_cP1)
        pMT = m_cSketcher.ConvertModelPoint2Video(m_cP0)

        Using cRedPen As New Pen(Brushes.Red, -1), cGreenPen As New Pen(Brushes.Green, 3)
            g.DrawEllipse(cRedPen, pMT.X - 5, pMT.Y - 5, 10, 10)
            g.DrawEllipse(cRedPen, pM0.X - 5, pM0.Y - 5, 10, 10)

            g.DrawLine(cGreenPen, pMT, pM0)
        End Using

        ' The rounded angle picks the label side: above 270 or up to 90 degrees the labels go 10
        ' pixels right of the end point, otherwise 80 pixels left, e.g. 180 puts them at end.X −
        ' 80. The angle label sits 15 pixels below the distance label.
        dTextAngle = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1))
        pT0 = pM0
        pTT = pM0
        pTT.Y = pTT.Y + 15
        If (dTextAngle > 270) Or (dTextAngle <= 90) Then
            pT0.X = pT0.X + 10
            pTT.X = pTT.X + 10
        Else
            pT0.X = pT0.X - 80
            pTT.X = pTT.X - 80
        End If

        FontConsolas = New Font("Verdana", 10, GraphicsUnit.Point)
        ' Distance in drawing units, rounded to two decimals.
        dDist = Math.Round(Utils.GetPointDistance(m_cP0, m_cP1), 2)
        g.DrawString("D = " & System.Math.Round(Math.Abs(dDist), 2), FontConsolas, Brushes.DarkGreen, pT0, StringFormat.GenericTypographic)
        g.DrawString("A = " & System.Math.Round(Math.Abs(dTextAngle), 2), FontConsolas, Brushes.DarkRed, pTT)
        FontConsolas.Dispose()
    End Sub

    Public Function ProcessMouseButtonDown(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function

    Public Function ProcessMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function

    Public Function ProcessMouseButtonUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim bInSnap As Boolean
        Dim dDist As Double
        Dim dAngle As Double
        Dim cDlgMeasure As dlgMeasure

        ' A right click cancels an open measurement and repaints.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            Me.m_bOnDrawing = False
            m_cSketcher.Invalidate()
            Return True
        End If

        ' First click: both points start at the clicked, snapped model point, so nothing is
        ' painted until the cursor moves.
        If m_bOnDrawing = False Then
            m_cP0 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            bInSnap = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP0)
            m_cP1 = m_cP0
            m_bOnDrawing = True
        Else
            m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            bInSnap = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP1)
            ' The distance is rounded before it reaches any of the three outcomes.
            dDist = Math.Round(Utils.GetPointDistance(m_cP0, m_cP1), 2)

            ' Calibration modes return right after their dialog; m_bOnDrawing stays True here, and
            ' both helpers end by disabling the sketcher's tool.
            If (m_bMeasureToSetUOM = True) Then
                setUOMUsingMeasure(dDist)
                Return True
            End If

            If (m_bMeasureToScaleImage = True) Then
                setImageScaleUsingMeasure(dDist)
                Return True
            End If

            ' In plain measure mode the dialog shows the distance, the rounded angle and a unit
            ' label; m_bOnDrawing stays True, so further clicks measure again from the same start
            ' point.
            cDlgMeasure = New dlgMeasure

            Select Case m_cSketcher.Units
                Case Is = WW.Cad.Model.DrawingUnits.Millimeters
                    cDlgMeasure.lblUM.Text = "mm."
                Case Is = WW.Cad.Model.DrawingUnits.Centimeters
                    cDlgMeasure.lblUM.Text = "cm."
                Case Is = WW.Cad.Model.DrawingUnits.Meters
                    cDlgMeasure.lblUM.Text = "m."
                Case Is = WW.Cad.Model.DrawingUnits.Feet
                    cDlgMeasure.lblUM.Text = "ft."
                Case Is = WW.Cad.Model.DrawingUnits.Inches
                    cDlgMeasure.lblUM.Text = "in."
                Case Is = WW.Cad.Model.DrawingUnits.Yards
                    cDlgMeasure.lblUM.Text = "yd."
                Case Else
                    cDlgMeasure.lblUM.Text = "Unknow"
            End Select


            dAngle = Math.Round(Utils.GetAngleBetweenTwoPoints(m_cP0, m_cP1))

            cDlgMeasure.txtDist.Text = dDist
            cDlgMeasure.txtAngle.Text = dAngle

            cDlgMeasure.ShowDialog()
            cDlgMeasure.Dispose()
            cDlgMeasure = Nothing

        End If

        Return True
    End Function

    ''' <summary>
    ''' Shows the measured distance and preselects the current unit (0 mm, 1 cm, 2 m, 3 in, 4 ft, 5
    ''' yd). Only a changed selection rewrites the sketcher's units; the distance is not read back.
    ''' </summary>
    Private Sub setUOMUsingMeasure(dDist As Double)
        Dim cDlgTool As New dlgMeasureToCADUnit
        Dim iOldIndex As Integer
        cDlgTool.txtDist.Text = dDist

        Select Case m_cSketcher.Units
            Case Is = WW.Cad.Model.DrawingUnits.Millimeters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 0
            Case Is = WW.Cad.Model.DrawingUnits.Centimeters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 1
            Case Is = WW.Cad.Model.DrawingUnits.Meters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 2
            Case Is = WW.Cad.Model.DrawingUnits.Inches
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 3
            Case Is = WW.Cad.Model.DrawingUnits.Feet
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 4
            Case Is = WW.Cad.Model.DrawingUnits.Yards
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 5
        End Select
        iOldIndex = cDlgTool.OptUnitOfMeasure.SelectedIndex
        cDlgTool.ShowDialog()
        If cDlgTool.OptUnitOfMeasure.SelectedIndex <> iOldIndex Then
            Select Case cDlgTool.OptUnitOfMeasure.SelectedIndex
                Case Is = 0
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Millimeters
                Case Is = 1
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Centimeters
                Case Is = 2
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Meters
                Case Is = 3
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Inches
                Case Is = 4
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Feet
                Case Is = 5
                    m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Yards
            End Select
        End If
        m_cSketcher.DisableInteractor()
    End Sub

    ''' <summary>
    ''' Rescales the reference image so the measured length matches the real length typed in the
    ''' dialog. The current unit is preselected as the source unit, and the unit chosen in the
    ''' dialog becomes both the new drawing unit and the conversion target.
    ''' </summary>
    Private Sub setImageScaleUsingMeasure(dDist As Double)
        Dim cDlgTool As New dlgMeasureToCADUnit
        Dim dRealMeasure As Double
        Dim dIntor As Double
        Dim dScaleFact As Double
        Dim dFactorNewUM As Double
        Dim iFrom As ICAOCommon.UnitUtils.ICUnit
        Dim iTo As ICAOCommon.UnitUtils.ICUnit

        Select Case m_cSketcher.Units
            Case WW.Cad.Model.DrawingUnits.Millimeters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 0
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case WW.Cad.Model.DrawingUnits.Centimeters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 1
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
            Case WW.Cad.Model.DrawingUnits.Meters
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 2
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
            Case WW.Cad.Model.DrawingUnits.Inches
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 3
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
            Case WW.Cad.Model.DrawingUnits.Feet
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 4
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
            Case WW.Cad.Model.DrawingUnits.Yards
                cDlgTool.OptUnitOfMeasure.SelectedIndex = 5
                iFrom = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
        End Select

        cDlgTool.ShowDialog()
        ' Commas become periods so Val accepts either decimal separator; empty or non-numeric text
        ' gives 0.
        dRealMeasure = Val(cDlgTool.txtDist.Text.Replace(",", "."))

        Select Case cDlgTool.OptUnitOfMeasure.SelectedIndex
            Case 0
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Millimeters
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case 1
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Centimeters
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS
            Case 2
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Meters
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_METERS
            Case 3
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Inches
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES
            Case 4
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Feet
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET
            Case 5
                m_cSketcher.Units = WW.Cad.Model.DrawingUnits.Yards
                iTo = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS
        End Select

        Dim cUnitUtils As New ICAOCommon.UnitUtils

        ' dIntor is the measured length in the target unit and dFactorNewUM the size of one source
        ' unit in the target unit. With millimeters in and out, a measured 200 and a real 400, if
        ' ConvertUnits returns 200 and 1 the factor is (400/200)·1 = 2.
        dIntor = cUnitUtils.ConvertUnits(Nothing, dDist, iFrom, iTo)
        dFactorNewUM = cUnitUtils.ConvertUnits(Nothing, 1, iFrom, iTo)

        dScaleFact = (dRealMeasure / dIntor) * dFactorNewUM

        ' A zero entry gives 0 and a zero measurement gives infinity or NaN, and none of these
        ' pass the test, so the image stays as it is; the units have been switched either way.
        If dScaleFact > 0 AndAlso Not Double.IsInfinity(dScaleFact) Then
            m_cSketcher.ScaleReferenceImage(dScaleFact)
        End If

        m_cSketcher.DisableInteractor()
    End Sub

    ''' <summary>
    ''' While measuring, the end point follows the snapped cursor; the event is always reported as
    ''' handled.
    ''' </summary>
    Public Function ProcessMouseMove(e As System.Windows.Forms.MouseEventArgs) As Boolean

        If m_bOnDrawing = True Then
            m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            Dim bInSnap As Boolean = m_cSketcher.Snap.ElaboratePoint(e.Location, m_cP1)
        End If
        Return True

    End Function

    Public Function ProcessMouseWheel(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Return False
    End Function

    Public Function ProcessKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        Return False
    End Function

End Class
