' CAD host stand-in: what the start does for the user - finds add-in classes by ProgId/name, loads add-in
' servers, offers drop targets, performs catalogue drops and double-clicks. Tests call the same entries.
Imports System.Reflection
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Public Module HostTypes
        ''' <summary>Finds a class by ProgId attribute, full name or GUID among the loaded assemblies and the
        ''' assemblies beside this one (there is no COM registry here).</summary>
        Public Function Find(progIdOrName As String) As Type
            Dim dir = IO.Path.GetDirectoryName(GetType(HostTypes).Assembly.Location)
            For Each f In IO.Directory.GetFiles(dir, "*.dll").Concat(IO.Directory.GetFiles(dir, "*.exe"))
                Dim n = IO.Path.GetFileNameWithoutExtension(f)
                If AppDomain.CurrentDomain.GetAssemblies().Any(Function(a) a.GetName().Name = n) Then Continue For
                Try
                    Assembly.LoadFrom(f)
                Catch
                End Try
            Next
            Dim key = progIdOrName.Trim("{"c, "}"c)
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                Dim types As Type()
                Try
                    types = a.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                Catch
                    Continue For
                End Try
                For Each t In types
                    If Not t.IsClass Then Continue For
                    Dim p = t.GetCustomAttribute(Of Runtime.InteropServices.ProgIdAttribute)()
                    Dim g = t.GetCustomAttribute(Of Runtime.InteropServices.GuidAttribute)()
                    If String.Equals(t.FullName, progIdOrName, StringComparison.OrdinalIgnoreCase) OrElse
                       (p IsNot Nothing AndAlso String.Equals(p.Value, progIdOrName, StringComparison.OrdinalIgnoreCase)) OrElse
                       (g IsNot Nothing AndAlso String.Equals(g.Value, key, StringComparison.OrdinalIgnoreCase)) Then Return t
                Next
            Next
            Return Nothing
        End Function

        Public Function Create(progIdOrName As String) As Object
            Dim t = Find(progIdOrName)
            Return If(t Is Nothing, Nothing, Activator.CreateInstance(t))
        End Function
    End Module

    Public Module HostDrops
        ''' <summary>Creates the add-in server and calls InitSelf with a new site; returns the site (its Commands).</summary>
        Public Function LoadAddin(app As StandInApp, progId As String) As AddinSite
            Dim server = CType(HostTypes.Create(progId), IZAddinServer)
            Dim site As New AddinSite(app) With {.Server = server}
            server.InitSelf(site)
            Return site
        End Function

        ''' <summary>A plain block part (sizes along X, Y, Z) at the origin, as a drop target: a part whose history holds
        ''' one extruded block shape, as the host makes a block dropped in the scene.</summary>
        Public Function AddBlock(scene As SceneDoc, name As String, dx As Double, dy As Double, dz As Double) As Element
            Dim p = scene.AddShape(Nothing, 3, name), e = scene.AddShape(p, 5, "Block")
            e.Box = {0, 0, 0, dx, dy, dz}
            e.Reset(True) : p.Reset(True)
            Return p
        End Function

        ''' <summary>A plain cylinder part (radius, height along Z, axis through the origin), as a drop target: a part
        ''' holding one turned cylinder shape.</summary>
        Public Function AddCylinder(scene As SceneDoc, name As String, radius As Double, height As Double) As Element
            Dim p = scene.AddShape(Nothing, 3, name)
            Dim e = scene.AddShape(p, 6, "Cylinder")
            e.Box = {-radius, -radius, 0, radius, radius, height}
            e.FaceType = eZSurfaceType.Z_SURFACE_CYLINDER
            e.Reset(True) : p.Reset(True)
            Return p
        End Function

        ''' <summary>A plain sphere part (radius, centre at the origin), as a drop target.</summary>
        Public Function AddSphere(scene As SceneDoc, name As String, radius As Double) As Element
            Dim e = scene.AddShape(Nothing, 6, name)
            e.Box = {-radius, -radius, -radius, radius, radius, radius}
            e.FaceType = eZSurfaceType.Z_SURFACE_SPHERE
            Return e
        End Function

        ''' <summary>A hit on target (a shape, or a part holding its shape): the hit shape, its box and the matrix that
        ''' carries its frame into the hit part's, where the hook's points are given.</summary>
        Private Function Hit(target As Element, geometryType As Integer, ByRef b As Double(), ByRef m As MathMatrix) As HitElement
            Dim s = target.FaceShape()
            Dim h As New HitElement With {.Shape = s, .GeometryType = geometryType}
            b = s.Box : m = s.TransformTo(h.Part())
            Return h
        End Function

        ''' <summary>Sets the hit's point, direction, normal and pick point: shape-frame values carried by m.</summary>
        Private Function Place(h As HitElement, m As MathMatrix, pt As Double(), dir As Double(), n As Double(), pick As Double()) As HitElement
            Dim a = MathMatrix.Apply(m, pt(0), pt(1), pt(2), 1), d = MathMatrix.Apply(m, dir(0), dir(1), dir(2), 0)
            Dim v = MathMatrix.Apply(m, n(0), n(1), n(2), 0), k = MathMatrix.Apply(m, pick(0), pick(1), pick(2), 1)
            h.PointX = a(0) : h.PointY = a(1) : h.PointZ = a(2) : h.DirectionX = d(0) : h.DirectionY = d(1) : h.DirectionZ = d(2)
            h.NormalX = v(0) : h.NormalY = v(1) : h.NormalZ = v(2) : h.PickPointX = k(0) : h.PickPointY = k(1) : h.PickPointZ = k(2)
            Return h
        End Function

        ''' <summary>Drop target: the top of a sphere made by AddSphere (spherical face, normal along its Z).</summary>
        Public Function SphereFace(sphere As Element) As DragDropHook
            Dim b As Double() = Nothing, m As MathMatrix = Nothing
            Dim h = Hit(sphere, 3, b, m)
            h.MajorRadius = (b(3) - b(0)) / 2
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2
            Return New DragDropHook(sphere.Doc.App, Place(h, m, {cx, cy, (b(2) + b(5)) / 2}, {0, 0, 1}, {0, 0, 1}, {cx, cy, b(5)}), 3)
        End Function

        ''' <summary>Drop target: empty space at (x, y, z) in the scene.</summary>
        Public Function EmptySpace(app As StandInApp, x As Double, y As Double, z As Double) As DragDropHook
            Dim hook As New DragDropHook(app, Nothing, 0)
            hook.HitPoint = {x, y, z}
            Return hook
        End Function

        ''' <summary>Drop target: the top circular edge of a cylinder made by AddCylinder (radius, centre, axis), the pick
        ''' point on its +X side.</summary>
        Public Function CylinderEdge(cyl As Element) As DragDropHook
            Dim b As Double() = Nothing, m As MathMatrix = Nothing
            Dim h = Hit(cyl, 11, b, m)
            h.MajorRadius = (b(3) - b(0)) / 2
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2
            Return New DragDropHook(cyl.Doc.App, Place(h, m, {cx, cy, b(5)}, {0, 0, 1}, {0, 0, 1}, {b(3), cy, b(5)}), 2)
        End Function

        ''' <summary>Drop target: the side (revolved) face of a cylinder made by AddCylinder: a point half way up
        ''' on the +X side, radial normal, the axis as direction, the radius as MajorRadius.</summary>
        Public Function CylinderFace(cyl As Element) As DragDropHook
            Dim b As Double() = Nothing, m As MathMatrix = Nothing
            Dim h = Hit(cyl, 2, b, m)
            h.MajorRadius = (b(3) - b(0)) / 2
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2
            Return New DragDropHook(cyl.Doc.App, Place(h, m, {cx, cy, b(2)}, {0, 0, 1}, {1, 0, 0}, {b(3), cy, (b(2) + b(5)) / 2}), 3)
        End Function

        ''' <summary>Drop target: the top planar face of a block (point = face centre, normal along its Z).</summary>
        Public Function BlockTopFace(block As Element) As DragDropHook
            Dim b As Double() = Nothing, m As MathMatrix = Nothing
            Dim h = Hit(block, 1, b, m)
            Dim c = {(b(0) + b(3)) / 2, (b(1) + b(4)) / 2, b(5)}
            Return New DragDropHook(block.Doc.App, Place(h, m, c, {0, 0, 1}, {0, 0, 1}, c), 3)
        End Function

        ''' <summary>The catalogue's feature entries (holes): dropped on a part they go into it; every other entry is a part.</summary>
        Public ReadOnly FeatureEntries As String() = {"Holes.HoleSimple", "Holes.HoleNPT"}

        ''' <summary>The shape a catalogue drop adds for progId, at the drop point: a feature (a turned shape) in the part
        ''' it was dropped on, or a part beside the target, in the hit part's parent.</summary>
        Public Function DroppedShape(app As StandInApp, progId As String, target As DragDropHook) As Element
            Dim part = If(target.HitElement Is Nothing OrElse target.HitElement.Shape Is Nothing, Nothing, target.HitElement.Part())
            Dim feature = part IsNot Nothing AndAlso FeatureEntries.Contains(progId, StringComparer.OrdinalIgnoreCase)
            Dim mtx As Object = Nothing
            Dim parent = If(feature, part, target.GetFastenerParent(mtx))
            Dim shape = app.ActiveScene.AddShape(parent, If(feature, 6, 3), progId)
            Dim p = target.PointAt(If(feature, 0, 1))
            shape.Shift(p(0), p(1), p(2))
            Return shape
        End Function

        ''' <summary>A catalogue drop: creates the ProgId's class and calls methodName(hook), or DropHook(shape, hook)
        ''' with the dropped shape (DroppedShape) when methodName is "DropHook". Returns the created object.</summary>
        Public Function Drop(app As StandInApp, progId As String, methodName As String, target As DragDropHook) As Object
            Dim o = HostTypes.Create(progId)
            If o Is Nothing Then Throw New ArgumentException("No class for " & progId)
            If String.Equals(methodName, "DropHook", StringComparison.OrdinalIgnoreCase) Then
                Dim shape = DroppedShape(app, progId, target)
                shape.Components(43).Item(1).Variable(1).Value = progId
                CallByName(o, methodName, CallType.Method, shape, target)
            Else
                CallByName(o, methodName, CallType.Method, target)
            End If
            Return o
        End Function

        ''' <summary>The drop of a catalogue entry: its shape goes into the scene and the class its add-on component
        ''' names gets DropHook(shape, target).</summary>
        Public Function DropEntry(app As StandInApp, entry As CatalogEntry, target As DragDropHook) As Object
            Dim shape = entry.Shape
            Dim p = If(target.FastenerParent, app.ActiveScene.Root)
            shape.ParentElement = p : p.Children.Add(shape) : app.ActiveScene.ById(shape.Id) = shape
            Dim id As String = Nothing
            For Each c As Node In shape.Components(43)
                id = If(c.ClassID, CStr(c.Variable(1).Value))
            Next
            Dim o = HostTypes.Create(id)
            CallByName(o, "DropHook", CallType.Method, shape, target)
            Return o
        End Function

        ''' <summary>A double-click on a shape: creates the class its add-on component (triAddOn=43) names by
        ''' ClassID/ProgId and calls DblClick(shape, x, y).</summary>
        Public Function DblClick(shape As Element, Optional x As Integer = 0, Optional y As Integer = 0) As Object
            Dim id As String = Nothing
            For Each c As Node In shape.Components(43)
                id = If(c.ClassID, CStr(c.Variable(1).Value))
                If Not String.IsNullOrEmpty(id) Then Exit For
            Next
            If String.IsNullOrEmpty(id) Then Return Nothing
            Dim o = HostTypes.Create(id)
            If o IsNot Nothing Then CallByName(o, "DblClick", CallType.Method, shape, x, y)
            Return o
        End Function
    End Module

End Namespace
