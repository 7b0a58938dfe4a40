''' <summary>
''' Draws a dotted rubber-band rectangle over a SketcherCtrl while the user drags the mouse. A
''' mouse-down fixes the anchor corner, and each later mouse-move moves the opposite corner. Both
''' corners are stored in model coordinates and converted back to screen points on every paint.
''' ProcessOnPaint draws only when the tool is active, a drag has begun, and the two corners differ.
''' </summary>
Public Class WinZoom

#Region " Initialization "

    Private m_cSketcher As SketcherCtrl
    Public Sub New(cSketcher As SketcherCtrl)

        m_cSketcher = cSketcher

    End Sub

#End Region


#Region " Properties "

    ''' <summary>
    ''' m_cP0 is the anchor set on mouse-down and m_cP1 follows the pointer; both are in model
    ''' units, so each paint converts them to screen points again.
    ''' </summary>
    Private m_cP0 As WW.Math.Point2D
    Private m_cP1 As WW.Math.Point2D

    Private m_bIsActive As Boolean
    Public Property IsActive As Boolean
        Get
            Return m_bIsActive
        End Get
        Set(value As Boolean)
            m_bIsActive = value
        End Set
    End Property

    ''' <summary>
    ''' Set by ProcessMouseButtonDown; ProcessMouseMove and ProcessOnPaint both do nothing until it
    ''' is True.
    ''' </summary>
    Private m_bOnDrawing As Boolean

    Private m_dWidth As Double
    Public ReadOnly Property Width As Double
        Get
            Return m_dWidth
        End Get
    End Property

    Private m_dHeight As Double
    Public ReadOnly Property Height As Double
        Get
            Return m_dHeight
        End Get
    End Property

    Public ReadOnly Property Origin As Point
        Get
            Return m_cSketcher.ConvertModelPoint2Video(m_cP0)
        End Get
    End Property

    Private m_corner1 As WW.Math.Point2D
    Public ReadOnly Property Corner1 As WW.Math.Point2D
        Get
            Return m_corner1
        End Get
    End Property

    Private m_corner2 As WW.Math.Point2D
    Public ReadOnly Property Corner2 As WW.Math.Point2D
        Get
            Return m_corner2
        End Get
    End Property

#End Region

#Region " Drawing "

    Public Sub ProcessOnPaint(g As Graphics)

        If Not m_bIsActive Then
            Exit Sub
        End If
        If Not m_bOnDrawing Then
            Exit Sub
        End If
        ' A click without movement leaves both corners equal, because mouse-down copies P0 into
        ' P1, so nothing is drawn.
        If m_cP0 = m_cP1 Then
            Exit Sub
        End If
        Draw(g)

    End Sub

    Private Sub Draw(g As Graphics)

        Dim cPen As New Pen(Brushes.MidnightBlue, -1)
        ' The pen is created and disposed on every paint, so no GDI object outlives the call.
        cPen.DashStyle = Drawing2D.DashStyle.Dot

        Dim p0 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP0)
        Dim p1 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)

        ' The four segments run p0 → (p1.X, p0.Y) → p1 → (p0.X, p1.Y) → p0, which closes the
        ' rectangle in whichever direction the drag went.
        g.DrawLine(cPen, p0.X, p0.Y, p1.X, p0.Y)
        g.DrawLine(cPen, p1.X, p0.Y, p1.X, p1.Y)
        g.DrawLine(cPen, p1.X, p1.Y, p0.X, p1.Y)
        g.DrawLine(cPen, p0.X, p1.Y, p0.X, p0.Y)

        cPen.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Both corners start at the click point. The method always reports the event as handled.
    ''' </summary>
    Public Function ProcessMouseButtonDown(e As MouseEventArgs) As Boolean

        m_cP0 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        m_cP1 = m_cP0
        m_bOnDrawing = True
        Return True

    End Function

    Public Function ProcessMouseMove(e As MouseEventArgs) As Boolean

        ' Moves only the second corner, and only after a mouse-down; the result is True either
        ' way.
        If m_bOnDrawing Then
            m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        Else

        End If
        Return True

    End Function

End Class
