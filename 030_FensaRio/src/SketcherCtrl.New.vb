Imports WW.Cad.Drawing.GDI

''' <summary>The control's start: an empty drawing, its GDI drawables, the element lists and the sketch tools.</summary>
Partial Public Class SketcherCtrl

    Public Sub New()
        InitializeComponent()
        m_cModel = New WW.Cad.Model.DxfModel
        m_cModelTransform = WW.Math.Matrix4D.Identity
        m_cTransform = New Drawing2D.Matrix()
        m_cGDIGraphics3D = New GDIGraphics3D(WW.Cad.Drawing.GraphicsConfig.WhiteBackgroundCorrectForBackColor)
        m_cWallsArray = New ArrayList
        m_cPolysArray = New ArrayList
        m_cWinDoorsArray = New ArrayList
        m_cCamerasArray = New ArrayList
        m_cLightsArray = New ArrayList
        m_cSnap = New Snap(Me)
        m_cSelector = New Selector(Me)
        m_cWinZoom = New WinZoom(Me)
        m_dZoomFactor = 1.0
    End Sub
End Class
