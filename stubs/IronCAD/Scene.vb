' CAD host stand-in: the late-bound scene object model (shapes, components, variables, profiles, page,
' drag-drop hook). Enum values are DordaTra's tri* numbers (triSizeBox=1, triPosition=4, triProfile=15 ...).
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    ''' <summary>A shape or a component: typed component lists, variable slots, profile segments, child shapes.</summary>
    Partial Public Class Node
        Public ReadOnly Owner As Node
        ''' <summary>Shape type (EyeShapeTypes) for a shape, component type (EyeShapeComponentTypes) for a component.</summary>
        Public Property Type As Integer
        Public ReadOnly ComponentLists As New SortedDictionary(Of Integer, ItemList)
        Public ReadOnly Variables As New SortedDictionary(Of String, VariableSlot)
        Public ReadOnly Segments As New List(Of String)
        Public ReadOnly Points As New List(Of Double())
        Private m_profile As Node
        Public Property ClassID As String

        Public Sub New(owner As Node, type As Integer)
            Me.Owner = owner : Me.Type = type
        End Sub

        Public Function Components(Optional ByVal type As Integer = 0) As ItemList
            If Not ComponentLists.ContainsKey(type) Then ComponentLists(type) = New ItemList(Me, type, True)
            Return ComponentLists(type)
        End Function
        Public Function Variable(ByVal kind As Integer, Optional ByVal index As Integer = 0) As VariableSlot
            Dim k = kind & ":" & index
            If Not Variables.ContainsKey(k) Then Variables(k) = New VariableSlot()
            Return Variables(k)
        End Function
        Public ReadOnly Property Profile As Node
            Get
                If m_profile Is Nothing Then m_profile = New Node(Me, 15)
                Return m_profile
            End Get
        End Property
        Public Function Shapes(Optional ByVal type As Integer = 0) As ItemList
            Return New ItemList(Me, type, False)
        End Function
        Friend ReadOnly Property OwnerElement As Element
            Get
                Dim n = Me
                While n IsNot Nothing AndAlso Not TypeOf n Is Element
                    n = n.Owner
                End While
                Return CType(n, Element)
            End Get
        End Property

        ' ---- profile / path segments ----
        Public Sub SetStartPoint(x As Double, y As Double)
            Segments.Add(String.Format("Start({0},{1})", x, y)) : Points.Add({x, y})
        End Sub
        Public Sub AddLineTo(x As Double, y As Double)
            Segments.Add(String.Format("Line({0},{1})", x, y)) : Points.Add({x, y})
        End Sub
        Public Sub AddArcTo(x As Double, y As Double, Optional bulge As Double = 0)
            Segments.Add(String.Format("Arc({0},{1},{2})", x, y, bulge)) : Points.Add({x, y})
        End Sub
        Public Sub AddEllipse(x As Double, y As Double, r As Double, Optional r2 As Object = Nothing)
            Segments.Add(String.Format("Ellipse({0},{1},{2})", x, y, r)) : Points.Add({x - r, y - If(r2, r)}) : Points.Add({x + r, y + If(r2, r)})
        End Sub
        Public Sub AddFilletAt(index As Integer, radius As Double)
            Segments.Add(String.Format("Fillet({0},{1})", index, radius))
        End Sub
        ''' <summary>A closed path; the loft section this curve starts matching at (SetMatchPoint).</summary>
        Public Property Closed As Boolean
        Public Property MatchPoint As Integer
        Public Sub SetMatchPoint(matchID As Integer, startCurveID As Integer)
            MatchPoint = matchID
        End Sub
        ''' <summary>A loft component: a new section (profile shape, type 9) at 1-based position index among the loft's shapes.</summary>
        Public Function InsertSection(index As Integer) As Element
            Dim p = OwnerElement
            Dim e = p.Doc.AddShape(p, 9, "Section")
            p.Children.Remove(e) : p.Children.Insert(Math.Max(0, Math.Min(index - 1, p.Children.Count)), e)
            Return e
        End Function

        ''' <summary>A path's construction kind (EyeConstructionTypes: 1 real geometry).</summary>
        Public Property Construction As Integer = 1
        ''' <summary>The curves of a path: the segments drawn after its start point.</summary>
        Public ReadOnly Property NumberOfCurves As Integer
            Get
                Return Segments.Where(Function(s) Not s.StartsWith("Start") AndAlso Not s.StartsWith("Fillet")).Count()
            End Get
        End Property

        ''' <summary>Shape finish component (type 7): its colour, kept as written.</summary>
        Public Property SurfaceColor As Object
        Public Property Transparency As Object
        ''' <summary>Its texture: the image file, and the projection settings by channel (ProjectionType(1) ...), kept
        ''' as written.</summary>
        Public Property TextureFile As String
        Public ReadOnly Property ProjectionType As New Dictionary(Of Integer, Object)
        Public ReadOnly Property PreserveAspectRatio As New Dictionary(Of Integer, Object)
        Public ReadOnly Property ProjectionHeight As New Dictionary(Of Integer, Object)
        Public ReadOnly Property ProjectionWidth As New Dictionary(Of Integer, Object)
        Public ReadOnly Property Flip As New Dictionary(Of Integer, Object)
        Public ReadOnly Property SurfaceFinish As Node
            Get
                Return Me
            End Get
        End Property

        Public Overridable Sub Update(Optional force As Object = Nothing)
        End Sub

        ''' <summary>Adds a copy of shape (type, name, box, suppression) to the element that owns this component.</summary>
        Public Function InsertShape(shape As Object) As Element
            Dim src = CType(shape, Element)
            Dim p = OwnerElement
            Dim e = p.Doc.AddShape(p, src.Type, src.Name)
            e.Box = CType(src.Box.Clone(), Double())
            e.Transform = CType(src.Transform.Copy(), MathMatrix)
            e.Suppressed = src.Suppressed
            Return e
        End Function
    End Class

    ''' <summary>A 1-based host collection (components of one type, shapes, selections): Item/Add/Count/Remove.</summary>
    Public Class ItemList
        Implements IEnumerable
        Private ReadOnly m_owner As Node
        Private ReadOnly m_type As Integer
        Private ReadOnly m_components As Boolean
        Public ReadOnly Items As New List(Of Object)
        Public Sub New(owner As Node, type As Integer, components As Boolean)
            m_owner = owner : m_type = type : m_components = components
        End Sub
        Public Sub New(items As IEnumerable(Of Object))
            Me.Items.AddRange(items)
        End Sub
        Private Function Current() As List(Of Object)
            If m_components OrElse m_owner Is Nothing Then Return Items
            Dim e = m_owner.OwnerElement
            Return e.Children.Where(Function(c) m_type = 0 OrElse c.Type = m_type).Cast(Of Object).ToList()
        End Function
        Default Public ReadOnly Property Item(index As Object) As Object
            Get
                Dim i = CInt(index)
                Dim l = Current()
                If m_components Then
                    While l.Count < i
                        l.Add(New Node(m_owner, m_type))
                    End While
                End If
                Return If(i >= 1 AndAlso i <= l.Count, l(i - 1), Nothing)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Current().Count
            End Get
        End Property
        Public Function Add(Optional arg As Object = Nothing) As Object
            If m_components AndAlso m_type = 0 AndAlso arg IsNot Nothing Then Return m_owner.Components(CInt(arg)).Add()
            If m_components Then
                Dim n As New Node(m_owner, m_type)
                If arg IsNot Nothing Then n.ClassID = CStr(arg)
                Items.Add(n) : Return n
            End If
            Dim p = m_owner.OwnerElement
            ' Shapes.Add(shape type) adds a shape of that type; any other argument names the shape.
            If m_type = 0 AndAlso arg IsNot Nothing AndAlso (arg.GetType().IsEnum OrElse TypeOf arg Is Integer) Then Return p.Doc.AddShape(p, CInt(arg), "Shape")
            Return p.Doc.AddShape(p, m_type, If(arg Is Nothing, "Shape", CStr(arg)))
        End Function
        Public Sub Remove(item As Object)
            If TypeOf item Is Element Then
                CType(item, Element).Remove()
            ElseIf (TypeOf item Is Integer OrElse TypeOf item Is Short OrElse TypeOf item Is Long) AndAlso Not m_components AndAlso m_owner IsNot Nothing Then
                CType(Current()(CInt(item) - 1), Element).Remove()
            ElseIf TypeOf item Is Integer OrElse TypeOf item Is Short OrElse TypeOf item Is Long Then
                Items.RemoveAt(CInt(item) - 1)
            Else
                Items.Remove(item)
            End If
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Current().GetEnumerator()
        End Function
    End Class

    ''' <summary>A variable slot that keeps what is written.</summary>
    Public Class VariableSlot
        Public Property Value As Object
        Public Property Expression As String = ""
        Public Property Lock As Boolean
        Public Overrides Function ToString() As String
            Return If(Expression <> "", Expression, CStr(If(Value, "")))
        End Function
    End Class

    Partial Public Class Element
        ' ---- late-bound shape view ----
        Public ReadOnly Property TSID As Integer
            Get
                Return If(ParentElement Is Nothing, 0, Id)
            End Get
        End Property
        Public ReadOnly Property SystemID As Integer
            Get
                Return TSID
            End Get
        End Property
        Public ReadOnly Property InstanceShape As Element
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property ChildShapes As ItemList
            Get
                Return New ItemList(Children.Cast(Of Object))
            End Get
        End Property
        Public ReadOnly Property Links As ItemList
            Get
                Return New ItemList(New List(Of Object))
            End Get
        End Property
        Public ReadOnly Property Page As Page
            Get
                Return Doc.Page
            End Get
        End Property
        Public ReadOnly Property Parent As Element
            Get
                Return ParentElement
            End Get
        End Property
        ''' <summary>Surface finish of the shape (late-bound: SurfaceColor, Transparency ... kept as written).</summary>
        Public Shadows ReadOnly Property SurfaceFinish As Node
            Get
                Return Components(7).Item(1)
            End Get
        End Property
        ''' <summary>Plain box extents [minX,minY,minZ,maxX,maxY,maxZ] in the shape's own frame, set by the host.</summary>
        Public Box As Double() = {0, 0, 0, 0, 0, 0}
        Public Sub ResetSizeBox()
        End Sub
        ''' <summary>A turned shape (type 6) takes its box from its profile's points (x = radius, y = axial).</summary>
        Public Overrides Sub Update(Optional force As Object = Nothing)
            If Type <> 6 Then Return
            Dim pts = Components(15).Cast(Of Node).SelectMany(Function(c) c.Profile.Components(3).Cast(Of Node)).SelectMany(Function(s) s.Points).ToList()
            If pts.Count = 0 Then Return
            Dim r = pts.Max(Function(p) Math.Abs(p(0)))
            Box = {-r, -r, pts.Min(Function(p) p(1)), r, r, pts.Max(Function(p) p(1))}
        End Sub
        ''' <summary>A copy of the shape beside it in its parent: type, name, box, transform, components and their
        ''' variables (not profiles); withChildren copies the child shapes the same way.</summary>
        Public Function Copy(Optional withChildren As Boolean = True) As Element
            Return CopyInto(ParentElement, withChildren)
        End Function
        Private Function CopyInto(p As Element, withChildren As Boolean) As Element
            Dim e = p.InsertShape(Me)
            Dim src As New Node(Nothing, Type)
            For Each kv In ComponentLists.Where(Function(c) c.Key <> 23)
                src.ComponentLists(kv.Key) = kv.Value
            Next
            CopyComponents(src, e)
            If withChildren Then
                For Each c In Children.ToList()
                    c.CopyInto(e, True)
                Next
            End If
            Return e
        End Function
        ''' <summary>Moves the shape by (dx, dy, dz).</summary>
        Public Sub Shift(dx As Double, dy As Double, dz As Double, Optional relative As Boolean = False)
            Dim m = Transform
            m.M(12) += dx : m.M(13) += dy : m.M(14) += dz
            Transform = m
        End Sub
        ''' <summary>Turns the shape about its own anchor's X (1), Y (2) or Z (3) axis by angle radians: it stays where it is.</summary>
        Public Sub Rotate(axis As Integer, angle As Double)
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            Dim i = If(axis = 1, 1, 0), j = If(axis = 3, 1, 2)
            Dim r As New MathMatrix()
            r.M(i * 4 + i) = c : r.M(i * 4 + j) = s : r.M(j * 4 + i) = -s : r.M(j * 4 + j) = c
            r.MultiplyBy(Transform)
            Transform = r
        End Sub
        ''' <summary>Mirrors the shape across the plane normal to its X (1), Y (2) or Z (3) axis; the position keeps the mirror (variable 9).</summary>
        Public Sub Mirror(axis As Integer)
            Components(4).Item(1).Variable(9).Value = axis
        End Sub
        ''' <summary>The shape's local Z axis: a part's or an assembly's in global coordinates, any other shape's in its parent's frame.</summary>
        Public Sub GetNormal(ByRef x As Double, ByRef y As Double, ByRef z As Double)
            Dim m = If(Type = 3 OrElse Type = 1, CType(GetTransformToGlobal(), MathMatrix), Transform).M
            x = m(8) : y = m(9) : z = m(10)
        End Sub
        ''' <summary>The surface type (eZSurfaceType) of the shape's one face in the stand-in's body.</summary>
        Public Property FaceType As eZSurfaceType = eZSurfaceType.Z_SURFACE_PLANE
        ''' <summary>Mass analysis: the centre of gravity is the centre of the shape's box, in its parent's frame.</summary>
        Public ReadOnly Property AnalysisData As Object
            Get
                Dim b = LocalBox()
                Dim c = MathMatrix.Apply(Transform, (b(0) + b(3)) / 2, (b(1) + b(4)) / 2, (b(2) + b(5)) / 2, 1)
                Return New With {.CenterOfGravityX = c(0), .CenterOfGravityY = c(1), .CenterOfGravityZ = c(2)}
            End Get
        End Property
        ''' <summary>Shape kernel (EyeShapeKernelTypes: 1 Parasolid, 2 ACIS).</summary>
        Public Property KernelType As Integer = 1
        ''' <summary>Regeneration after each change (kept as written; the stand-in has no geometry to regenerate).</summary>
        Public Property AutoUpdate As Boolean = True
        ''' <summary>Removes the finish of the faces made by one profile curve; the stand-in keeps no per-curve finishes, so nothing is left to remove.</summary>
        Public Sub RemoveSurFinishFromShapeByCurveID(curveID As Integer)
        End Sub
        Public ReadOnly Property SystemName As String
            Get
                Return Name
            End Get
        End Property
        ''' <summary>The 16 values of the transform to the parent, row by row, translation at 12..14 in metres (the system unit).</summary>
        Public Sub GetLocalToParentXform(ByRef values As Object)
            Dim m = Transform.M
            m(12) /= 1000 : m(13) /= 1000 : m(14) /= 1000
            values = m
        End Sub
        ''' <summary>Global axis-aligned extents: the shape's box carried by its transform to global, turns included.</summary>
        Public Function Extents() As Double()
            Return BoxThrough(LocalBox(), CType(GetTransformToGlobal(), MathMatrix))
        End Function
        ''' <summary>The box in the shape's own frame: Box, or for a part or assembly with none, the boxes of its shapes.</summary>
        Public Function LocalBox() As Double()
            If Not Box.All(Function(v) v = 0) OrElse Children.Count = 0 Then Return Box
            Dim all = Children.Select(Function(c) BoxThrough(c.LocalBox(), c.Transform)).ToList()
            Return Enumerable.Range(0, 6).Select(Function(i) If(i < 3, all.Min(Function(x) x(i)), all.Max(Function(x) x(i)))).ToArray()
        End Function
        ''' <summary>The axis-aligned box around the eight corners of box b carried by m.</summary>
        Friend Shared Function BoxThrough(b As Double(), m As MathMatrix) As Double()
            Dim r = {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
            For k = 0 To 7
                Dim p = MathMatrix.Apply(m, b(If((k And 1) = 0, 0, 3)), b(If((k And 2) = 0, 1, 4)), b(If((k And 4) = 0, 2, 5)), 1)
                For i = 0 To 2
                    r(i) = Math.Min(r(i), p(i)) : r(i + 3) = Math.Max(r(i + 3), p(i))
                Next
            Next
            Return r
        End Function
        ''' <summary>The shape whose faces a hit or a body stands for: itself, or a part's first shape when it has no box of its own.</summary>
        Friend Function FaceShape() As Element
            Return If(Box.All(Function(v) v = 0) AndAlso Children.Count > 0, Children(0), Me)
        End Function
        ''' <summary>The transform from this shape's frame into the frame of ancestor (one of its parents, or itself).</summary>
        Friend Function TransformTo(ancestor As Element) As MathMatrix
            Dim m As New MathMatrix(), e = Me
            While e IsNot ancestor AndAlso e IsNot Nothing
                m.MultiplyBy(e.Transform) : e = e.ParentElement
            End While
            Return m
        End Function
        ''' <summary>The global extents of the shape and of each of its feature shapes, one box each.</summary>
        Friend Function Boxes() As IEnumerable(Of Double())
            Return Children.SelectMany(Function(c) c.Boxes()).Concat({Extents()})
        End Function
        ''' <summary>The parts an element stands for: itself, or the parts inside an assembly or group, however deep.</summary>
        Friend Function Parts() As IEnumerable(Of Element)
            If Kind <> eZElementType.Z_ELEMENT_ASSEMBLY AndAlso Type <> 1 Then Return {Me}
            Return Children.SelectMany(Function(c) c.Parts())
        End Function
    End Class

    Partial Public Class SceneDoc
        ''' <summary>Creates a shape (element) of the given EyeShapeTypes value under parent.</summary>
        Public Function AddShape(parent As Element, shapeType As Integer, name As String) As Element
            Dim e = AddElement(parent, eZElementType.Z_ELEMENT_PART, name)
            e.Type = shapeType
            If shapeType = 3 OrElse shapeType = 1 Then e.Components(23).Add()   ' parts and assemblies hold child shapes
            Return e
        End Function
    End Class

    ''' <summary>The late-bound page of a scene: selection, update, interference.</summary>
    Public Class Page
        Public ReadOnly Doc As SceneDoc
        Public Property UpdateCount As Integer
        Public Sub New(doc As SceneDoc)
            Me.Doc = doc
        End Sub
        Public ReadOnly Property Shape As Element
            Get
                Return Doc.Root
            End Get
        End Property
        Public ReadOnly Property Application As StandInApp
            Get
                Return Doc.App
            End Get
        End Property
        Public Function SelectedItems(Optional type As Integer = 0) As ItemList
            Return New ItemList(Doc.Selection.Cast(Of Object))
        End Function
        ''' <summary>Selects a shape or a path of names joined by vbCr; action 1 adds, 2 removes, other values replace.</summary>
        Public Sub SelectItem(item As Object, Optional action As Integer = 0)
            Dim e = TryCast(item, Element)
            If e Is Nothing AndAlso TypeOf item Is String Then e = FindPath(CStr(item))
            If e Is Nothing Then Return
            If action = 2 Then Doc.Selection.Remove(e) : Return
            If action <> 1 Then Doc.Selection.Clear()
            If Not Doc.Selection.Contains(e) Then Doc.Selection.Add(e)
        End Sub
        Public Function FindPath(path As String) As Element
            Dim cur = Doc.Root
            For Each n In path.Split(ChrW(13))
                cur = cur.Children.FirstOrDefault(Function(c) c.Name = n)
                If cur Is Nothing Then Return Nothing
            Next
            Return cur
        End Function
        Public Sub ClearSelectedItems()
            Doc.Selection.Clear()
        End Sub
        Public Sub Update(Optional redraw As Object = Nothing)
            UpdateCount += 1
        End Sub
        Public Sub UpdateDisplay()
        End Sub
        ''' <summary>The page's units (EyeUnits): length (type 2) 0 mm .. 5 yard, angle (type 1) 6 degrees, 7 radians.</summary>
        Public Property LengthUnits As Integer = 0
        Public Property AngleUnits As Integer = 6
        Public ReadOnly Property UnitsEx(unitType As Integer) As Integer
            Get
                Return If(unitType = 1, AngleUnits, LengthUnits)
            End Get
        End Property
        Public ReadOnly Property ActivePane As Pane
            Get
                Return Doc.View
            End Get
        End Property
        ''' <summary>True when the two shapes' extents overlap.</summary>
        Public Function CheckInterference(a As Object, b As Object) As Boolean
            Return Overlap(CType(a, Element), CType(b, Element))
        End Function
        Friend Shared Function Overlap(a As Element, b As Element) As Boolean
            Return Overlap(a.Extents(), b.Extents())
        End Function
        Friend Shared Function Overlap(x As Double(), y As Double()) As Boolean
            For i = 0 To 2
                If x(i) >= y(i + 3) OrElse y(i) >= x(i + 3) Then Return False
            Next
            Return True
        End Function
    End Class


    ''' <summary>A part's body with one face, that of its FaceShape; sphere and cylinder data from that shape's box, in the
    ''' part's own frame, in metres.</summary>
    Public Class Body
        Implements IZBody, IZBodyFace
        Private ReadOnly m_e As Element, m_face As Element
        Public Sub New(e As Element)
            m_e = e : m_face = e.FaceShape()
        End Sub
        Public Function GetBoundingBox() As Object Implements IZBody.GetBoundingBox
            Return m_e.LocalBox()
        End Function
        Public Function GetEdges() As IZArray Implements IZBody.GetEdges
            Return New ZArrayList(m_e.WireEdges())
        End Function
        Public Function GetFaceIds() As Object Implements IZBody.GetFaceIds
            Return New Integer() {1}
        End Function
        Public Sub FindClosestToPoint(p As IZMathPoint, ByRef d As Double, ByRef pp As Object, ByRef t As Object, ByRef s As Integer, ByRef v As Object) Implements IZBody.FindClosestToPoint
        End Sub
        Public ReadOnly Property Type(id As Integer) As eZSurfaceType Implements IZBodyFace.Type
            Get
                Return m_face.FaceType
            End Get
        End Property
        Public Sub GetCylinderData(id As Integer, ByRef isCylinder As Boolean, ByRef center As Object, ByRef axis As Object, ByRef radius As Double) Implements IZBodyFace.GetCylinderData
            Dim b = m_face.Box, m = m_face.TransformTo(m_e)
            isCylinder = m_face.FaceType = eZSurfaceType.Z_SURFACE_CYLINDER
            Dim c = MathMatrix.Apply(m, (b(0) + b(3)) / 2, (b(1) + b(4)) / 2, b(2), 1), a = MathMatrix.Apply(m, 0, 0, 1, 0)
            center = New MathPoint(c(0) / 1000, c(1) / 1000, c(2) / 1000)
            axis = New MathVector(a(0), a(1), a(2))
            radius = (b(3) - b(0)) / 2000
        End Sub
        Public Sub GetSphereData(id As Integer, ByRef isSphere As Boolean, ByRef center As Object, ByRef radius As Double) Implements IZBodyFace.GetSphereData
            Dim b = m_face.Box
            isSphere = m_face.FaceType = eZSurfaceType.Z_SURFACE_SPHERE
            Dim c = MathMatrix.Apply(m_face.TransformTo(m_e), (b(0) + b(3)) / 2, (b(1) + b(4)) / 2, (b(2) + b(5)) / 2, 1)
            center = New MathPoint(c(0) / 1000, c(1) / 1000, c(2) / 1000)
            radius = (b(3) - b(0)) / 2000
        End Sub
    End Class

    ''' <summary>What the user dropped on: nothing, a face or an edge of a shape; its points, directions and normals are
    ''' in the hit part's own frame (Part), as the hook's HitPoint and HitNormal are.</summary>
    Public Class HitElement
        Public Property Shape As Element
        ''' <summary>EyeGeometryTypes value (triSurfacePlane=1, triSurfaceCylinder=2, triCurveCircle=11 ...).</summary>
        Public Property GeometryType As Integer
        Public Property MajorRadius As Double
        Public Property PointX As Double
        Public Property PointY As Double
        Public Property PointZ As Double
        Public Property DirectionX As Double
        Public Property DirectionY As Double
        Public Property DirectionZ As Double = 1
        Public Property NormalX As Double
        Public Property NormalY As Double
        Public Property NormalZ As Double = 1
        Public Property PickPointX As Double
        Public Property PickPointY As Double
        Public Property PickPointZ As Double
        ''' <summary>The id of the hit face in its shape's body.</summary>
        Public Property PersID As Integer = 1
        ''' <summary>The part that owns the hit shape (the nearest part shape above it, else its top-level shape).</summary>
        Public Function Part(Optional topLevel As Boolean = True) As Element
            Dim e = Shape
            While e IsNot Nothing AndAlso e.Type <> 3 AndAlso e.ParentElement IsNot Nothing AndAlso e.ParentElement.ParentElement IsNot Nothing
                e = e.ParentElement
            End While
            Return e
        End Function
    End Class

    ''' <summary>The drag-drop hook a catalogue drop hands to OnDragDrop.../DropHook.</summary>
    Public Class DragDropHook
        Public ReadOnly App As StandInApp
        ''' <summary>EyeHitElementTypes value: 0 none, 2 edge, 3 face.</summary>
        Public Property HitElementType As Integer
        Private ReadOnly m_hit As HitElement
        Public Property RightButtonDown As Boolean
        Public Property HitPoint As Double() = {0, 0, 0}
        Public Property HitNormal As Double() = {0, 0, 1}
        ''' <summary>Where a dropped part lands: the hit part's parent (the scene when nothing was hit).</summary>
        Public Property FastenerParent As Element
        Public ReadOnly ShapePath As ItemList

        Public Sub New(app As StandInApp, hit As HitElement, hitType As Integer)
            Me.App = app : m_hit = hit : HitElementType = hitType
            Dim path As New List(Of Object)
            If hit IsNot Nothing AndAlso hit.Shape IsNot Nothing Then
                Dim e = hit.Shape
                While e IsNot Nothing AndAlso e.ParentElement IsNot Nothing
                    path.Insert(0, e) : e = e.ParentElement
                End While
                HitPoint = {hit.PickPointX, hit.PickPointY, hit.PickPointZ}
                HitNormal = {hit.NormalX, hit.NormalY, hit.NormalZ}
                FastenerParent = hit.Part().ParentElement
            End If
            ShapePath = New ItemList(path)
        End Sub
        Public ReadOnly Property HitElement As HitElement
            Get
                Return m_hit
            End Get
        End Property
        Public ReadOnly Property Application As StandInApp
            Get
                Return App
            End Get
        End Property
        Public ReadOnly Property Page As Page
            Get
                Return App.ActiveScene.Page
            End Get
        End Property
        ''' <summary>The host window's handle: the add-ins own their dialogs with it.</summary>
        Public ReadOnly Property hwnd As Integer
            Get
                Return App.hwnd
            End Get
        End Property
        Public ReadOnly Property HitPointX(Optional level As Integer = 0) As Double
            Get
                Return PointAt(level)(0)
            End Get
        End Property
        Public ReadOnly Property HitPointY(Optional level As Integer = 0) As Double
            Get
                Return PointAt(level)(1)
            End Get
        End Property
        Public ReadOnly Property HitPointZ(Optional level As Integer = 0) As Double
            Get
                Return PointAt(level)(2)
            End Get
        End Property
        ''' <summary>The hit point at level 0 in the hit part's own frame, at level 1 in the fastener parent's (carried by
        ''' GetFastenerParent's matrix), where a dropped part lands.</summary>
        Friend Function PointAt(level As Integer) As Double()
            If level <> 1 Then Return HitPoint
            Dim mtx As Object = Nothing
            GetFastenerParent(mtx)
            Return MathMatrix.Apply(New MathMatrix(mtx), HitPoint(0), HitPoint(1), HitPoint(2), 1)
        End Function
        Public ReadOnly Property HitNormalX(Optional level As Integer = 0) As Double
            Get
                Return HitNormal(0)
            End Get
        End Property
        Public ReadOnly Property HitNormalY(Optional level As Integer = 0) As Double
            Get
                Return HitNormal(1)
            End Get
        End Property
        Public ReadOnly Property HitNormalZ(Optional level As Integer = 0) As Double
            Get
                Return HitNormal(2)
            End Get
        End Property
        ''' <summary>Returns the shape a dropped part lands in and, as 16 doubles, the matrix that carries the hit part's
        ''' frame (that of the hook's points) into it; the identity when nothing was hit.</summary>
        Public Function GetFastenerParent(ByRef matrix As Object) As Element
            Dim p = If(FastenerParent, App.ActiveScene.Root)
            matrix = If(m_hit Is Nothing OrElse m_hit.Shape Is Nothing, New MathMatrix(), m_hit.Part().TransformTo(p)).M.Clone()
            Return p
        End Function
    End Class

End Namespace
