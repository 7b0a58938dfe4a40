Imports WW.Cad.Model
Imports WW.Cad.IO
Imports WW.Math

Imports WW
Imports WW.Cad
Imports WW.Cad.Base
Imports WW.Cad.Drawing
Imports WW.Cad.Drawing.GDI

Public Class IPROPrintDWG

    Private m_strFileToPrint As String
    Private m_strStatus As String
    Private m_cModel As DxfModel
    Private m_cGDIGraphics3D As GDIGraphics3D
    Private m_cModelBounds As Bounds3D

    Public ReadOnly Property Status() As String
        Get
            Return m_strStatus
        End Get
    End Property

    Public Sub New(ByVal strfile As String, ByVal strPrinterName As String)

        Dim cPrintDocument As New System.Drawing.Printing.PrintDocument()


        'events...
        AddHandler cPrintDocument.PrintPage, AddressOf cPrintDocument_PrintPage

        'printer specific settings...
        cPrintDocument.PrinterSettings.PrinterName = strPrinterName


        Try
            m_strStatus = CStr(Now()) & "    Start elaboration of " & strfile & vbCrLf

            'define the file name to parse
            m_strFileToPrint = strfile

            'read the model
            Dim strExtension As String
            strExtension = System.IO.Path.GetExtension(m_strFileToPrint)
            ' Case-insensitive match; any other extension, or none, is read as DXF.
            If String.Compare(strExtension, ".dwg", True) = 0 Then
                m_cModel = DwgReader.Read(m_strFileToPrint)  'Read the file.	
            Else
                m_cModel = DxfReader.Read(m_strFileToPrint)  'Read the file.	
            End If


            'initialize the graphic suppot (drawable) with the white back color
            m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.WhiteBackgroundCorrectForBackColor)
            ' Drawables must exist before BoundingBox, which measures them.
            m_cGDIGraphics3D.CreateDrawables(m_cModel)

            'define extens from the model
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds)


            'define if the driwing can be printed better in vertical or horizontal
            If m_cModelBounds.Delta.X > m_cModelBounds.Delta.Y Then
                cPrintDocument.DefaultPageSettings.Landscape = True
            End If


            'print the file
            cPrintDocument.Print()

        Catch ex As Exception
            ' Errors end up in Status, so the constructor never throws for read or print failures.
            m_strStatus = m_strStatus & CStr(Now()) & "      Error during elaboration of :" & strfile & "Error: " & ex.Message & vbCrLf
        End Try


    End Sub

    'WRITE THE DRAWING IN THE GRAPHIC
    Private Sub cPrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Try

            'Calculate the transformation matrix
            m_cGDIGraphics3D.Draw(e.Graphics, e.MarginBounds, CalculateTo2DTransform(e.PageSettings))

            m_strStatus = m_strStatus & CStr(Now()) & "      Print Completed   of :" & m_strFileToPrint & vbCrLf


            ' The whole drawing fits on one page.
            e.HasMorePages = False

        Catch ex As Exception
            m_strStatus = m_strStatus & CStr(Now()) & "      Error during print of :" & m_strFileToPrint & "Error: " & ex.Message & vbCrLf
        End Try

    End Sub


    ''' <summary>
    ''' When the drawables, model or bounds are missing, no transform is set and the type's default
    ''' value comes back.
    ''' </summary>
    Private Function CalculateTo2DTransform(ByVal cPageSettings As System.Drawing.Printing.PageSettings) As Matrix4D

        'select the paper size
        Dim cPaperSize As System.Drawing.Printing.PaperSize

        'define the correction factor for equivalence between autocad and my file handling
        Dim dCorrectionFactor As Double = 3.779527559

        'for standard papaers is 1/100 of inch for both sized (the size are specified when you select the printer). 
        'so 1.000 is 10 inches so 254mm
        '1 unit logic is 0,01 inch = 3.7795 pixel
        ' the drawing is kept inside the margins, where Draw clips it
        Dim x As Double = cPageSettings.Margins.Left


        'Create a transformation matrix
        Dim der As Matrix4D = Matrix4D.Identity


        'CHECK THE EXISTENCE OF DRAWABLE AND MODELBOUNDS
        If Not m_cGDIGraphics3D Is Nothing Then
            If (Not m_cModel Is Nothing) And (Not m_cModelBounds Is Nothing) Then

                'define the paper size
                cPaperSize = WW.Cad.Drawing.PaperSizes.GetPaperSize(System.Drawing.Printing.PaperKind.A4)

                ' PaperSize is in hundredths of an inch, so 0.01 gives inches, 25.4 gives mm
                ' and 3.779527559 gives pixels at 96 per inch; for example 827 becomes 8.27 in,
                ' 210.06 mm and about 794 pixels.
                Dim sx2 As Object = cPageSettings.PaperSize.Width * 0.01F * 25.4F * dCorrectionFactor
                Dim sy2 As Object = cPageSettings.PaperSize.Height * 0.01F * 25.4F * dCorrectionFactor

                'checj the landscape and exchange the value
                If cPageSettings.Landscape Then
                    ' PaperSize keeps portrait width and height, so they are swapped to follow
                    ' the rotated page.
                    Dim sx3 As Double = sx2
                    sx2 = sy2
                    sy2 = sx3
                End If

                'Set up a scale transformation on the test transformation matrix,
                'mapping model bounds corners to page bounds corners.

                Dim c1_m As New Point3D(x, sy2 - x, 0)
                ' Page corners are given with Y reversed (model bottom to sy2, top to 0) because
                ' GDI Y grows downward.
                Dim c1_p As New Point3D(sx2 - x, x, 0)

                Dim c1_c = New Point3D(sx2 / 2, sy2 / 2, 0)

                der = DxfUtil.GetScaleTransform(m_cModelBounds.Corner1, m_cModelBounds.Corner2, m_cModelBounds.Center, c1_m, c1_p, c1_c)

                'Set the transformation matrix at the drawable
                m_cGDIGraphics3D.To2DTransform = der
                Return der

            End If
        End If

    End Function

End Class
