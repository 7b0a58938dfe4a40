Imports WW.Math

''' <summary>
''' A closed polygon drawn in the sketch (a floor or raised area): its straight segments, base
''' height (ZPosition), height and finish. As an interactor, each left click adds a corner; a
''' click on the first corner or a double-click closes the outline and adds it to the sketch.
''' </summary>
Public Class Polyline

    Private m_cSketcher As SketcherCtrl
    Private ReadOnly m_cElements As New List(Of PolyElement)
    Private m_bOnDrawing As Boolean
    Private m_cLastMouse As Point2D
    Private m_iDragIndex As Integer = -1

    Public Property Key As String = Utils.GenerateUniqueString
    Public Property Height As Double
    Public Property ZPosition As Double
    Public Property Texture As String = ""
    Public Property Reflection As Integer
    Public Property IsSelected As Boolean

    Public ReadOnly Property Elements As List(Of PolyElement)
        Get
            Return m_cElements
        End Get
    End Property

    Public ReadOnly Property Prompt As String
        Get
            Return If(m_bOnDrawing, "Next corner (click the first corner or double-click to close)", "First corner of the polygon")
        End Get
    End Property

    Public Sub New(ByVal dHeight As Double)
        Height = dHeight
    End Sub

    Public Sub New(ByVal cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    Public Sub ActivateInteractor(ByVal cSketch As SketcherCtrl)
        m_cSketcher = cSketch
    End Sub

    Public Sub DisableInteractor()
        m_bOnDrawing = False
    End Sub

    ''' <summary>The outline in screen points, corner by corner.</summary>
    Private Function VideoPoints() As Point()
        Return m_cElements.Select(Function(el) m_cSketcher.ConvertModelPoint2Video(el.PStart)).ToArray()
    End Function

    Public Sub DrawPoly(ByVal g As Graphics)
        If m_cElements.Count < 2 Then Return
        Dim pts = VideoPoints()
        Using cBrush As New SolidBrush(Color.FromArgb(96, Color.Gray)), cPen As New Pen(If(IsSelected, Color.Blue, Color.Black))
            g.FillPolygon(cBrush, pts)
            g.DrawPolygon(cPen, pts)
        End Using
        If IsSelected Then
            For Each p In pts
                g.FillRectangle(Brushes.Blue, p.X - 4, p.Y - 4, 8, 8)
            Next
        End If
    End Sub

    ''' <summary>While drawing: the open chain so far and a rubber line to the cursor.</summary>
    Public Sub ProcessOnPaint(ByVal g As Graphics)
        If Not m_bOnDrawing OrElse m_cElements.Count = 0 Then Return
        Dim pts = VideoPoints().ToList()
        pts.Add(m_cSketcher.ConvertModelPoint2Video(m_cLastMouse))
        g.DrawLines(Pens.Green, pts.ToArray())
    End Sub

    ''' <summary>True when the point lies inside the outline or within 5 pixels of it.</summary>
    Public Function IsElementCloseToPoint(ByVal dPoint As Point) As Boolean
        If m_cElements.Count < 3 Then Return False
        Using cPath As New Drawing2D.GraphicsPath, cPen As New Pen(Color.Black, 10)
            cPath.AddPolygon(VideoPoints())
            Return cPath.IsVisible(dPoint) OrElse cPath.IsOutlineVisible(dPoint, cPen)
        End Using
    End Function

    ''' <summary>The point of the outline nearest to the screen point, in model units; iIdxElement is its element.</summary>
    Public Function GetClosedPoint(ByVal cPoint As Point, ByRef iIdxElement As Integer) As Point2D
        Dim cModel As Point2D = m_cSketcher.ConvertVideoPoint2Model(cPoint)
        Dim dBest As Double = Double.MaxValue
        For i As Integer = 0 To m_cElements.Count - 1
            Dim cP As Point2D = New WW.Math.Geometry.Segment2D(m_cElements(i).PStart, m_cElements(i).PEnd).GetClosestPoint(cModel)
            Dim d As Double = (cP - cModel).GetLength()
            If d < dBest Then dBest = d : iIdxElement = i : GetClosedPoint = cP
        Next
    End Function

    Private Shared Function IsNear(ByVal a As Point, ByVal b As Point) As Boolean
        Return Math.Abs(a.X - b.X) <= 5 AndAlso Math.Abs(a.Y - b.Y) <= 5
    End Function

    Private Sub AddCorner(ByVal cPt As Point2D)
        If m_cElements.Count > 0 Then m_cElements(m_cElements.Count - 1).PEnd = cPt
        m_cElements.Add(New PolyElement With {.PStart = cPt, .PEnd = cPt})
    End Sub

    ''' <summary>Closes the outline back to the first corner and adds it to the sketch.</summary>
    Private Sub CloseOutline()
        m_bOnDrawing = False
        If m_cElements.Count < 3 Then m_cElements.Clear() : Return
        m_cElements(m_cElements.Count - 1).PEnd = m_cElements(0).PStart
        m_cSketcher.PolyList.Add(Me)
        m_cSketcher.DisableInteractor()
        m_cSketcher.Invalidate()
    End Sub

    Public Function ProcessMouseButtonDown(ByVal e As MouseEventArgs) As Boolean
        Return False
    End Function

    Public Function ProcessMouseButtonUp(ByVal e As MouseEventArgs) As Boolean
        If e.Button <> MouseButtons.Left Then Return False
        Dim cPt As Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        m_cSketcher.Snap.ElaboratePoint(e.Location, cPt)
        If m_bOnDrawing AndAlso m_cElements.Count >= 3 AndAlso IsNear(m_cSketcher.ConvertModelPoint2Video(m_cElements(0).PStart), e.Location) Then
            CloseOutline()
        Else
            AddCorner(cPt)
            m_bOnDrawing = True
        End If
        m_cSketcher.Invalidate()
        Return True
    End Function

    Public Function ProcessMouseMove(ByVal e As MouseEventArgs) As Boolean
        m_cLastMouse = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        If m_bOnDrawing Then m_cSketcher.Invalidate()
        Return m_bOnDrawing
    End Function

    Public Function ProcessMouseWheel(ByVal e As MouseEventArgs) As Boolean
        Return False
    End Function

    ''' <summary>While drawing, a double-click closes the outline; on a finished one it selects it.</summary>
    Public Function ProcessMouseDoubleClick(ByVal e As MouseEventArgs) As Boolean
        If m_bOnDrawing Then CloseOutline() Else IsSelected = True
        Return True
    End Function

    ''' <summary>Escape ends the drawing without adding the outline.</summary>
    Public Function ProcessKeyPress(ByVal e As KeyPressEventArgs) As Boolean
        If e.KeyChar <> ChrW(Keys.Escape) Then Return False
        m_bOnDrawing = False : m_cElements.Clear()
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>On a selected outline a press near a corner grabs it (dragged by the mouse moves).</summary>
    Public Function ProcessMouseButtonDownOnSelection(ByVal e As MouseEventArgs) As Boolean
        m_iDragIndex = -1
        Dim pts = VideoPoints()
        For i As Integer = 0 To pts.Length - 1
            If IsNear(pts(i), e.Location) Then m_iDragIndex = i
        Next
        Return m_iDragIndex >= 0
    End Function

    Public Function ProcessMouseMoveOnSelection(ByVal e As MouseEventArgs) As Boolean
        If m_iDragIndex < 0 OrElse e.Button <> MouseButtons.Left Then Return False
        Dim cPt As Point2D = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        m_cElements(m_iDragIndex).PStart = cPt
        m_cElements((m_iDragIndex + m_cElements.Count - 1) Mod m_cElements.Count).PEnd = cPt
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>Delete removes the selected outline from the sketch.</summary>
    Public Function ProcessKeyDownOnSelection(ByVal e As KeyEventArgs) As Boolean
        If e.KeyCode <> Keys.Delete Then Return False
        m_cSketcher.PolyList.Remove(Me)
        m_cSketcher.Invalidate()
        Return True
    End Function

    ''' <summary>Writes the fields and one "Element =" line per segment, ended by "#", as Wall does.</summary>
    Public Function SaveToFile(ByVal cStreamWriter As IO.StreamWriter) As Boolean
        Try
            cStreamWriter.WriteLine("Key =" + Key)
            cStreamWriter.WriteLine("Height =" + Height.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("ZPosition =" + ZPosition.ToString.Replace(",", "."))
            cStreamWriter.WriteLine("Texture =" + Texture + " ; " & Reflection)
            cStreamWriter.WriteLine("Elements =" & m_cElements.Count)
            For Each el In m_cElements
                cStreamWriter.WriteLine(String.Join(" ; ", {el.PStart.X, el.PStart.Y, el.PEnd.X, el.PEnd.Y, el.EllipticalRatio, el.PThird.X, el.PThird.Y}.Select(Function(d) d.ToString.Replace(",", "."))))
            Next
            cStreamWriter.WriteLine("#")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Reads what SaveToFile writes, in the same order.</summary>
    Public Function ReadFromFile(ByVal cStreamReader As IO.StreamReader) As Boolean
        Try
            Key = cStreamReader.ReadLine().Replace("Key =", "")
            Height = Val(cStreamReader.ReadLine().Replace("Height =", ""))
            ZPosition = Val(cStreamReader.ReadLine().Replace("ZPosition =", ""))
            Dim f() As String = cStreamReader.ReadLine().Replace("Texture =", "").Split(";"c)
            Texture = f(0).Trim() : Reflection = CInt(Val(f(1)))
            Dim n As Integer = CInt(Val(cStreamReader.ReadLine().Replace("Elements =", "")))
            m_cElements.Clear()
            For i As Integer = 1 To n
                Dim v = cStreamReader.ReadLine().Split(";"c).Select(Function(s) Val(s)).ToArray()
                m_cElements.Add(New PolyElement With {.PStart = New Point2D(v(0), v(1)), .PEnd = New Point2D(v(2), v(3)), .EllipticalRatio = v(4), .PThird = New Point2D(v(5), v(6))})
            Next
            cStreamReader.ReadLine()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
