' Provides the camera placed on the 2D sketch plus two helper types, a floor settings holder and a
' drawing grid. A camera is placed with the mouse as the sketcher forwards events to it. The first
' left click fixes the position, mouse moves then drag the look-at point and update the Z
' rotation, and the second left click adds a copy with a fresh key to the sketcher's camera list.
' A selected camera is edited by grabbing either of its two points within 30 pixels and dragging
' it. Drawing, hit testing and editing all convert between model and screen points through the
' sketcher, which must be attached first; cameras persist as a fixed sequence of text lines closed
' by "#".
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Wm = WW.Math
Imports System.Drawing.Drawing2D

''' <summary>
''' Oggetto telecamera
''' </summary>
<Serializable()> _
Public Class Camera

#Region "Variables"

    ''' <summary>
    ''' Excluded from binary serialization, so a deserialized camera has no sketcher until
    ''' SketcherControl or ActivateInteractor assigns one; painting, mouse handling and the
    ''' IsSelected setter all dereference it.
    ''' </summary>
    <NonSerialized()> _
    Private m_cSketcher As SketcherCtrl

    ''' <summary>
    ''' Generated by two constructors, replaced by ReadFromFile, and regenerated for every camera
    ''' that ProcessMouseButtonUp adds to the sketcher list.
    ''' </summary>
    Private m_strKey As String
    Private m_dHeight As Double                     ' Altezza rispetto allo zero assoluto
    Private m_dAngle As Double                      ' Apertura angolare
    Private m_dDist As Double                       ' Distanza dal punto di vista
    Private m_dRotZ As Double                       ' Rotazione in Z
    Private m_dLookAtZ As Double                    ' Punto a cui si dirige la camera

    ' Punto sul diagramma 2D
    Private m_cPT As Wm.Point2D
    ''' <summary>
    ''' Look-at point in model coordinates; with m_cPT it sets the depth of the drawn field of view
    ''' and, through GetAngleBetweenTwoPoints, the Z rotation.
    ''' </summary>
    Private m_cPTD As Wm.Point2D
    ''' <summary>
    ''' True between the first and second left click of placement, and set by
    ''' ProcessMouseButtonDownOnSelection when the look-at handle is grabbed; Prompt,
    ''' ProcessMouseMove and ProcessOnPaint branch on it.
    ''' </summary>
    Private m_bPositionSelected As Boolean
    Private m_bIsSelected As Boolean
    ''' <summary>
    ''' Icon size in screen pixels: arm length of the wedge and diameter of the circle.
    ''' </summary>
    Private m_iDimSymbol As Integer = 20
    Private m_cColor As Color = Color.Blue
    Private m_cFillColor As Color = Color.White
    ''' <summary>
    ''' Handle being dragged: -1 none, 0 the position, 1 the look-at point.
    ''' </summary>
    Private m_iPointSelected As Integer
    Private m_bIsOnEdit As Boolean
    Private m_strPrompt As String

#End Region
    
#Region "Constructors"

    Public Sub New()
        m_strKey = Utils.GenerateUniqueString()
    End Sub

    Public Sub New(ByVal dHeight As Double, ByVal dAngle As Double)
        m_dHeight = dHeight
        ' LookAtZ starts equal to the height.
        m_dLookAtZ = dHeight
        m_dAngle = dAngle

        m_strKey = Utils.GenerateUniqueString()
    End Sub


    ''' <summary>
    ''' Copies sketcher, height, colour, angle, distance and rotation; LookAtZ is taken from the
    ''' source's height, and the key and both points are not copied, so ProcessMouseButtonUp assigns
    ''' them after construction.
    ''' </summary>
    Public Sub New(ByVal cCamera As Camera)
        m_cSketcher = cCamera.m_cSketcher

        m_dHeight = cCamera.m_dHeight
        m_cColor = cCamera.m_cColor
        m_dAngle = cCamera.m_dAngle
        m_dDist = cCamera.m_dDist
        m_dRotZ = cCamera.m_dRotZ
        m_dLookAtZ = cCamera.m_dHeight
    End Sub

    ''' <summary>
    ''' No key is generated here, so Key stays Nothing until ReadFromFile sets it.
    ''' </summary>
    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Sketcher control
    ''' </summary>
    Public Property SketcherControl() As SketcherCtrl
        Get
            Return m_cSketcher
        End Get
        Set(ByVal cSketcher As SketcherCtrl)
            m_cSketcher = cSketcher
        End Set
    End Property

    ''' <summary>
    ''' Prompt per inserimento a schermo
    ''' </summary>
    Public ReadOnly Property Prompt() As String
        Get
            ' Recomputed on every read: the start prompt before the first click, the end prompt
            ' once the position is fixed.
            m_strPrompt = My.Resources.PROMPT_CAMERA_PSTART
            If m_bPositionSelected Then
                m_strPrompt = My.Resources.PROMPT_CAMERA_PEND
            End If
            Return m_strPrompt
        End Get
    End Property

    ''' <summary>
    ''' Check se oggeto selezionato
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bIsOnEdit
        End Get
        Set(ByVal bOnEdit As Boolean)
            m_bIsOnEdit = bOnEdit
        End Set
    End Property

    ''' <summary>
    ''' Punto 2D
    ''' </summary>
    Public Property Position() As Wm.Point2D
        Get
            Return m_cPT
        End Get
        Set(ByVal cPT As Wm.Point2D)
            m_cPT = cPT
        End Set
    End Property

    ''' <summary>
    ''' Punto 2D rotazione
    ''' </summary>
    Public Property LookAt() As Wm.Point2D
        Get
            Return m_cPTD
        End Get
        Set(ByVal cPTD As Wm.Point2D)
            m_cPTD = cPTD
        End Set
    End Property

    ''' <summary>
    ''' Altezza rispetto allo zero assoluto
    ''' </summary>
    Public Property Height() As Double
        Get
            Return m_dHeight
        End Get
        Set(ByVal value As Double)
            m_dHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Apertura angolasre della telecamera
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return m_dAngle
        End Get
        Set(ByVal value As Double)
            m_dAngle = value
        End Set
    End Property

    ''' <summary>
    ''' Distanza dal punto di vista
    ''' </summary>
    Public Property Distance() As Double
        Get
            Return m_dDist
        End Get
        Set(ByVal value As Double)
            m_dDist = value
        End Set
    End Property

    ''' <summary>
    ''' Rotazione fatta sul piano
    ''' </summary>
    Public Property RotationZ() As Double
        Get
            Return m_dRotZ
        End Get
        Set(ByVal value As Double)
            m_dRotZ = value
        End Set
    End Property

    ''' <summary>
    ''' Punto a cui guarda la telecamera
    ''' </summary>
    Public Property LookAtZ() As Double
        Get
            Return m_dLookAtZ
        End Get
        Set(ByVal value As Double)
            m_dLookAtZ = value
        End Set
    End Property

    ''' <summary>
    ''' Chiave che identifica univocamente la telecamera
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return m_strKey
        End Get
    End Property

    ''' <summary>
    ''' Check se oggeto selezionato
    ''' </summary>
    Public Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
        Set(ByVal value As Boolean)
            m_bIsSelected = value
            ' Selection is shown by a red fill; deselecting also drops any grabbed handle. The
            ' repaint that follows needs the sketcher attached.
            If m_bIsSelected Then
                m_cFillColor = Color.Red
            Else
                m_cFillColor = Color.White
                m_iPointSelected = -1
            End If
            m_cSketcher.Invalidate()
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Draws the icon and, during the second stage of placement, a preview of the field of view
    ''' from the position to the look-at point that follows the mouse. Any exception in the preview
    ''' is caught and ignored so painting goes on.
    ''' </summary>
    Public Sub ProcessOnPaint(ByVal g As System.Drawing.Graphics)
        DrawCamera(g)
        If m_bPositionSelected Then
            Try
                Dim cPen As New Pen(m_cColor, 2)
                Dim iPT, iPTD As Point

                iPT = m_cSketcher.ConvertModelPoint2Video(m_cPT)
                iPTD = m_cSketcher.ConvertModelPoint2Video(m_cPTD)

                Dim dDist As Double = Utils.GetPointDistance(iPT, iPTD)
                Dim dAngle2d As Double = m_dAngle / 2
                ' Example: distance 100 px and angle 60 give a half angle of 30 and dH = 100 / cos
                ' 30 ≈ 115.5, so the edges end at offsets (100, ±57.7) and the far side of the
                ' triangle lies at the look-at distance.
                Dim dH As Double = dDist / Math.Cos(dAngle2d * (Math.PI / 180))

                g.ResetTransform()

                Dim cPath As GraphicsPath = New GraphicsPath()
                ' The triangle is built pointing along +X from the camera point and only then
                ' rotated.
                cPath.AddLine(iPT.X, iPT.Y, CInt(iPT.X + (dH * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPT.Y + (dH * Math.Sin((dAngle2d * (Math.PI / 180))))))
                cPath.AddLine(CInt(iPT.X + (dH * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPT.Y + (dH * Math.Sin((dAngle2d * (Math.PI / 180))))), CInt(iPT.X + (dH * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPT.Y + (dH * Math.Sin((-dAngle2d * (Math.PI / 180))))))
                cPath.AddLine(iPT.X, iPT.Y, CInt(iPT.X + (dH * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPT.Y + (dH * Math.Sin((-dAngle2d * (Math.PI / 180))))))
                cPath.CloseFigure()

                ' The Graphics transform was just reset to identity, so this matrix holds only the
                ' rotation by the negated RotZ degrees about the camera's screen point.
                Dim cMat As Drawing2D.Matrix = g.Transform.Clone()
                cMat.RotateAt(CSng(-m_dRotZ), New PointF(iPT.X, iPT.Y), Drawing2D.MatrixOrder.Append)

                cPath.Transform(cMat)
                g.DrawPath(cPen, cPath)

                ' Alpha 128 makes the violet fill half transparent so the sketch stays visible
                ' beneath it.
                Dim cColor As Color = System.Drawing.Color.FromArgb(128, System.Drawing.Color.Violet)
                Dim cBrush As New System.Drawing.SolidBrush(cColor)
                g.FillPath(cBrush, cPath)

                cPen.Dispose()
                cPath.Dispose()
                cBrush.Dispose()
                cMat.Dispose()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Disegna la telecamera
    ''' </summary>
    ''' <param name="g">Superficie grafica</param>
    Public Sub DrawCamera(ByVal g As Graphics)
        ' Disegna icona telecamera
        Dim cPen As New Pen(m_cColor, 2)
        ' The icon is built in screen pixels on an identity transform, so its size does not change
        ' with zoom.
        Dim iPC As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
        Dim dAngle2d As Double = m_dAngle / 2

        g.ResetTransform()
        Dim cPath As GraphicsPath = New GraphicsPath()
        ' Example: with m_iDimSymbol 20 and angle 60 the arm tips sit at offsets (17, 10) and (17,
        ' -10) after CInt, and a circle of diameter 20 is centred on the camera; the whole path
        ' rotates together.
        cPath.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (m_iDimSymbol * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((dAngle2d * (Math.PI / 180))))))
        cPath.AddLine(CInt(iPC.X + (m_iDimSymbol * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + ((m_iDimSymbol / 1) * Math.Sin((dAngle2d * (Math.PI / 180))))), CInt(iPC.X + (m_iDimSymbol * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((-dAngle2d * (Math.PI / 180))))))
        cPath.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (m_iDimSymbol * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((-dAngle2d * (Math.PI / 180))))))
        cPath.AddEllipse(CInt(iPC.X - (m_iDimSymbol / 2)), CInt(iPC.Y - (m_iDimSymbol / 2)), m_iDimSymbol, m_iDimSymbol)

        Dim cMat As Drawing2D.Matrix = g.Transform.Clone()
        cMat.RotateAt(CSng(-m_dRotZ), New PointF(iPC.X, iPC.Y), Drawing2D.MatrixOrder.Append)

        cPath.Transform(cMat)
        g.DrawPath(cPen, cPath)

        ' m_cFillColor is white, or red while selected.
        Dim cBrush As New System.Drawing.SolidBrush(m_cFillColor)
        g.FillPath(cBrush, cPath)

        ' A selected camera shows blue 6-pixel handles at both points plus the field of view,
        ' built the same way as the placement preview.
        If m_bIsSelected Then
            Dim iMark As New Rectangle(iPC.X - 3, iPC.Y - 3, 6, 6)
            g.FillRectangle(Brushes.Blue, iMark)

            ' Disegna punto di orientamento
            Dim iPTD As Point = m_cSketcher.ConvertModelPoint2Video(m_cPTD)
            Dim dDist As Double = Utils.GetPointDistance(iPC, iPTD)

            iMark = New Rectangle(iPTD.X - 3, iPTD.Y - 3, 6, 6)
            g.FillRectangle(Brushes.Blue, iMark)

            ' Disegna campo visivo
            Dim dH As Double = dDist / Math.Cos(dAngle2d * (Math.PI / 180))
            Dim cPathView As GraphicsPath = New GraphicsPath()
            cPathView.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (dH * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (dH * Math.Sin((dAngle2d * (Math.PI / 180))))))
            cPathView.AddLine(CInt(iPC.X + (dH * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (dH * Math.Sin((dAngle2d * (Math.PI / 180))))), CInt(iPC.X + (dH * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (dH * Math.Sin((-dAngle2d * (Math.PI / 180))))))
            cPathView.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (dH * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (dH * Math.Sin((-dAngle2d * (Math.PI / 180))))))
            cPathView.CloseFigure()

            ' The view path reuses the icon's matrix, so icon and field of view rotate by the same
            ' angle about the same centre.
            cPathView.Transform(cMat)
            g.DrawPath(cPen, cPathView)

            Dim cColor As Color = System.Drawing.Color.FromArgb(128, System.Drawing.Color.Violet)
            Dim cBrush2 As New System.Drawing.SolidBrush(cColor)
            g.FillPath(cBrush2, cPathView)
            cBrush2.Dispose()
            cPathView.Dispose()

            cPen.Dispose()
            cPath.Dispose()

            ' During an edit the grabbed handle is drawn as a larger yellow square with a red
            ' ring.
            If m_bIsOnEdit Then
                If m_iPointSelected = 0 Then
                    iMark = New Rectangle(iPC.X - 4, iPC.Y - 4, 8, 8)
                    g.FillRectangle(Brushes.Yellow, iMark)

                    cPen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(cPen, (iPC.X - 5), (iPC.Y - 5), 10, 10)
                ElseIf m_iPointSelected = 1 Then
                    iMark = New Rectangle(iPTD.X - 4, iPTD.Y - 4, 8, 8)
                    g.FillRectangle(Brushes.Yellow, iMark)

                    cPen = New Pen(Brushes.Red, -1)
                    g.DrawEllipse(cPen, (iPTD.X - 5), (iPTD.Y - 5), 10, 10)
                End If
            End If

        End If

        cMat.Dispose()
        cPen.Dispose()
        cPath.Dispose()
        cBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Processo eventi del mouse su mouse button down
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    ''' <returns>True se gestione avvenuta, false altrimenti</returns>
    Public Function ProcessMouseButtonDown(ByVal e As MouseEventArgs) As Boolean
        ' Only a selected camera in edit mode forwards the press to the handle hit test; every
        ' path returns True, so the press always counts as handled.
        If m_bIsOnEdit Then
            ' Controllo se si clicca su un punto 
            If IsSelected Then
                ProcessMouseButtonDownOnSelection(e)
                Return True
            End If
        End If

        ' Gestione normale
        Return True
    End Function

    ''' <summary>
    ''' Opens the modal camera dialog bound to this instance; once it closes, the sketcher's
    ''' interactor is disabled and the view repainted.
    ''' </summary>
    Public Function ProcessMouseDoubleClick(ByVal e As MouseEventArgs) As Boolean
        Dim cDlg As New dlgCamera()
        cDlg.ActiveCamera = Me
        cDlg.ShowDialog()
        cDlg.Dispose()

        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' Processo eventi del mouse su mouse button up
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    ''' <returns>True se gestione avvenuta, false altrimenti</returns>
    Public Function ProcessMouseButtonUp(ByVal e As MouseEventArgs) As Boolean
        ' Controllo se annullamento operazione
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click ends an edit and returns; otherwise it cancels placement, and since
            ' the camera is then not editing and the button is not Left, the method falls through
            ' to return True.
            If m_bIsOnEdit Then
                ' Disegna entity
                m_cSketcher.Invalidate()

                ' Ho terminato di disegnare l'oggetto
                m_bIsOnEdit = False
                IsSelected = False
                m_cSketcher.DisableInteractor()
                m_cSketcher.Invalidate()
                Return True
            Else
                m_bIsOnEdit = False
                IsSelected = False
                m_bPositionSelected = False
                m_cSketcher.Invalidate()
            End If
        End If

        ' While editing, the release re-selects and re-runs the handle hit test at the release
        ' point, so releasing away from both handles ends the edit through that method.
        If m_bIsOnEdit Then
            IsSelected = True
            ProcessMouseButtonDownOnSelection(e)
            Return True
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' First left click: the position is the click converted to model coordinates and
            ' passed to the sketcher's snap logic.
            If Not m_bPositionSelected Then
                m_bPositionSelected = True
                m_cPT = m_cSketcher.ConvertVideoPoint2Model(e.Location)
                m_cSketcher.Snap.ElaboratePoint(e.Location, m_cPT)
            Else
                If m_bIsOnEdit Then

                    ' Disegna entity
                    m_cSketcher.Invalidate()

                    ' Ho terminato di disegnare l'oggetto
                    m_bIsOnEdit = False
                    m_bPositionSelected = False
                    m_bIsSelected = False
                    m_cSketcher.DisableInteractor()

                    Return True
                End If

                ' Second left click: a copy is added to the sketcher list while this instance
                ' returns to the first stage, ready to place the next camera. Example: position
                ' (0,0) and look-at (300,400) give Distance 500.
                Dim cCam As New Camera(Me)
                cCam.m_strKey = Utils.GenerateUniqueString()
                cCam.Distance = Utils.GetPointDistance(m_cPTD, m_cPT)
                cCam.RotationZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
                cCam.m_cPT = m_cPT
                cCam.m_cPTD = m_cPTD

                m_cSketcher.CamerasList.Add(cCam)
                m_cSketcher.Invalidate()

                m_bPositionSelected = False

            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Processo eventi del mouse su mouse move
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    ''' <returns>True se gestione avvenuta, false altrimenti</returns>
    Public Function ProcessMouseMove(ByVal e As MouseEventArgs) As Boolean
        Dim bInSnap As Boolean
        Dim cPTSnapped As Wm.Point2D

        ' Gestione normale
        If m_bIsSelected Then
            Return True
        Else
            cPTSnapped = m_cSketcher.ConvertVideoPoint2Model(e.Location)
            bInSnap = m_cSketcher.Snap.ElaboratePoint(e.Location, cPTSnapped)

            If m_bPositionSelected Then
                m_cPTD = cPTSnapped
                m_dRotZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
            Else
                m_cPT = cPTSnapped
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Processo eventi del mouse wheel
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    ''' <returns>True se gestione avvenuta, false altrimenti</returns>
    Public Function ProcessMouseWheel(ByVal e As MouseEventArgs) As Boolean

        ' The wheel is never handled; the method always reports False.
        Return False
    End Function

    ''' <summary>
    ''' Processo eventi della tastiera 
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    ''' <returns>True se gestito, false altrimenti</returns>
    Public Function ProcessKeyPress(ByVal e As KeyPressEventArgs) As Boolean
        ' Controlla ESC : esce dal comando corrente
        If e.KeyChar = Chr(Keys.Escape) Then
            ' Cancella disegno in corso
            m_cSketcher.Invalidate()

            ' Escape returns placement to the first stage, where mouse moves drive the position
            ' again.
            m_bPositionSelected = False

            m_cSketcher.Invalidate()
            Return True
        End If

        ' Every other key reports not handled.
        Select Case System.Char.ToLower(e.KeyChar)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Gestione evento mouse button down sui punti selezionati 
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    Public Function ProcessMouseButtonDownOnSelection(ByVal e As MouseEventArgs) As Boolean
        ' Resetta
        m_iPointSelected = -1
        ' The nearer handle wins and must be under 30 px. Example: 10 px from the position and 40
        ' from the look-at selects 0; 35 px from both goes to the look-at branch and, not being
        ' under 30, grabs nothing.
        If m_bIsSelected Then
            ' Controlla se il punto cliccato è il punto di partenza o quello di arrivo
            Dim iPC As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
            Dim iPD As Point = m_cSketcher.ConvertModelPoint2Video(m_cPTD)

            Dim iDistC As Integer = Utils.GetPointDistance(iPC, e.Location)
            Dim iDistD As Integer = Utils.GetPointDistance(iPD, e.Location)

            If iDistC < iDistD Then
                If iDistC < 30 Then

                    m_iPointSelected = 0
                    ' m_bPositionSelected is set to match the handle, false for the position and
                    ' true for the look-at point, which decides whether ProcessOnPaint draws its
                    ' preview.
                    m_bPositionSelected = False
                End If
            Else
                If iDistD < 30 Then

                    m_iPointSelected = 1
                    m_bPositionSelected = True
                End If
            End If

            If (m_iPointSelected >= 0) Then
                m_bIsOnEdit = True
                m_cSketcher.Invalidate()
            Else
                ' A click away from both handles ends the edit, deselects the camera and disables
                ' the sketcher's interactor.
                m_cSketcher.Invalidate()

                ' Ho terminato di disegnare l'oggetto
                m_bIsOnEdit = False
                IsSelected = False
                m_bPositionSelected = False
                m_cSketcher.DisableInteractor()
                m_cSketcher.Invalidate()
                m_bPositionSelected = False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Gestione evento mouse move sui punti selezionati 
    ''' </summary>
    ''' <param name="e">Parametri evento</param>
    Public Function ProcessMouseMoveOnSelection(ByVal e As MouseEventArgs) As Boolean
        Dim bInSnap As Boolean = False
        ' Moves the grabbed handle to the plain converted point, without snapping, and recomputes
        ' RotZ from both points; with no handle grabbed only the rotation is recomputed. Returns
        ' True only while selected.
        If m_bIsSelected Then
            Dim cPTSnapped As Wm.Point2D
            cPTSnapped = m_cSketcher.ConvertVideoPoint2Model(e.Location)

            If m_iPointSelected = 0 Then
                m_cPT = cPTSnapped
            ElseIf m_iPointSelected = 1 Then
                m_cPTD = cPTSnapped
            End If

            m_dRotZ = Utils.GetAngleBetweenTwoPoints(m_cPT, m_cPTD)
            m_cSketcher.Invalidate()
            bInSnap = True
        Else
        End If
        Return bInSnap
    End Function

    ''' <summary>
    ''' Attivazione commando
    ''' </summary>
    Public Sub ActivateInteractor(ByVal cSketch As SketcherCtrl)
        ' Attaches the sketcher; a deserialized camera needs this before any drawing or mouse
        ' handling.
        m_cSketcher = cSketch
    End Sub

    ''' <summary>
    ''' Disattivazione oggetto
    ''' </summary>
    Public Sub DisableInteractor()
    End Sub

    ''' <summary>
    ''' Verifica la vicinanza al punto
    ''' </summary>
    ''' <param name="dPoint">Punto da verificare</param>
    Public Function IsElementCloseToPoint(ByVal dPoint As Point) As Boolean
        ' Rebuilds the icon outline at its current screen position and widens it with a 20-pixel
        ' pen, so points within about 10 px of an edge hit; the point is then tested against the
        ' widened path.
        Dim cPen As New Pen(System.Drawing.Color.Black, 20)
        Dim cPath As New GraphicsPath
        cPath.Transform(m_cSketcher.Transform)

        Dim iPC As Point = m_cSketcher.ConvertModelPoint2Video(m_cPT)
        Dim dAngle2d As Double = m_dAngle / 2

        Dim cPathTmp As New GraphicsPath()
        cPath.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (m_iDimSymbol * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((dAngle2d * (Math.PI / 180))))))
        cPath.AddLine(CInt(iPC.X + (m_iDimSymbol * Math.Cos((dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + ((m_iDimSymbol / 1) * Math.Sin((dAngle2d * (Math.PI / 180))))), CInt(iPC.X + (m_iDimSymbol * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((-dAngle2d * (Math.PI / 180))))))
        cPath.AddLine(iPC.X, iPC.Y, CInt(iPC.X + (m_iDimSymbol * Math.Cos((-dAngle2d * (Math.PI / 180))))), CInt(iPC.Y + (m_iDimSymbol * Math.Sin((-dAngle2d * (Math.PI / 180))))))
        cPath.AddEllipse(CInt(iPC.X - (m_iDimSymbol / 2)), CInt(iPC.Y - (m_iDimSymbol / 2)), m_iDimSymbol, m_iDimSymbol)

        cPath.Widen(cPen)
        cPen.Dispose()

        Dim bIsInside As Boolean
        If cPath.IsVisible(dPoint) Then
            bIsInside = True
        Else
            bIsInside = False
        End If

        cPath.Dispose()
        cPathTmp.Dispose()

        Return bIsInside
    End Function

    ''' <summary>
    ''' Keeps the current distance, rounded to a whole number, and puts the look-at point on that
    ''' circle around the position at dZRot degrees. Example: position (10,20), distance 100, angle
    ''' 90 gives a look-at point of about (10,120).
    ''' </summary>
    Public Sub SetZRotation(ByVal dZRot As Integer)
        Dim iDist As Integer = Utils.GetPointDistance(m_cPT, m_cPTD)
        m_cPTD.X = m_cPT.X + (iDist * Math.Cos(dZRot * (Math.PI / 180)))
        m_cPTD.Y = m_cPT.Y + (iDist * Math.Sin(dZRot * (Math.PI / 180)))
        m_dRotZ = dZRot
    End Sub

    ''' <summary>
    ''' Salvataggio su file
    ''' </summary>
    ''' <param name="cStreamWriter">Stream di scrittura</param>
    Public Function SaveToFile(ByVal cStreamWriter As System.IO.StreamWriter) As Boolean
        ' Writes nine lines in a fixed order ending with "#"; commas become dots so numbers
        ' written under a comma-decimal culture still parse with Val in ReadFromFile. Any write
        ' exception returns False.
        Try
            cStreamWriter.WriteLine("Height =" & m_dHeight.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("Angle =" & m_dAngle.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("Distance =" & m_dDist.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("RotationZ =" & m_dRotZ.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("LookAtZ =" & m_dLookAtZ.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("PTO =" & m_cPT.X.ToString().Replace(",", ".") & " ; " & m_cPT.Y.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("PTD =" & m_cPTD.X.ToString().Replace(",", ".") & " ; " & m_cPTD.Y.ToString().Replace(",", "."))
            cStreamWriter.WriteLine("Key =" & m_strKey)
            cStreamWriter.WriteLine("#")

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lettura elemento da file
    ''' </summary>
    ''' <param name="cStreamReader">Stream di lettura</param>
    Public Function ReadFromFile(ByVal cStreamReader As System.IO.StreamReader) As Boolean
        ' Reads lines in exactly the order SaveToFile writes them, strips each prefix and parses
        ' the rest with Val, which uses a dot decimal whatever the culture and yields 0 for
        ' unparsable text. Example: "PTO =3.5 ; 7" splits on the semicolon into 3.5 and 7.
        Dim strRead As String = ""
        Dim strArr() As String
        Try
            strRead = cStreamReader.ReadLine
            m_dHeight = Val(strRead.Replace("Height =", ""))
            strRead = cStreamReader.ReadLine
            m_dAngle = Val(strRead.Replace("Angle =", ""))
            strRead = cStreamReader.ReadLine
            m_dDist = Val(strRead.Replace("Distance =", ""))
            strRead = cStreamReader.ReadLine
            m_dRotZ = Val(strRead.Replace("RotationZ =", ""))
            strRead = cStreamReader.ReadLine
            m_dLookAtZ = Val(strRead.Replace("LookAtZ =", ""))
            strRead = cStreamReader.ReadLine
            strRead = strRead.Replace("PTO =", "")
            strArr = strRead.Split(";"c)
            m_cPT.X = Val(strArr(0))
            m_cPT.Y = Val(strArr(1))

            strRead = cStreamReader.ReadLine
            strRead = strRead.Replace("PTD =", "")
            strArr = strRead.Split(";"c)
            m_cPTD.X = Val(strArr(0))
            m_cPTD.Y = Val(strArr(1))
            strRead = cStreamReader.ReadLine
            m_strKey = strRead.Replace("Key =", "")

            ' Consumes the "#" terminator so the reader stands at the start of the next record.
            strRead = cStreamReader.ReadLine
            Return True

        Catch ex As Exception
            ' A failure such as a Nothing line at end of stream breaks into an attached debugger
            ' and returns False; fields read before it keep their new values.
            If Debugger.IsAttached Then Debugger.Break()
            Return False
        End Try
    End Function


#End Region
End Class

''' <summary>
''' Plain settings holder for a floor: texture, reflection percentage, active flag, thickness and 3D
''' bounds, with no logic of its own.
''' </summary>
Public Class Floor

#Region "Variables"

    Private m_strTexture As String
    Private m_iReflection As Integer
    Private m_iActive As Boolean
    ''' <summary>
    ''' Thickness is 20 until set.
    ''' </summary>
    Private m_dThickness As Double = 20
    Private m_cBounds As Wm.Bounds3D

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Texture grafica da applicare
    ''' </summary>
    Public Property Texture() As String
        Get
            Return m_strTexture
        End Get
        Set(ByVal value As String)
            m_strTexture = value
        End Set
    End Property

    ''' <summary>
    ''' Percentuale di riflessione
    ''' </summary>
    Public Property Reflection() As Integer
        Get
            Return m_iReflection
        End Get
        Set(ByVal value As Integer)
            m_iReflection = value
        End Set
    End Property

    ''' <summary>
    ''' Check se il pavimento è attivo
    ''' </summary>
    Public Property IsActive() As Boolean
        Get
            Return m_iActive
        End Get
        Set(ByVal value As Boolean)
            m_iActive = value
        End Set
    End Property

    ''' <summary>
    ''' Spessore del pavimento
    ''' </summary>
    Public Property Thickness() As Double
        Get
            Return m_dThickness
        End Get
        Set(ByVal dThickness As Double)
            m_dThickness = dThickness
        End Set
    End Property

    ''' <summary>
    ''' Bounds dell'oggetto
    ''' </summary>
    Public Property Bounds() As Wm.Bounds3D
        Get
            Return m_cBounds
        End Get
        Set(ByVal cBounds As Wm.Bounds3D)
            m_cBounds = cBounds
        End Set
    End Property

#End Region


End Class



''' <summary>
''' Oggetto griglia grafica
''' </summary>
Public Class Grid

#Region "Variables"

    ''' <summary>
    ''' Supplies the model-to-screen transform that Draw applies and measures.
    ''' </summary>
    Private m_cSketcher As SketcherCtrl
    Private m_cGrapics As Graphics
    Private m_cSpacing As SizeF
    Private m_bEnabled As Boolean
    ''' <summary>
    ''' Minimum on-screen spacing in pixels; below it the grid is not drawn.
    ''' </summary>
    Private m_iMinSize As Integer
    Private m_iType As eGridStyle
    Private m_cColor As Color

#End Region

#Region "Properties"

    ''' <summary>
    ''' Check sulla visibilita della griglia grafica
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal value As Boolean)
            m_bEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Parametri grafici
    ''' </summary>
    Public Property GridSpacing() As SizeF
        Get
            Return m_cSpacing
        End Get
        Set(ByVal value As SizeF)
            m_cSpacing = value
        End Set
    End Property


    ''' <summary>
    ''' Tipo di griglia
    ''' </summary>
    Public Property GridStyle() As eGridStyle
        Get
            Return m_iType
        End Get
        Set(ByVal iType As eGridStyle)
            m_iType = iType
        End Set
    End Property

    ''' <summary>
    ''' Visibilita della griglia
    ''' </summary>
    Public Property GridMinSize() As Integer
        Get
            Return m_iMinSize
        End Get
        Set(ByVal value As Integer)
            m_iMinSize = value
        End Set
    End Property

    ''' <summary>
    ''' Colore della griglia
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_cColor
        End Get
        Set(ByVal value As Color)
            m_cColor = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Disegna la griglia
    ''' </summary>
    ''' <param name="g">Superficie grafica</param>
    Public Sub Draw(ByVal g As Graphics)


        If Not m_bEnabled Then
            Exit Sub
        End If

        ' With the sketcher transform on the Graphics, grid coordinates, spacing and clip bounds
        ' are all in model units.
        g.Transform = m_cSketcher.Transform
        Dim iOX, iOY As Point
        Dim dX1 As Double = m_cSpacing.Width
        Dim dY1 As Double = m_cSpacing.Height
        Dim dXS As Double = dX1
        Dim dYS As Double = dY1
        iOX = New Point(0, 0)
        iOY = New Point(dX1, dY1)


        ' One cell diagonal is mapped to screen to measure the on-screen spacing. Example: spacing
        ' 10 at scale 0.5 gives 5 px, so with a minimum of 8 the grid is skipped; either axis too
        ' small is enough.
        Dim cMatrix As Matrix = m_cSketcher.Transform.Clone()
        iOX = Utils.TransformPoint(cMatrix, iOX)
        iOY = Utils.TransformPoint(cMatrix, iOY)

        If Math.Abs(iOY.X - iOX.X) < m_iMinSize Or Math.Abs(iOY.Y - iOX.Y) < m_iMinSize Then
            cMatrix.Dispose()
            Exit Sub
        End If
        cMatrix.Dispose()

        ' ClipBounds is reported in world coordinates once the transform is set, so these two
        ' points are opposite corners of the visible model area.
        Dim iBL As PointF = g.ClipBounds.Location
        Dim iTR As PointF
        iTR.X = g.ClipBounds.Location.X + g.ClipBounds.Width
        iTR.Y = g.ClipBounds.Location.Y + g.ClipBounds.Height

        ' Starts are rounded to a multiple of the spacing so lines stay aligned to the model
        ' origin whatever the scroll. Example: spacing 50 and left edge -123 give Round(-2.46) =
        ' -2, so the first vertical is at -100. dY0 holds the right edge X and dXt the bottom edge
        ' Y.
        Dim dX0 As Double = Math.Round(iBL.X / dX1) * dX1
        Dim dXt As Double = g.ClipBounds.Height + g.ClipBounds.Y
        Dim dY0 As Double = iTR.X
        Dim dYt As Double = Math.Round(iBL.Y / dY1) * dY1

        ' Dots mode draws a small 2-unit cross at each intersection; both loop ends are inclusive.
        If m_iType = eGridStyle.Dots Then
            Dim cPen As New Pen(m_cColor, -1)
            For i As Single = dX0 To dY0 Step dXS
                For j As Single = dYt To dXt Step dYS
                    Dim iP1 As Point = New Point(i - 1, j)
                    Dim iP2 As Point = New Point(i + 1, j)
                    g.DrawLine(cPen, iP1, iP2)
                    iP1 = New Point(i, j - 1)
                    iP2 = New Point(i, j + 1)
                    g.DrawLine(cPen, iP1, iP2)
                Next
            Next
            cPen.Dispose()
        ElseIf m_iType = eGridStyle.Lines Then
            ' Lines mode draws full-height verticals from the first aligned X up to, but not
            ' including, the right edge, then full-width horizontals the same way.
            Dim cPen As New Pen(m_cColor, -1)
            ' Disegna linee verticali
            Dim dX As Double = dX0
            While dX < dY0
                Dim iP1 As Point = New Point(dX, iBL.Y)
                Dim iP2 As Point = New Point(dX, iTR.Y)
                g.DrawLine(cPen, iP1, iP2)
                dX = dX + dX1
            End While

            ' Disegna linee orizzontali
            Dim dY As Double = dYt
            While dY < dXt
                Dim iP1 As Point = New Point(iBL.X, dY)
                Dim iP2 As Point = New Point(iTR.X, dY)
                g.DrawLine(cPen, iP1, iP2)
                dY = dY + dY1
            End While

            cPen.Dispose()
        End If

    End Sub

#End Region
End Class
