' CAD host stand-in: one in-memory scene document (typed IZSceneDoc ... and the late-bound Page).
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Partial Public Class SceneDoc
        Implements IZDoc, IZSceneDoc, IZSceneDocUtility, IZSceneDocProperty, IZDrawingDoc, ZSelectionMgr, IZConfigurationMgr

        Public ReadOnly App As StandInApp
        Public Property Name As String Implements IZDoc.Name
        Public Property FullPath As String
        Public Property DocType As eZDocType = eZDocType.Z_SCENE
        Public Property Modified As Boolean
        ''' <summary>The scene's root (the top element; late-bound: Page.Shape).</summary>
        Public ReadOnly Root As Element
        Public ReadOnly Page As Page
        Public ReadOnly Selection As New List(Of Element)
        Friend ReadOnly ById As New Dictionary(Of Integer, Element)
        Friend NextId As Integer = 1
        Private m_walk As Integer
        Public Property LengthUnit As eZLengthUnit = eZLengthUnit.eZLengthUnit_mm Implements IZSceneDocProperty.LengthUnit
        Public Property MassUnit As eZMassUnit = eZMassUnit.eZMassUnit_kg Implements IZSceneDocProperty.MassUnit
        Public Property AngleUnit As eZAngleUnit = eZAngleUnit.eZAngleUnit_deg Implements IZSceneDocProperty.AngleUnit

        Public Sub New(app As StandInApp, name As String)
            Me.App = app : Me.Name = name
            Root = New Element(Me, Nothing, eZElementType.Z_ELEMENT_ASSEMBLY, name)
            Root.Components(23).Add()
            Page = New Page(Me)
        End Sub

        ''' <summary>Adds a named part (IZElement/IZPart/IZPartProperty) under parent (the scene root when Nothing).</summary>
        Public Function AddPart(name As String, Optional parent As Element = Nothing) As Element
            Return AddElement(parent, eZElementType.Z_ELEMENT_PART, name)
        End Function
        ''' <summary>Adds a named assembly (IZElement/IZAssembly) under parent (the scene root when Nothing).</summary>
        Public Function AddAssembly(name As String, Optional parent As Element = Nothing) As Element
            Dim a = AddElement(parent, eZElementType.Z_ELEMENT_ASSEMBLY, name)
            a.Type = 1 : a.Components(23).Add()     ' a group shape (triGroupShape) whose history holds its child shapes
            Return a
        End Function
        ''' <summary>Adds an element under parent (the scene root when Nothing).</summary>
        Public Function AddElement(parent As Element, kind As eZElementType, name As String) As Element
            Return New Element(Me, If(parent, Root), kind, name)
        End Function

        Public Sub SetModifiedFlag(v As Boolean) Implements IZDoc.SetModifiedFlag
            Modified = v
        End Sub
        Public Sub Close2(immediately As Boolean) Implements IZDoc.Close2
            Close()
        End Sub
        Public Sub Close() Implements IZDoc.Close
            App.Documents.Remove(Me)
            If App.ActiveScene Is Me Then App.ActiveDoc = App.Documents.LastOrDefault()
        End Sub
        Public Sub Save() Implements IZDoc.Save
            App.FilesWritten.Add(If(FullPath, Name))
        End Sub
        Public Sub SaveAs(fileName As String) Implements IZDoc.SaveAs
            FullPath = fileName : Name = fileName : App.FilesWritten.Add(fileName)
        End Sub
        Public ReadOnly Property PrintControl As IZPrintControl Implements IZDoc.PrintControl
            Get
                Return New PrintControl(Me)
            End Get
        End Property

        ' ---- IZSceneDoc ----
        Public ReadOnly Property SelectionMgr As ZSelectionMgr Implements IZSceneDoc.SelectionMgr
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The scene's one view pane (camera and window manager).</summary>
        Public ReadOnly Property View As New Pane(Me)
        Public ReadOnly Property CameraMgr As IZCameraMgr Implements IZSceneDoc.CameraMgr
            Get
                Return View
            End Get
        End Property
        Public ReadOnly Property ConfigurationMgr As IZConfigurationMgr Implements IZSceneDoc.ConfigurationMgr
            Get
                Return Me
            End Get
        End Property
        ''' <summary>The scene's lights.</summary>
        Public ReadOnly Property LightMgr As New LightMgr(Me)
        Private ReadOnly Property TypedLightMgr As IZLightMgr Implements IZSceneDoc.LightMgr
            Get
                Return LightMgr
            End Get
        End Property
        Public ReadOnly Property WindowMgr As IZWindowMgr Implements IZSceneDoc.WindowMgr
            Get
                Return View
            End Get
        End Property
        Public Function CreateAssembly() As IZAssembly Implements IZSceneDoc.CreateAssembly
            Return AddAssembly("Assembly")
        End Function
        Public Function GetTopElement() As IZElement Implements IZSceneDoc.GetTopElement
            Return Root
        End Function
        Public Function GetFirstChild() As IZElement Implements IZSceneDoc.GetFirstChild
            m_walk = 0 : Return GetNextChild()
        End Function
        Public Function GetNextChild() As IZElement Implements IZSceneDoc.GetNextChild
            If m_walk >= Root.Children.Count Then Return Nothing
            m_walk += 1 : Return Root.Children(m_walk - 1)
        End Function
        Public Function ImportModel(fileName As String, linked As Boolean) As IZElement Implements IZSceneDoc.ImportModel
            Dim e = AddShape(Nothing, 3, IO.Path.GetFileNameWithoutExtension(fileName))
            e.ReadFile(fileName, linked)
            Return e
        End Function
        Public Sub ExportImage2(fileName As String, eFormat As eZImageFormat, w As Integer, h As Integer, flag As Boolean, extra As Object) Implements IZSceneDoc.ExportImage2
            View.ExportImage(fileName, eFormat, w, h)
        End Sub
        Public Sub ExportImageEx(fileName As String, eFormat As eZImageFormat, w As Integer, h As Integer, flag As Boolean, extra As Object) Implements IZSceneDoc.ExportImageEx
            View.ExportImage(fileName, eFormat, w, h)
        End Sub
        ''' <summary>The external files the scene's elements are linked to, or Nothing when there is none.</summary>
        Public Function GetDirectLinksInfo() As Object Implements IZSceneDoc.GetDirectLinksInfo
            Dim links As New List(Of String)
            Dim walk As Action(Of Element) = Sub(e)
                                                 If Not String.IsNullOrEmpty(e.ExternalLink) Then links.Add(e.ExternalLink)
                                                 e.Children.ForEach(walk)
                                             End Sub
            walk(Root)
            Return If(links.Count = 0, Nothing, links.ToArray())
        End Function
        ''' <summary>
        ''' Empty body in this stub, so nothing is repainted, unlike IronCAD, whose Redraw repaints
        ''' the scene's view.
        ''' </summary>
        Public Sub Redraw() Implements IZSceneDoc.Redraw
        End Sub
        Public Sub Update() Implements IZSceneDoc.Update
        End Sub

        ' ---- IZSceneDocUtility ----
        Public Function GetElementById(id As Integer) As IZElement Implements IZSceneDocUtility.GetElementById
            Dim e As Element = Nothing
            ById.TryGetValue(id, e)
            Return e
        End Function
        ''' <summary>The unsuppressed parts whose global extents the ray (a cylinder of RayRadius around it) meets ahead of
        ''' its point (point, direction and radius in the scene's units, those of the transforms), nearest first: for each
        ''' part the hit where the ray enters (its point when it starts inside) and the hit where it leaves, each taken to
        ''' the nearest point of the part's extents.</summary>
        Public Function RayTest(ctx As ZRayTestContext) As IZArray Implements IZSceneDocUtility.RayTest
            Dim p = {ctx.RayPoint.X, ctx.RayPoint.Y, ctx.RayPoint.Z}
            Dim d = {ctx.RayDirection.X, ctx.RayDirection.Y, ctx.RayDirection.Z}
            Dim hits As New List(Of KeyValuePair(Of Double, Object)), r = Math.Max(0, ctx.RayRadius)
            For Each e In Root.Parts().Where(Function(x) Not x.Suppressed AndAlso x.Kind = eZElementType.Z_ELEMENT_PART)
                Dim x = e.Extents(), t0 = Double.NegativeInfinity, t1 = Double.PositiveInfinity
                Dim b = {x(0) - r, x(1) - r, x(2) - r, x(3) + r, x(4) + r, x(5) + r}
                Dim n0(2), n1(2) As Double                   ' the outward normals of the faces the ray enters and leaves by
                For i = 0 To 2
                    If Math.Abs(d(i)) < 0.000000001 Then
                        If p(i) < b(i) OrElse p(i) > b(i + 3) Then t0 = 1 : t1 = 0
                    Else
                        Dim a = (b(i) - p(i)) / d(i), c = (b(i + 3) - p(i)) / d(i)
                        If Math.Min(a, c) > t0 Then t0 = Math.Min(a, c) : n0 = New Double(2) {} : n0(i) = -Math.Sign(d(i))
                        If Math.Max(a, c) < t1 Then t1 = Math.Max(a, c) : n1 = New Double(2) {} : n1(i) = Math.Sign(d(i))
                    End If
                Next
                If t0 > t1 OrElse t1 < 0 Then Continue For
                For Each h In {New KeyValuePair(Of Double, Double())(Math.Max(0, t0), n0), New KeyValuePair(Of Double, Double())(t1, n1)}
                    Dim a = Enumerable.Range(0, 3).Select(Function(i) Math.Max(x(i), Math.Min(x(i + 3), p(i) + h.Key * d(i)))).ToArray()
                    hits.Add(New KeyValuePair(Of Double, Object)(h.Key, New RayTestResult(e, a, h.Value)))
                Next
            Next
            Return New ZArrayList(hits.OrderBy(Function(h) h.Key).Take(If(ctx.MaxHitNumber > 0, ctx.MaxHitNumber, Integer.MaxValue)).Select(Function(h) h.Value).ToList())
        End Function

        ' ---- selection ----
        Public Function CreateInteractor() As CZInteractor Implements IZSelectionMgr.CreateInteractor
            Return New Interactor()
        End Function
        Public Sub AddElementToSelection(e As IZElement, add As Boolean) Implements IZSelectionMgr.AddElementToSelection
            If Not Selection.Contains(CType(e, Element)) Then Selection.Add(CType(e, Element))
        End Sub
        Public Sub RemoveAllFromSelection() Implements IZSelectionMgr.RemoveAllFromSelection
            Selection.Clear()
        End Sub
        Public Function GetSelectedElements() As Object Implements IZSelectionMgr.GetSelectedElements
            Return Selection.Cast(Of IZElement).ToArray()
        End Function
        Public Function GetSelectedElementsZArray() As ZArray Implements IZSelectionMgr.GetSelectedElementsZArray
            Return New ZArrayList(Selection.Cast(Of Object).ToList())
        End Function
        Public ReadOnly Property SelectionsAvailable As Boolean Implements IZSelectionMgr.SelectionsAvailable
            Get
                Return Selection.Count > 0
            End Get
        End Property
        Public Sub SelectAllTopLevelElements() Implements IZSelectionMgr.SelectAllTopLevelElements
            For Each e In Root.Children
                AddElementToSelection(e, True)
            Next
        End Sub
        Public Sub RemoveElementFromSelection(e As IZElement) Implements IZSelectionMgr.RemoveElementFromSelection
            Selection.Remove(CType(e, Element))
        End Sub
        Public Sub HideSelectedElements() Implements IZSelectionMgr.HideSelectedElements
            For Each e In Selection
                e.IsHidden = True
            Next
        End Sub
        Private ReadOnly Property DocumentType As eZDocType Implements IZDoc.Type
            Get
                Return DocType
            End Get
        End Property
        Public Sub UnhideAllElements() Implements IZSelectionMgr.UnhideAllElements
            For Each e In ById.Values
                e.IsHidden = False
            Next
        End Sub

        ' ---- configurations ----
        Public ReadOnly Configurations As New List(Of Configuration)
        Public ReadOnly Property ActiveConfiguration As ZConfiguration Implements IZConfigurationMgr.ActiveConfiguration
            Get
                Return Configurations.FirstOrDefault(Function(c) c.Active)
            End Get
        End Property
        Public ReadOnly Property DefaultConfiguration As ZConfiguration Implements IZConfigurationMgr.DefaultConfiguration
            Get
                If Configurations.Count = 0 Then Configurations.Add(New Configuration(Me, "Default", 1))
                Return Configurations(0)
            End Get
        End Property
        Public Function CreateConfiguration(name As String, a As Boolean, b As Boolean, c As Boolean) As ZConfiguration Implements IZConfigurationMgr.CreateConfiguration
            Dim cfg As New Configuration(Me, name, Configurations.Count + 1)
            cfg.SuppressedIds.AddRange(ById.Values.Where(Function(x) x.Suppressed).Select(Function(x) x.Id))
            Configurations.Add(cfg) : Return cfg
        End Function
        Public Function GetConfigurationByName(name As String) As ZConfiguration Implements IZConfigurationMgr.GetConfigurationByName
            Return Configurations.FirstOrDefault(Function(c) c.Name = name)
        End Function
        Public Sub RemoveConfiguration(id As Integer) Implements IZConfigurationMgr.Remove
            Configurations.RemoveAll(Function(c) c.Id = id)
        End Sub

        ' ---- drawing (a scene has no sheets) ----
        Public ReadOnly Sheets As New List(Of TDSheet)
        Public ReadOnly Linked As New List(Of LinkedScene)
        Public Function GetTDSheetsCount() As Integer Implements IZDrawingDoc.GetTDSheetsCount
            Return Sheets.Count
        End Function
        Public Function GetTDSheetsZArray() As ZArray Implements IZDrawingDoc.GetTDSheetsZArray
            Return New ZArrayList(Sheets.Cast(Of Object).ToList())
        End Function
        Public Function GetTDSheets() As Object Implements IZDrawingDoc.GetTDSheets
            Return Sheets.ToArray()
        End Function
        Public Function GetLinkedScenes() As Object Implements IZDrawingDoc.GetLinkedScenes
            Return Linked.ToArray()
        End Function
        Public Function GetLinkedScenesCount() As Integer Implements IZDrawingDoc.GetLinkedScenesCount
            Return Linked.Count
        End Function
        Public ReadOnly Property ActiveSheet As IZTDSheet Implements IZDrawingDoc.ActiveSheet
            Get
                Return Sheets.FirstOrDefault()
            End Get
        End Property
        Public ReadOnly Property TDExportControl As IZTDExportControl Implements IZDrawingDoc.TDExportControl
            Get
                Return If(Sheets.Count = 0, Nothing, Sheets(0).TDExportControl)
            End Get
        End Property
        Public ReadOnly Property Application As StandInApp
            Get
                Return App
            End Get
        End Property
        Public Sub UpdateAll() Implements IZDrawingDoc.UpdateAll
        End Sub
    End Class

    Public Class Configuration
        Implements ZConfiguration
        Private ReadOnly m_doc As SceneDoc
        Public ReadOnly Name As String
        Public Property Active As Boolean
        ''' <summary>The elements suppressed when the configuration was created.</summary>
        Public ReadOnly SuppressedIds As New List(Of Integer)
        Public ReadOnly Property Id As Integer Implements IZConfiguration.Id
        Public Sub New(doc As SceneDoc, name As String, id As Integer)
            m_doc = doc : Me.Name = name : Me.Id = id
        End Sub
        Public Sub Activate(flag As Boolean) Implements IZConfiguration.Activate
            For Each c In m_doc.Configurations
                c.Active = c Is Me
            Next
        End Sub
    End Class

    Public Class Interactor
        Implements CZInteractor
        Public Property Running As Boolean
        Public Sub Start() Implements IZInteractor.Start
            Running = True
        End Sub
        Public Sub [Stop]() Implements IZInteractor.Stop
            Running = False
        End Sub
    End Class

    ''' <summary>A ray test hit: the part, and the point and the face's outward normal (given globally) in the part's own frame.</summary>
    Public Class RayTestResult
        Implements IZRayTestResult, IZRayTestEntityResult
        Public Sub New(e As Element, p As Double(), n As Double())
            HitElement = e
            Dim m = CType(e.GetTransformToGlobal(), MathMatrix)
            m.Invert()
            Dim a = MathMatrix.Apply(m, p(0), p(1), p(2), 1), v = MathMatrix.Apply(m, n(0), n(1), n(2), 0)
            HitPoint = New MathPoint(a(0), a(1), a(2)) : NormalDirection = New MathVector(v(0), v(1), v(2))
        End Sub
        Public ReadOnly Property HitElement As IZElement Implements IZRayTestResult.HitElement
        Public ReadOnly Property HitPoint As ZMathPoint Implements IZRayTestResult.HitPoint
        Public ReadOnly Property NormalDirection As ZMathVector Implements IZRayTestResult.NormalDirection
    End Class

    ''' <summary>A host array (ZArray): Count(ByRef n), Get(i, ByRef obj), 0-based.</summary>
    Public Class ZArrayList
        Implements ZArray
        Public ReadOnly Items As List(Of Object)
        Public Sub New(items As List(Of Object))
            Me.Items = items
        End Sub
        Public Sub Count(ByRef n As Integer) Implements IZArray.Count
            n = Items.Count
        End Sub
        Public Sub [Get](i As Integer, ByRef obj As Object) Implements IZArray.Get
            obj = Items(i)
        End Sub
    End Class

    ''' <summary>Printing records the request (the printed document counts as a written file).</summary>
    Public Class PrintControl
        Implements ZPrintControl
        Private ReadOnly m_doc As SceneDoc
        Public Sub New(doc As SceneDoc)
            m_doc = doc
        End Sub
        Public Property Printer As Integer Implements IZPrintControl.Printer
        Public Property Copies As Integer Implements IZPrintControl.Copies
        Public Property PrintMethod As Integer Implements IZPrintControl.PrintMethod
        Public Property PrintMode As Integer Implements IZPrintControl.PrintMode
        Public Property PrintQuality As Integer Implements IZPrintControl.PrintQuality
        Public Property PrintRangeString As String Implements IZPrintControl.PrintRangeString
        Public Property PrintRangeType As eZPrintRange Implements IZPrintControl.PrintRangeType
        Public Property ScaleToFitPage As Boolean Implements IZPrintControl.ScaleToFitPage
        Public Property FittedPagePrint As Boolean Implements IZPrintControl.FittedPagePrint
        Public Property UseZeroWidthLines As Boolean Implements IZPrintControl.UseZeroWidthLines
        ''' <summary>
        ''' This stub only appends "print:" and the document name to the application's FilesWritten
        ''' list, while IronCAD sends the document to a printer.
        ''' </summary>
        Public Sub PrintDocument() Implements IZPrintControl.PrintDocument
            m_doc.App.FilesWritten.Add("print:" & m_doc.Name)
        End Sub
        ''' <summary>
        ''' This stub reports no printers: an empty array here, a count of 0 and an empty object
        ''' array below. IronCAD lists the printers installed on the machine.
        ''' </summary>
        Public Function GetAvailablePrintersZArray() As ZArray Implements IZPrintControl.GetAvailablePrintersZArray
            Return New ZArrayList(New List(Of Object))
        End Function
        Public Function GetAvailablePrintersCount() As Integer Implements IZPrintControl.GetAvailablePrintersCount
            Return 0
        End Function
        Public Function GetAvailablePrinters() As Object Implements IZPrintControl.GetAvailablePrinters
            Return New Object() {}
        End Function
    End Class

End Namespace
