''' <summary>
''' The release that ends a zoom-window drag (WinZoom.vb has the press, move and paint; 014 links both
''' files). Corner1/Corner2 are the rectangle's screen corners, Corner1 the lower.
''' </summary>
Partial Class WinZoom

    ''' <summary>Ends the drag and the window zoom; True when a rectangle was drawn.</summary>
    Public Function ProcessMouseButtonUp(e As MouseEventArgs) As Boolean
        If Not m_bOnDrawing Then Return False
        m_bOnDrawing = False
        m_bIsActive = False
        m_cP1 = m_cSketcher.ConvertVideoPoint2Model(e.Location)
        Dim p0 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP0)
        Dim p1 As Point = m_cSketcher.ConvertModelPoint2Video(m_cP1)
        m_corner1 = New WW.Math.Point2D(Math.Min(p0.X, p1.X), Math.Min(p0.Y, p1.Y))
        m_corner2 = New WW.Math.Point2D(Math.Max(p0.X, p1.X), Math.Max(p0.Y, p1.Y))
        m_dWidth = m_corner2.X - m_corner1.X
        m_dHeight = m_corner2.Y - m_corner1.Y
        Return True
    End Function

End Class
