' CAD host stand-in: the scene's one view pane and its camera (in metres). The pane fits the scene's extents, maps
' pane pixels to model points (metres), and exports a plain picture of the scene (its shape names) as an image file.
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    ''' <summary>The scene's camera: keeps what is written.</summary>
    Public Class Camera
        Implements IZCamera
        Public Property Position As Object = New Double() {1000, -1000, 1000} Implements IZCamera.Position
        Public Property CenterOfInterest As Object = New Double() {0, 0, 0} Implements IZCamera.CenterOfInterest
        Public Property Up As Object = New Double() {0, 0, 1} Implements IZCamera.Up
        Public Property FieldOfView As Double = 45 Implements IZCamera.FieldOfView
        Public Property Perspective As Boolean Implements IZCamera.Perspective
        ''' <summary>EyeCameraProjectionTypes value.</summary>
        Public Property CameraType As Integer
        Public Property Scale As Double = 1
        Public Sub SetPosition(x As Double, y As Double, z As Double)
            Position = New Double() {x, y, z}
        End Sub
        Public Sub SetLookAtPoint(x As Double, y As Double, z As Double)
            CenterOfInterest = New Double() {x, y, z}
        End Sub
        Public Sub SetUpDirection(x As Double, y As Double, z As Double)
            Up = New Double() {x, y, z}
        End Sub
    End Class

    ''' <summary>The scene's view pane (also its camera and window manager, and its renderer).</summary>
    Public Class Pane
        Implements IZCameraMgr, IZWindowMgr
        Private ReadOnly m_doc As SceneDoc
        Public ReadOnly Property Camera As New Camera()
        Public Property Width As Integer = 400
        Public Property Height As Integer = 300
        Private m_c(2), m_r(2), m_u(2) As Double, m_s As Double = 1

        Public Sub New(doc As SceneDoc)
            m_doc = doc
        End Sub
        Public ReadOnly Property ActiveCamera As IZCamera Implements IZCameraMgr.ActiveCamera
            Get
                Return Camera
            End Get
        End Property
        Public ReadOnly Property ActivePane As Object Implements IZWindowMgr.ActivePane
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As IZWindow Implements IZWindowMgr.ActiveWindow
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Render As Pane
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Fits the view to the scene: looks along the camera, centred on the scene's extents (mm, the view in metres).</summary>
        Public Sub FitGeometry()
            Dim p = CType(Camera.Position, Double()), t = CType(Camera.CenterOfInterest, Double()), up = CType(Camera.Up, Double())
            Dim d = Unit({t(0) - p(0), t(1) - p(1), t(2) - p(2)})
            Dim k = up(0) * d(0) + up(1) * d(1) + up(2) * d(2)
            m_u = Unit({up(0) - k * d(0), up(1) - k * d(1), up(2) - k * d(2)})
            m_r = {d(1) * m_u(2) - d(2) * m_u(1), d(2) * m_u(0) - d(0) * m_u(2), d(0) * m_u(1) - d(1) * m_u(0)}
            Dim mn = {Double.MaxValue, Double.MaxValue, Double.MaxValue}, mx = {Double.MinValue, Double.MinValue, Double.MinValue}
            Dim rmin = Double.MaxValue, rmax = Double.MinValue, umin = Double.MaxValue, umax = Double.MinValue
            For Each e In m_doc.Root.Children
                Dim b = e.Extents().Select(Function(v) v / 1000).ToArray()
                For Each cx In {b(0), b(3)}
                    For Each cy In {b(1), b(4)}
                        For Each cz In {b(2), b(5)}
                            Dim pr = cx * m_r(0) + cy * m_r(1) + cz * m_r(2), pu = cx * m_u(0) + cy * m_u(1) + cz * m_u(2)
                            rmin = Math.Min(rmin, pr) : rmax = Math.Max(rmax, pr) : umin = Math.Min(umin, pu) : umax = Math.Max(umax, pu)
                        Next
                    Next
                Next
                For i = 0 To 2
                    mn(i) = Math.Min(mn(i), b(i)) : mx(i) = Math.Max(mx(i), b(i + 3))
                Next
            Next
            If rmin > rmax Then Return
            m_c = {(mn(0) + mx(0)) / 2, (mn(1) + mx(1)) / 2, (mn(2) + mx(2)) / 2}
            m_s = Math.Max((rmax - rmin) / Width, (umax - umin) / Height)
            If m_s <= 0 Then m_s = 1
        End Sub

        Private Shared Function Unit(v As Double()) As Double()
            Dim l = Math.Sqrt(v(0) ^ 2 + v(1) ^ 2 + v(2) ^ 2)
            Return {v(0) / l, v(1) / l, v(2) / l}
        End Function

        Public Sub GetViewExtents(ByRef w As Integer, ByRef h As Integer)
            w = Width : h = Height
        End Sub

        ''' <summary>The model point under pane pixel (px, py) of the fitted view.</summary>
        Public Sub XformViewToModel(px As Integer, py As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim a = (px - Width / 2) * m_s, b = -(py - Height / 2) * m_s
            x = m_c(0) + a * m_r(0) + b * m_u(0) : y = m_c(1) + a * m_r(1) + b * m_u(1) : z = m_c(2) + a * m_r(2) + b * m_u(2)
        End Sub

        ''' <summary>Writes a w x h picture of the scene (the names of its shown shapes) as JPEG or BMP.</summary>
        Public Sub ExportImage(fileName As String, eFormat As eZImageFormat, w As Integer, h As Integer)
            SavePicture(fileName, w, h, m_doc.Root.Children.Where(Function(e) Not e.IsHidden).Select(Function(e) e.Name),
                        If(eFormat = eZImageFormat.Z_IMAGE_JPG, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Bmp))
            m_doc.App.FilesWritten.Add(fileName)
        End Sub

        ''' <summary>A plain w x h picture: white, with the given lines of text.</summary>
        Friend Shared Sub SavePicture(fileName As String, w As Integer, h As Integer, lines As IEnumerable(Of String), format As Imaging.ImageFormat)
            Using bmp As New Bitmap(w, h), g = Graphics.FromImage(bmp), fs = IO.File.Create(fileName)
                g.Clear(Color.White)
                Dim y = 4
                For Each l In lines
                    g.DrawString(l, SystemFonts.DefaultFont, Brushes.Black, 4, y) : y += 14
                Next
                bmp.Save(fs, format)
            End Using
        End Sub
    End Class

End Namespace
