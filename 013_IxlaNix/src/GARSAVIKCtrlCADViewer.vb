Imports WW.Cad.Model
Imports WW.Cad.Drawing
Imports WW.Cad.Drawing.GDI

''' <summary>
''' Shows a DXF (or DWG) file fitted to the control: the viewing part of SketcherCtrl (014, 030)
''' without its editing. A file that cannot be read is reported and leaves the control empty.
''' </summary>
Public Class GARSAVIKCtrlCADViewer
    Inherits System.Windows.Forms.UserControl

    Private m_strCADFile As String
    Private m_cModel As DxfModel
    Private m_cGDIGraphics3D As GDIGraphics3D
    Private m_cModelBounds As WW.Math.Bounds3D

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>Path of the file shown; setting it loads and draws the file (Nothing: empty).</summary>
    Public Property CADFile() As String
        Get
            Return m_strCADFile
        End Get
        Set(ByVal value As String)
            m_strCADFile = value
            OpenCADFile(value)
        End Set
    End Property

    Public ReadOnly Property DxfModel() As DxfModel
        Get
            Return m_cModel
        End Get
    End Property

    ''' <summary>
    ''' Only a ".dwg" extension, in any case, uses the DWG reader; everything else is read as DXF.
    ''' </summary>
    Private Function OpenCADFile(ByVal strFile As String) As Boolean
        m_cModel = Nothing
        m_cGDIGraphics3D = Nothing
        OpenCADFile = False
        If Not String.IsNullOrEmpty(strFile) Then
            Try
                If String.Compare(System.IO.Path.GetExtension(strFile), ".dwg", True) = 0 Then
                    m_cModel = WW.Cad.IO.DwgReader.Read(strFile)
                Else
                    m_cModel = WW.Cad.IO.DxfReader.Read(strFile)
                End If
                m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
                m_cGDIGraphics3D.CreateDrawables(m_cModel)
                m_cModelBounds = New WW.Math.Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, WW.Math.Matrix4D.Identity)
                CalculateTo2DTransform()
                OpenCADFile = True
            Catch ex As Exception
                m_cModel = Nothing
                m_cGDIGraphics3D = Nothing
                MessageBox.Show(ex.Message, strFile, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Invalidate()
    End Function

    ''' <summary>
    ''' Maps the model bounds into the client area with a 5 pixel margin; model Y grows upward.
    ''' </summary>
    Private Sub CalculateTo2DTransform()
        If m_cGDIGraphics3D Is Nothing OrElse m_cModelBounds Is Nothing Then Exit Sub
        Dim dbOffst As Double = 5.0
        m_cGDIGraphics3D.To2DTransform = WW.Cad.Base.DxfUtil.GetScaleTransform(m_cModelBounds.Corner1, _
                                 m_cModelBounds.Corner2, _
                                 m_cModelBounds.Center, _
                                 New WW.Math.Point3D(dbOffst, ClientSize.Height - dbOffst, 0.0), _
                                 New WW.Math.Point3D(ClientSize.Width - dbOffst, dbOffst, 0.0), _
                                 New WW.Math.Point3D(ClientSize.Width / 2.0, ClientSize.Height / 2.0, 0.0))
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If m_cGDIGraphics3D IsNot Nothing Then
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            m_cGDIGraphics3D.Draw(e.Graphics, Me.ClientRectangle)
        End If
    End Sub
End Class
