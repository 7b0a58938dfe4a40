' Places, draws and edits a camera symbol on a SketcherCtrl drawing. When the camera is not yet
' placed, a left click fixes its position. Mouse moves then drag its look-at point and rotation,
' and a second left click adds a placed copy to the sketcher's CamerasList and raises
' UpdateCameraList. DrawCamera paints the cone-and-circle symbol rotated by RotationZ, and
' ProcessOnPaint adds a field-of-view preview between the two clicks. A selected placed camera
' enters edit mode, where the position or look-at handle can be grabbed within 30 pixels and
' dragged, recomputing the rotation. The sketcher reference must be set before any paint or mouse
' call, since each of these uses it.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing
Imports WW.Cad.Base
Imports WW.Cad.Drawing
Imports WW.Math
Imports System.Windows.Forms
Imports IPROMain.Utils
Imports WW.Math.Geometry
Imports System.Drawing.Drawing2D
Imports WW.Cad.Actions
Imports CX.ArmorPlating.Common

Public Class Camera
    ''' <summary>
    ''' Supplies model/video conversion, the current standard view, invalidation and the camera
    ''' list; the parameterless and height/angle constructors leave it unset.
    ''' </summary>
    Private m_cSketcher As SketcherCtrl
    ''' <summary>
    ''' Unique identity string; the copy and sketcher constructors leave it unset, so
    ''' ProcessMouseButtonUp gives each new copy its own key.
    ''' </summary>
    Private m_strKey As String
    ''' <summary>
    ''' Vertical coordinate used when mapping points in Front and Side views.
    ''' </summary>
    Private m_dHeight As Double
    ''' <summary>
    ''' Full field-of-view angle in degrees; every drawing routine halves it to get each cone side.
    ''' </summary>
    Private m_dAngle As Double
    Private m_dDist As Double
    ''' <summary>
    ''' Symbol rotation in degrees, recomputed from position and look-at; the drawing matrix applies
    ''' it negated.
    ''' </summary>
    Private m_dRotZ As Double
    Private m_dLookAtZ As Double
    Private m_strName As String
    Private m_cPT As Point2D ' Camera position
    Private m_cPTD As Point2D ' Camera lookat
    ''' <summary>
    ''' True between the first and second placement click; it switches ProcessMouseMove from moving
    ''' the position to moving the look-at, and switches Prompt to its end text.
    ''' </summary>
    Private m_bPositionSelected As Boolean
    Private m_bIsPlaced As Boolean
    Private m_bIsSelected As Boolean
    ''' <summary>
    ''' Symbol size in pixels: cone leg length, circle diameter and base offset for the name label.
    ''' </summary>
    Private m_iDimSymbol As Integer = 20
    Private m_cColor As Color = Color.Blue
    Private m_cFillColor As Color = Color.White
    ''' <summary>
    ''' Grabbed handle in edit mode: -1 none, 0 camera position, 1 look-at point.
    ''' </summary>
    Private m_iPointSelected As Integer
    Private m_bIsOnEdit As Boolean
    Private m_strPrompt As String

    ''' <summary>
    ''' Raised after a newly placed camera has been added to the sketcher's CamerasList.
    ''' </summary>
    Public Event UpdateCameraList()

    ''' <summary>
    ''' Creates only a key; height, angle and sketcher must be assigned afterwards.
    ''' </summary>
    Public Sub New()
        m_strKey = IPROMain.Utils.GenerateUniqueString
    End Sub
    Public Sub New(dHeight As Double, dAngle As Double)
        m_dHeight = dHeight
        ' LookAtZ starts at the same height as the camera.
        m_dLookAtZ = dHeight
        m_dAngle = dAngle
        m_strKey = IPROMain.Utils.GenerateUniqueString
    End Sub

    ''' <summary>
    ''' Copies sketcher, height, color, angle, distance and rotation; key, name, points and flags
    ''' are not copied. LookAtZ is taken from the source's height.
    ''' </summary>
    Public Sub New(cCamera As Camera)
        m_cSketcher = cCamera.m_cSketcher
        m_dHeight = cCamera.m_dHeight
        m_cColor = cCamera.m_cColor
        m_dAngle = cCamera.m_dAngle
        m_dDist = cCamera.m_dDist
        m_dRotZ = cCamera.m_dRotZ
        m_dLookAtZ = cCamera.m_dHeight
    End Sub

    ''' <summary>
    ''' Stores the sketcher without generating a key.
    ''' </summary>
    Public Sub New(cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    Public Property SketcherControl() As SketcherCtrl
        Get
            Return m_cSketcher
        End Get
        Set(ByVal value As SketcherCtrl)
            m_cSketcher = value
        End Set
    End Property

    Public Property OnEdit() As Boolean
        Get
            Return m_bIsOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bIsOnEdit = value
        End Set
    End Property

    Public Property IsPlaced() As Boolean
        Get
            Return m_bIsPlaced
        End Get
        Set(ByVal value As Boolean)
            m_bIsPlaced = value
        End Set
    End Property

    Public Property Position() As Point2D
        Get
            Return m_cPT
        End Get
        Set(ByVal value As Point2D)
            m_cPT = value
        End Set
    End Property

    Public Property LookAt() As Point2D
        Get
            Return m_cPTD
        End Get
        Set(ByVal value As Point2D)
            m_cPTD = value
        End Set
    End Property
    Public Property Height() As Double
        Get
            Return m_dHeight
        End Get
        Set(ByVal value As Double)
            m_dHeight = value
        End Set
    End Property

    Public Property Angle() As Double
        Get
            Return m_dAngle
        End Get
        Set(ByVal value As Double)
            m_dAngle = value
        End Set
    End Property

    Public Property Distance() As Double
        Get
            Return m_dDist
        End Get
        Set(ByVal value As Double)
            m_dDist = value
        End Set
    End Property

    Public Property RotationZ() As Double
        Get
            Return m_dRotZ
        End Get
        Set(ByVal value As Double)
            m_dRotZ = value
        End Set
    End Property

    Public Property LookAtZ() As Double
        Get
            Return m_dLookAtZ
        End Get
        Set(ByVal value As Double)
            m_dLookAtZ = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            m_strName = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property

    Public ReadOnly Property Prompt() As String
        Get
            ' Recomputed on every read: the start prompt until the position is fixed, then the end
            ' prompt.
            m_strPrompt = My.Resources.PROMPT_CAMERA_PSTART

            If (m_bPositionSelected) Then
                m_strPrompt = My.Resources.PROMPT_CAMERA_PEND
            End If

            Return m_strPrompt
        End Get
    End Property


    Public Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(ByVal value As Boolean)
            m_bIsSelected = value

            ' Selection shows as a red fill; deselecting also drops any grabbed handle so no
            ' handle stays highlighted.
            If m_bIsSelected Then
                m_cFillColor = Color.Red
            Else
                m_cFillColor = Color.White
                m_iPointSelected = -1
            End If
            ' Invalidating here means setting IsSelected needs a sketcher.
            m_cSketcher.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Paints the symbol and, while the position is fixed but not yet confirmed, a translucent
    ''' field-of-view triangle reaching out to the look-at point.
    ''' </summary>
    Public Sub ProcessOnPaint(g As Graphics)

        'qui non devono essere le coordinate video in arrivo ma quelle del modello due.
        DrawCamera(g)

        If m_bPositionSelected Then
            Try
                Dim pen As Pen = New Pen(m_cColor, 2)
                Dim cPTVideo As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
                Dim cPTdVideo As Point = m_cSketcher.ConvertModelPoint2Video(m_cPTD)
                ' Pixel distance from centre to look-at, used as the triangle's depth along its
                ' axis.
                Dim distanceDisegno As Double = GetPointDistance(cPTVideo, cPTdVideo)

                Dim langle As Double = m_dAngle / 2
                ' Hypotenuse chosen so the far edge lies at that depth: angle 60 gives 30 per
                ' side, depth 100 gives ip of about 115.5, so the corners fall at (x+100, y±57.7).
                Dim ip As Double = distanceDisegno / Math.Cos(langle * Math.PI / 180)

                ' The triangle is built pointing along +X and only afterwards rotated by the
                ' matrix about the centre.
                g.ResetTransform()
                Dim gp As New GraphicsPath()
                gp.AddLine(cPTVideo.X, cPTVideo.Y, CInt(cPTVideo.X + ip * Math.Cos(langle * Math.PI / 180)), CInt(cPTVideo.Y + ip * Math.Sin(langle * Math.PI / 180)))
                gp.AddLine(CInt(cPTVideo.X + ip * Math.Cos(langle * Math.PI / 180)), CInt(cPTVideo.Y + ip * Math.Sin(langle * Math.PI / 180)), CInt(cPTVideo.X + ip * Math.Cos(-langle * Math.PI / 180)), CInt(cPTVideo.Y + ip * Math.Sin(-langle * Math.PI / 180)))
                gp.AddLine(cPTVideo.X, cPTVideo.Y, CInt(cPTVideo.X + ip * Math.Cos(-langle * Math.PI / 180)), CInt(cPTVideo.Y + ip * Math.Sin(-langle * Math.PI / 180)))

                gp.CloseFigure()

                ' Apply new TRASFORMATION MATRIX
                Dim myMatrix As Matrix = g.Transform.Clone()

                ' Instantaneously apply rotation to the MATRIX 
                ' corresponding to the CAMERA SYMBOL
                ' The rotation is 'Camera.RoltationZ' about the camera center
                myMatrix.RotateAt(CSng(-m_dRotZ), New PointF(CSng(cPTVideo.X), CSng(cPTVideo.Y)), MatrixOrder.Append)
                ' I transform the Camera Path according to the rotated MATRIX 'myMatrix'.
                ' I am NOT modifing the path Points but I am computing the redraw of camera
                ' symbol according to the rotated MATRIX 'myMatrix'
                gp.Transform(myMatrix)

                ' Draw the camera path
                g.DrawPath(pen, gp)
                ' fill th epath with a light color
                Dim cCol As Color = Color.FromArgb(128, Color.Violet)
                Dim cBrush As New SolidBrush(cCol)
                g.FillPath(cBrush, gp)

                cBrush.Dispose()
                myMatrix.Dispose()
                pen.Dispose()
                gp.Dispose()

            Catch ex As Exception

            End Try


        End If

    End Sub

    ''' <summary>
    ''' Placed cameras go through the view-dependent mapping; an unplaced one (the placement
    ''' preview) uses its raw model point.
    ''' </summary>
    Public Sub DrawCamera(g As Graphics)
        Dim pen As Pen = New Pen(m_cColor, 2)
        Dim cTransfCenterVideo As Point

        If m_bIsPlaced Then
            ' Transform Camera Center from 3D to 2D video coordinates
            cTransfCenterVideo = TransformCameraPoint2Video(m_cPT)
        Else
            cTransfCenterVideo = m_cSketcher.ConvertModelPoint2Video(m_cPT)
        End If

        ' Cone legs have length m_iDimSymbol: angle 60 puts their ends at about (x+17, y±10) for
        ' the default size 20.
        Dim langle As Double = m_dAngle / 2
        g.ResetTransform()
        Dim gp As New GraphicsPath()

        ' Draw a TRIANGLE cone on video by using the ORIGINAL Points m_cPT and m_cPTd
        ' When draw, I give no rotation or moving or scaling and in principle here i
        ' have to add no matrix to the source Points.
        ' In the end of this function, When I finished to draw the Triangle, I get
        ' the rotation matrix and apply it to the points and replot the triangle rotated 
        ' on the original Points m_cPT and m_cPTd.
        gp.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(langle * Math.PI / 180)))
        gp.AddLine(CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol / 1 * Math.Sin(langle * Math.PI / 180)), CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(-langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(-langle * Math.PI / 180)))
        gp.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(-langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(-langle * Math.PI / 180)))

        ' Add to the path a circle of DIAMETER 'm_iDimSymbol' easy to graphically manage in edit.
        gp.AddEllipse(CInt(cTransfCenterVideo.X - m_iDimSymbol / 2), CInt(cTransfCenterVideo.Y - m_iDimSymbol / 2), m_iDimSymbol, m_iDimSymbol)


        ' Apply new TRASFORMATION MATRIX
        Dim myMatrix As Matrix = g.Transform.Clone()

        ' Instantaneously apply rotation to the MATRIX 
        ' corresponding to the CAMERA SYMBOL
        ' The rotation is 'Camera.RoltationZ' about the camera center
        myMatrix.RotateAt(CSng(-m_dRotZ), New PointF(CSng(cTransfCenterVideo.X), CSng(cTransfCenterVideo.Y)), MatrixOrder.Append)
        ' I transform the Camera Path according to the rotated MATRIX 'myMatrix'.
        ' I am NOT modifing the path Points but I am computing the redraw of camera
        ' symbol according to the rotated MATRIX 'myMatrix'
        gp.Transform(myMatrix)

        ' Draw the camera path
        g.DrawPath(pen, gp)
        ' fill th epath with a light color
        Dim brush As New SolidBrush(m_cFillColor)
        g.FillPath(brush, gp)


        ' Add the camera name, ready to rotate it
        Dim cPositionName As Point = cTransfCenterVideo
        ' The label is not rotated with the symbol. Rotations strictly between 0 and 180 put it 20
        ' pixels below the centre, and any other rotation puts it 30 pixels (20 + 10) above, so it
        ' moves to the side away from the cone.
        If m_dRotZ > 0 And m_dRotZ < 180 Then
            cPositionName.Y += m_iDimSymbol
        Else
            cPositionName.Y = CInt(cPositionName.Y - (m_iDimSymbol + m_iDimSymbol / 2))
        End If

        Dim cNameFont As New Font("Verdana", 10, GraphicsUnit.Point)
        g.DrawString(m_strName, cNameFont, Brushes.DarkBlue, cPositionName, StringFormat.GenericTypographic)
        cNameFont.Dispose()

        ' Selection adds a centre marker, the full field-of-view triangle out to the look-at
        ' point, and a red look-at marker.
        If m_bIsSelected Then

            ' Draw the camera center

            Dim cRecPT As New Rectangle(cTransfCenterVideo.X - 3,
                                        cTransfCenterVideo.Y - 3,
                                        6, 6)
            g.FillRectangle(Brushes.Blue, cRecPT)

            'aggiunta un cerchio sulla direction

            Dim cTransfDirVideo As Point

            ' Transform camera direction to video
            cTransfDirVideo = TransformCameraPoint2Video(m_cPTD)

            Dim distanceDisegno As Double = GetPointDistance(cTransfCenterVideo, cTransfDirVideo)

            Dim mangle As Double = m_dAngle / 2
            ' Same depth-to-hypotenuse step as in ProcessOnPaint, so the far edge lies at the
            ' look-at distance.
            Dim imp As Double = distanceDisegno / Math.Cos(mangle * Math.PI / 180)

            Dim gp2 As New GraphicsPath()
            gp2.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + imp * Math.Cos(mangle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + imp * Math.Sin(mangle * Math.PI / 180)))
            gp2.AddLine(CInt(cTransfCenterVideo.X + imp * Math.Cos(mangle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + imp * Math.Sin(mangle * Math.PI / 180)), CInt(cTransfCenterVideo.X + imp * Math.Cos(-mangle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + imp * Math.Sin(-mangle * Math.PI / 180)))
            gp2.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + imp * Math.Cos(-mangle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + imp * Math.Sin(-mangle * Math.PI / 180)))
            gp2.CloseFigure()
            ' Reusing myMatrix rotates this triangle about the same centre and by the same angle
            ' as the symbol.
            gp2.Transform(myMatrix)

            g.DrawPath(pen, gp2)

            ' Draw the camera DIRECTION
            Dim cRec As New Rectangle(cTransfDirVideo.X - 5,
                                      cTransfDirVideo.Y - 5,
                                      10, 10)
            g.FillRectangle(Brushes.Red, cRec)


            ' fill the path with a light color
            Dim cCol As Color = Color.FromArgb(128, Color.Violet)
            Dim cBrush As New SolidBrush(cCol)
            g.FillPath(cBrush, gp2)
            cBrush.Dispose()
            gp2.Dispose()

            pen.Dispose()
            gp.Dispose()

            ' In edit mode the grabbed handle is highlighted yellow with a red ring: the small
            ' centre square for handle 0, the look-at square for handle 1.
            If m_bIsOnEdit Then
                ' add control points
                If m_iPointSelected = 0 Then

                    cRecPT = New Rectangle(cTransfCenterVideo.X - 4,
                                                       cTransfCenterVideo.Y - 4,
                                                       8, 8)
                    g.FillRectangle(Brushes.Yellow, cRecPT)

                    pen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(pen, cTransfCenterVideo.X - 5,
                                          cTransfCenterVideo.Y - 5, 10, 10)
                ElseIf m_iPointSelected = 1 Then
                    cRec = New Rectangle(cTransfDirVideo.X - 5,
                                                   cTransfDirVideo.Y - 5,
                                                   10, 10)
                    g.FillRectangle(Brushes.Yellow, cRec)


                    pen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(pen, cTransfDirVideo.X - 6,
                                          cTransfDirVideo.Y - 6, 12, 12)
                End If

            End If

        End If

        myMatrix.Dispose()
        pen.Dispose()
        gp.Dispose()
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' In edit mode with the camera selected, hit-tests the handles at press time; every path
    ''' returns True.
    ''' </summary>
    Public Function ProcessMouseButtonDown(e As MouseEventArgs) As Boolean

        If m_bIsOnEdit Then
            If IsSelected Then
                ProcessMouseButtonDownOnSelection(e)
                Return True
            End If
            Return True
        End If


        Return True
    End Function

    ''' <summary>
    ''' A double click ends the interaction and repaints.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(e As MouseEventArgs) As Boolean

        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()
        Return True
    End Function

    Public Function ProcessMouseButtonUp(e As MouseEventArgs) As Boolean
        '***************************************
        'If Left button pressed.
        'With the first click you select the element and enter on EDIT state.
        '***************************************
        If e.Button = Windows.Forms.MouseButtons.Right Then

            m_cSketcher.Invalidate()
            m_bIsOnEdit = False
            m_bIsSelected = False
            m_cSketcher.DisableInteractor()
            m_cSketcher.Invalidate()


            Return True
        End If

        ' In edit mode the click selects through the property, turning the fill red, and then
        ' picks the handle nearest the cursor.
        If m_bIsOnEdit Then

            IsSelected = True

            Call ProcessMouseButtonDownOnSelection(e)

            Return True
        Else
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' First left click fixes the position from the cursor; ProcessMouseMove then moves
                ' the look-at point.
                If (Not m_bPositionSelected) Then

                    ' Set the CAMERA CENTER
                    m_bPositionSelected = True

                    m_cPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)

                Else
                    If m_bIsOnEdit Then
                        m_cSketcher.Invalidate()
                        m_bIsOnEdit = False
                        m_bPositionSelected = False
                        m_bIsSelected = False

                        ' Refresh video and disactivate interactor state machine.
                        m_cSketcher.DisableInteractor()
                        Return True
                    End If

                    ' Second click: the new camera copies height, angle, colour and sketcher,
                    ' while distance and rotation come from the preview points.
                    Dim cCamera As Camera = New Camera(Me)
                    cCamera.m_strKey = IPROMain.Utils.GenerateUniqueString

                    ' Compute CAMERA distance and rotation
                    cCamera.Distance = GetPointDistance(m_cPTD, m_cPT)
                    cCamera.RotationZ = GetAngleBetweenTwoPoints(m_cPT, m_cPTD)

                    ' Click coordinates are mapped per view so that TransformCameraPoint2Video
                    ' draws the placed camera where it was clicked. In Front, a click at (5, 2)
                    ' with height 1.7 gives position (5, 1.7) and height 2, which is drawn back at
                    ' (X, height) = (5, 2). In Side, the same click gives position (1.7, 5), drawn
                    ' back at (Y, height) = (5, 2).
                    If m_cSketcher.StandardView = SketcherCtrl.DrawingView.Top Then
                        cCamera.m_cPT = m_cPT
                        cCamera.m_cPTD = m_cPTD

                    ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Front Then
                        cCamera.m_cPT.X = m_cPT.X
                        cCamera.m_cPT.Y = m_dHeight
                        cCamera.Height = m_cPT.Y

                        cCamera.m_cPTD.X = m_cPTD.X
                        cCamera.m_cPTD.Y = m_dHeight
                    ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Side Then
                        cCamera.m_cPT.X = m_dHeight
                        cCamera.m_cPT.Y = m_cPT.X
                        cCamera.Height = m_cPT.Y

                        cCamera.m_cPTD.X = m_dHeight
                        cCamera.m_cPTD.Y = m_cPTD.X
                    End If


                    ' Assing the camera name
                    cCamera.m_strName = My.Resources.CMD_CAMERA_NAME & " " & CStr(m_cSketcher.CamerasList.Count + 1)

                    cCamera.IsPlaced = True

                    ' Add the current camera into CAMERA LIST
                    m_cSketcher.CamerasList.Add(cCamera)

                    ' Repaints so the new placed camera is drawn from the list.
                    m_cSketcher.Invalidate()

                    ' Disable current CAMERA CENTER selected
                    m_bPositionSelected = False

                    RaiseEvent UpdateCameraList()

                End If

            End If

            Return True
        End If

    End Function

    ''' <summary>
    ''' Ignored while selected, because edit dragging goes through ProcessMouseMoveOnSelection.
    ''' Before the first click the symbol follows the cursor; after it, the look-at point follows
    ''' and the rotation updates.
    ''' </summary>
    Public Function ProcessMouseMove(e As MouseEventArgs) As Boolean

        If m_bIsSelected Then
            Return True
        End If

        Dim cPositionDP As Point2D

        cPositionDP = m_cSketcher.ConvertVideoPoint2Model(e.Location)

        If m_bPositionSelected Then
            m_cPTD = cPositionDP

            ' Compute new rotation
            m_dRotZ = GetAngleBetweenTwoPoints(m_cPT, m_cPTD)

        Else
            m_cPT = cPositionDP
        End If

        Return True

    End Function

    ''' <summary>
    ''' Always returns False, unlike the other handlers, which return True.
    ''' </summary>
    Public Function ProcessMouseWheel(e As CanonicalMouseEventArgs) As Boolean

        Return False

    End Function

    Public Function ProcessKeyPress(e As KeyPressEventArgs) As Boolean

        ' Escape drops a pending position and returns to the first-click stage; other keys reach
        ' an empty Select.
        If e.KeyChar = ChrW(Keys.Escape) Then
            ' Refresh CAD
            m_cSketcher.Invalidate()

            m_bPositionSelected = False

            ' Refresh video and disactivate interactor state machine.
            m_cSketcher.Invalidate()
            Return True
        Else
            Select Case Char.ToLower(e.KeyChar)
            End Select
        End If

    End Function

    ''' <summary>
    ''' Picks a handle by pixel distance in view-mapped coordinates: the nearer handle wins if it is
    ''' under 30 pixels away. With the centre 12 pixels away and the look-at 40 pixels away, handle
    ''' 0 is picked; on a tie the look-at wins.
    ''' </summary>
    Public Function ProcessMouseButtonDownOnSelection(e As MouseEventArgs) As Boolean
        m_iPointSelected = -1

        If m_bIsSelected Then
            Dim cTransfCenterVideo As Point = TransformCameraPoint2Video(m_cPT)
            Dim cTransfDirVideo As Point = TransformCameraPoint2Video(m_cPTD)

            Dim distPT As Integer = CInt(GetPointDistance(cTransfCenterVideo, e.Location))
            Dim distPTD As Integer = CInt(GetPointDistance(cTransfDirVideo, e.Location))

            If distPT < distPTD Then
                If distPT < 30 Then
                    m_iPointSelected = 0
                    ' Clearing or setting this flag also switches Prompt and the ProcessOnPaint
                    ' preview to match the grabbed handle.
                    m_bPositionSelected = False
                End If
            Else
                If distPTD < 30 Then
                    m_iPointSelected = 1
                    m_bPositionSelected = True
                End If
            End If

            ' A click that grabs no handle leaves edit mode, deselects and disables the sketcher
            ' interactor.
            If m_iPointSelected >= 0 Then
                m_bIsOnEdit = True
                m_cSketcher.Invalidate()
            Else
                ' click right button executed => on edit element
                m_cSketcher.Invalidate()
                m_bIsOnEdit = False
                m_bIsSelected = False
                m_bPositionSelected = False

                ' Refresh video and disactivate interactor state machine.
                m_cSketcher.DisableInteractor()
                m_cSketcher.Invalidate()
                m_bPositionSelected = False
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Moves the grabbed handle to the cursor in raw model coordinates and recomputes the rotation.
    ''' With no handle grabbed, only the rotation is recomputed; when not selected it returns False.
    ''' </summary>
    Public Function ProcessMouseMoveOnSelection(e As MouseEventArgs) As Boolean

        ProcessMouseMoveOnSelection = False

        If m_bIsSelected Then
            Dim cPositionDP As Point2D

            cPositionDP = m_cSketcher.ConvertVideoPoint2Model(e.Location)

            If m_iPointSelected = 0 Then
                m_cPT = cPositionDP
            ElseIf m_iPointSelected = 1 Then
                m_cPTD = cPositionDP
            End If

            ' Compute the new rotation on PT and PDT change.
            m_dRotZ = GetAngleBetweenTwoPoints(m_cPT, m_cPTD)

            m_cSketcher.Invalidate()

            Return True
        Else

        End If

    End Function

    ''' <summary>
    ''' Only stores the sketcher; no state is reset.
    ''' </summary>
    Public Sub ActivateInteractor(cSketch As SketcherCtrl)
        m_cSketcher = cSketch
    End Sub

    Public Sub DisableInteractor()

    End Sub

    ''' <summary>
    ''' Hit test: the unrotated cone lines and circle are widened with a 20-pixel pen, and the point
    ''' counts as close when it falls inside that band, i.e. within about 10 pixels of an outline.
    ''' </summary>
    Public Function IsElementCloseToPoint(dPoint As Point) As Boolean

        Dim penSelection As New Pen(Color.Black, 20)

        ' TRANSFORMED path considering mouse anche the zoom of the sketch.
        Dim gp As New GraphicsPath()

        gp.Transform(m_cSketcher.Transform)

        ' Uses the view mapping, so the test matches where a placed camera is drawn, apart from
        ' the rotation.
        Dim cTransfCenterVideo As Point = TransformCameraPoint2Video(m_cPT)

        Dim langle As Double = m_dAngle / 2
        Dim gpRot As New GraphicsPath()

        ' ADD the conus to the path
        gp.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(langle * Math.PI / 180)))
        gp.AddLine(CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol / 1 * Math.Sin(langle * Math.PI / 180)), CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(-langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(-langle * Math.PI / 180)))
        gp.AddLine(cTransfCenterVideo.X, cTransfCenterVideo.Y, CInt(cTransfCenterVideo.X + m_iDimSymbol * Math.Cos(-langle * Math.PI / 180)), CInt(cTransfCenterVideo.Y + m_iDimSymbol * Math.Sin(-langle * Math.PI / 180)))

        ' ADD the central conus circle
        gp.AddEllipse(CInt(cTransfCenterVideo.X - m_iDimSymbol / 2), CInt(cTransfCenterVideo.Y - m_iDimSymbol / 2), m_iDimSymbol, m_iDimSymbol)

        ' Widen turns the outline into a filled band, which IsVisible can then test.
        gp.Widen(penSelection)
        penSelection.Dispose()

        ' Check if input 'dPoint' is inside the widened path
        Dim bIsClose As Boolean
        If gp.IsVisible(dPoint) Then
            bIsClose = True
        Else
            bIsClose = False
        End If

        gp.Dispose()
        gpRot.Dispose()

        Return bIsClose
    End Function

    ''' <summary>
    ''' Keeps the position and the look-at distance and swings the look-at to the given angle. From
    ''' (0,0) with look-at (3,4), the length is 5, and 90 degrees moves the look-at to about (0,5).
    ''' </summary>
    Public Sub SetZRotation(dZRot As Integer)

        ' CInt rounds the length to whole model units, so 5.6 becomes 6.
        Dim cPTLenght As Integer = CInt(GetPointDistance(m_cPT, m_cPTD))

        ' Set the look at according to the rotation

        m_cPTD.X = m_cPT.X + (cPTLenght) * Math.Cos(dZRot * Math.PI / 180)
        m_cPTD.Y = m_cPT.Y + (cPTLenght) * Math.Sin(dZRot * Math.PI / 180)

        ' Set the rotation
        m_dRotZ = dZRot

    End Sub

    ''' <summary>
    ''' Receive the camera point (in World Coordinates) 
    ''' but covert the values according to the current view
    ''' </summary>
    ''' <param name="cModelPoint"></param>
    ''' <returns>Camera Point related to current standard view</returns>
    ''' <remarks></remarks>
    Private Function TransformCameraPoint2Video(cModelPoint As Point2D) As Point
        ' Top uses the point unchanged. Front keeps X and Side uses the point's Y horizontally;
        ' both use the camera height as the vertical coordinate.
        Dim cTransfView As New Point2D

        If m_cSketcher.StandardView = SketcherCtrl.DrawingView.Top Then
            cTransfView.X = cModelPoint.X
            cTransfView.Y = cModelPoint.Y
        ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Front Then
            cTransfView.X = cModelPoint.X
            cTransfView.Y = m_dHeight
        ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Side Then
            cTransfView.X = cModelPoint.Y
            cTransfView.Y = m_dHeight
        End If

        Return m_cSketcher.ConvertModelPoint2Video(cTransfView)
    End Function

    ''' <summary>
    ''' Every view branch is empty, so the result is the plain video-to-model conversion in all
    ''' views.
    ''' </summary>
    Private Function TrasformVideoPointToCameraPoint(cScreenSpaceCoordinates As Point) As Point2D
        Dim cTransfView As Point2D = m_cSketcher.ConvertVideoPoint2Model(cScreenSpaceCoordinates)

        If m_cSketcher.StandardView = SketcherCtrl.DrawingView.Top Then
            ' No tranformation required
        ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Front Then

        ElseIf m_cSketcher.StandardView = SketcherCtrl.DrawingView.Side Then

        End If

        Return cTransfView
    End Function

End Class
