' CAD host stand-in: drawings (.icd read as plain "Sheet=label;width;height", "View=label;scale" and "Scene=path"
' lines), their sheets, views and linked scenes, sheet printing (recorded) and sheet export (a DXF of the sheet border).
Imports interop.ICApiIronCAD
Namespace IronCADStandIn
    Public Class ModelBookList
        Private ReadOnly m_app As StandInApp
        Public Sub New(app As StandInApp)
            m_app = app
        End Sub
        Public Function Add(fileName As String, ro As Boolean) As Object
            Return New ModelBook(CType(m_app.OpenFile(fileName, ro), SceneDoc))
        End Function
    End Class
    Public Class ModelBook
        Public ReadOnly Doc As SceneDoc
        Public Sub New(d As SceneDoc)
            Doc = d
        End Sub
        Public ReadOnly Property Sheets As SheetList
            Get
                Return New SheetList(Doc)
            End Get
        End Property
    End Class
    Public Class SheetList
        Private ReadOnly m_doc As SceneDoc
        Public Sub New(d As SceneDoc)
            m_doc = d
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_doc.Sheets.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(i As Integer) As TDSheet
            Get
                Return m_doc.Sheets(i - 1)
            End Get
        End Property
    End Class
    Public Class TDSheet
        Implements IZTDSheet
        Public ReadOnly Doc As SceneDoc
        Public Property Width As Double = 420
        Public Property Height As Double = 297
        Public ReadOnly Views As New List(Of TDView)
        Public Sub New(d As SceneDoc, lbl As String)
            Doc = d : Label = lbl
            TDExportControl = New TDExport(Me)
        End Sub
        Public ReadOnly Property Label As String Implements IZTDSheet.Label
        Public ReadOnly Property Name As String
            Get
                Return Label
            End Get
        End Property
        Public ReadOnly Property DefaultCurveType As Integer Implements IZTDSheet.DefaultCurveType
        Public Property ZeroWidthLines As Boolean Implements IZTDSheet.ZeroWidthLines
        Public ReadOnly Property TDExportControl As IZTDExportControl Implements IZTDSheet.TDExportControl
        Public ReadOnly Property ExportDrawingControl As Object
            Get
                Return New TDExport(Me)
            End Get
        End Property
        Public ReadOnly Property PrinterControl As Object
            Get
                Return New SheetPrinter(Me)
            End Get
        End Property
        Public Function GetTDViews() As Object Implements IZTDSheet.GetTDViews
            Return Views.ToArray()
        End Function
        Public Shared Sub ReadDrawing(d As SceneDoc)
            If IO.File.Exists(d.FullPath) Then
                For Each l In IO.File.ReadAllLines(d.FullPath)
                    Dim kv = l.Split({"="c}, 2)
                    If kv.Length < 2 Then Continue For
                    Dim f = kv(1).Split(";"c)
                    Select Case kv(0).Trim().ToLower()
                        Case "sheet"
                            Dim s As New TDSheet(d, f(0))
                            If f.Length > 2 Then s.Width = Val(f(1)) : s.Height = Val(f(2))
                            d.Sheets.Add(s)
                        Case "view" : d.Sheets.Last().Views.Add(New TDView With {.Label = f(0), .Scale = Val(f(1))})
                        Case "scene" : d.Linked.Add(New LinkedScene With {.FullPathName = kv(1)})
                    End Select
                Next
            End If
            If d.Sheets.Count = 0 Then d.Sheets.Add(New TDSheet(d, "Sheet1"))
        End Sub
    End Class
    Public Class TDView
        Implements IZTDView
        Public Property Label As String Implements IZTDView.Label
        Public Property Scale As Double Implements IZTDView.Scale
    End Class
    Public Class LinkedScene
        Implements IZTDLinkedScene
        Public Property FullPathName As String Implements IZTDLinkedScene.FullPathName
        Public Sub ChangeSource(f As String, flag As Boolean) Implements IZTDLinkedScene.ChangeSource
            FullPathName = f
        End Sub
    End Class
    Public Class SheetPrinter
        Private ReadOnly m_s As TDSheet
        Public Sub New(s As TDSheet)
            m_s = s
        End Sub
        Public Property Printer As Integer
        Public Property Copies As Integer
        Public Property PrintMethod As Integer
        Public Property PrintMode As Integer
        Public Property FittedPagePrint As Boolean
        ''' <summary>
        ''' Only adds "print:" with the document name and sheet label to the app's written-files
        ''' list, and nothing is printed, unlike IronCAD, which sends the sheet to the chosen
        ''' printer.
        ''' </summary>
        Public Sub PrintDocument()
            m_s.Doc.App.FilesWritten.Add("print:" & m_s.Doc.Name & ":" & m_s.Label)
        End Sub
    End Class
    Public Class TDExport
        Implements IZTDExportControl
        Private ReadOnly m_s As TDSheet
        Public Sub New(s As TDSheet)
            m_s = s
        End Sub
        Public Property CurveRepresentation As Integer Implements IZTDExportControl.CurveRepresentation
        Public Property DPI As Integer Implements IZTDExportControl.DPI
        Public Property ExportColors As Boolean Implements IZTDExportControl.ExportColors
        Public Property ICPrefix As Boolean Implements IZTDExportControl.ICPrefix
        Public Property IgnoreViewScale As Boolean Implements IZTDExportControl.IgnoreViewScale
        Public Property Height As Integer Implements IZTDExportControl.Height
        Public Property Width As Integer Implements IZTDExportControl.Width
        Public Property ColorDepth As Integer Implements IZTDExportControl.ColorDepth
        Public Property JPGQuality As Integer Implements IZTDExportControl.JPGQuality
        Public Property Transparency As Boolean Implements IZTDExportControl.Transparency
        Public Sub SetDwgDxfBasedOnViewScale(b As Boolean, d As Double) Implements IZTDExportControl.SetDwgDxfBasedOnViewScale
        End Sub
        ''' <summary>
        ''' Records the file name but writes no file, unlike IronCAD, where an export writes the
        ''' drawing out.
        ''' </summary>
        Public Sub Export(f As String, t As Integer)
            m_s.Doc.App.FilesWritten.Add(f)
        End Sub
        ''' <summary>
        ''' The type argument t is ignored. A DXF holds only four lines around the sheet border. An
        ''' image is drawn by Pane.SavePicture from the sheet and view labels. Any other extension
        ''' gets the text "placeholder". IronCAD instead exports the sheet's drawn views.
        ''' </summary>
        Public Sub ExportSheet(sheet As Object, f As String, t As Integer) Implements IZTDExportControl.ExportSheet
            Dim s = CType(sheet, TDSheet), w = s.Width, h = s.Height
            Dim txt As New Text.StringBuilder("0" & vbLf & "SECTION" & vbLf & "2" & vbLf & "ENTITIES" & vbLf)
            For Each l In {({0.0, 0, w, 0}), ({w, 0, w, h}), ({w, h, 0, h}), ({0, h, 0.0, 0})}
                txt.Append(String.Format(Globalization.CultureInfo.InvariantCulture, "0\nLINE\n8\n0\n10\n{0}\n20\n{1}\n30\n0\n11\n{2}\n21\n{3}\n31\n0\n", l(0), l(1), l(2), l(3)).Replace("\n", vbLf))
            Next
            txt.Append("0" & vbLf & "ENDSEC" & vbLf & "0" & vbLf & "EOF" & vbLf)
            Select Case IO.Path.GetExtension(f).ToLower()
                Case ".dxf" : IO.File.WriteAllText(f, txt.ToString())
                Case ".jpg", ".jpeg", ".bmp", ".png"
                    Pane.SavePicture(f, If(Width > 0, Width, CInt(w)), If(Height > 0, Height, CInt(h)),
                                     {s.Label}.Concat(s.Views.Select(Function(v) v.Label)), If(f.ToLower().EndsWith(".bmp"), Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Jpeg))
                Case Else : IO.File.WriteAllText(f, "placeholder")
            End Select
            m_s.Doc.App.FilesWritten.Add(f)
        End Sub
    End Class
End Namespace
