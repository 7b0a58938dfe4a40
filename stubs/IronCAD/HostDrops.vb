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

        ''' <summary>A plain block part (sizes along X, Y, Z) at the origin, as a drop target.</summary>
        Public Function AddBlock(scene As SceneDoc, name As String, dx As Double, dy As Double, dz As Double) As Element
            Dim e = scene.AddShape(Nothing, 5, name)
            e.Box = {0, 0, 0, dx, dy, dz}
            Return e
        End Function

        ''' <summary>A plain cylinder part (radius, height along Z, axis through the origin), as a drop target.</summary>
        Public Function AddCylinder(scene As SceneDoc, name As String, radius As Double, height As Double) As Element
            Dim e = scene.AddShape(Nothing, 6, name)
            e.Box = {-radius, -radius, 0, radius, radius, height}
            e.FaceType = eZSurfaceType.Z_SURFACE_CYLINDER
            Return e
        End Function

        ''' <summary>A plain sphere part (radius, centre at the origin), as a drop target.</summary>
        Public Function AddSphere(scene As SceneDoc, name As String, radius As Double) As Element
            Dim e = scene.AddShape(Nothing, 6, name)
            e.Box = {-radius, -radius, -radius, radius, radius, radius}
            e.FaceType = eZSurfaceType.Z_SURFACE_SPHERE
            Return e
        End Function

        ''' <summary>Drop target: the top of a sphere made by AddSphere (spherical face, normal +Z).</summary>
        Public Function SphereFace(sphere As Element) As DragDropHook
            Dim b = sphere.Extents()
            Dim h As New HitElement With {.Shape = sphere, .GeometryType = 3, .MajorRadius = (b(3) - b(0)) / 2,
                .PointX = (b(0) + b(3)) / 2, .PointY = (b(1) + b(4)) / 2, .PointZ = (b(2) + b(5)) / 2,
                .NormalX = 0, .NormalY = 0, .NormalZ = 1, .PickPointX = (b(0) + b(3)) / 2, .PickPointY = (b(1) + b(4)) / 2, .PickPointZ = b(5)}
            Return New DragDropHook(sphere.Doc.App, h, 3)
        End Function

        ''' <summary>Drop target: empty space at (x, y, z).</summary>
        Public Function EmptySpace(app As StandInApp, x As Double, y As Double, z As Double) As DragDropHook
            Dim h As New HitElement With {.PickPointX = x, .PickPointY = y, .PickPointZ = z, .PointX = x, .PointY = y, .PointZ = z}
            Dim hook As New DragDropHook(app, Nothing, 0)
            hook.HitPoint = {x, y, z}
            Return hook
        End Function

        ''' <summary>Drop target: the top circular edge of a cylinder made by AddCylinder (radius, centre, axis).</summary>
        Public Function CylinderEdge(cyl As Element) As DragDropHook
            Dim b = cyl.Extents()
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2
            Dim h As New HitElement With {.Shape = cyl, .GeometryType = 11, .MajorRadius = (b(3) - b(0)) / 2,
                .PointX = cx, .PointY = cy, .PointZ = b(5), .DirectionX = 0, .DirectionY = 0, .DirectionZ = 1,
                .NormalX = 0, .NormalY = 0, .NormalZ = 1, .PickPointX = b(3), .PickPointY = cy, .PickPointZ = b(5)}
            Return New DragDropHook(cyl.Doc.App, h, 2)
        End Function

        ''' <summary>Drop target: the side (revolved) face of a cylinder made by AddCylinder: a point half way up
        ''' on the +X side, radial normal, the axis as direction, the radius as MajorRadius.</summary>
        Public Function CylinderFace(cyl As Element) As DragDropHook
            Dim b = cyl.Extents()
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2, z = (b(2) + b(5)) / 2
            Dim h As New HitElement With {.Shape = cyl, .GeometryType = 2, .MajorRadius = (b(3) - b(0)) / 2,
                .PointX = cx, .PointY = cy, .PointZ = b(2), .DirectionX = 0, .DirectionY = 0, .DirectionZ = 1,
                .NormalX = 1, .NormalY = 0, .NormalZ = 0, .PickPointX = b(3), .PickPointY = cy, .PickPointZ = z}
            Return New DragDropHook(cyl.Doc.App, h, 3)
        End Function

        ''' <summary>Drop target: the top planar face of a block (point = face centre, normal +Z).</summary>
        Public Function BlockTopFace(block As Element) As DragDropHook
            Dim b = block.Extents()
            Dim cx = (b(0) + b(3)) / 2, cy = (b(1) + b(4)) / 2
            Dim h As New HitElement With {.Shape = block, .GeometryType = 1, .PointX = cx, .PointY = cy, .PointZ = b(5),
                .NormalX = 0, .NormalY = 0, .NormalZ = 1, .PickPointX = cx, .PickPointY = cy, .PickPointZ = b(5)}
            Return New DragDropHook(block.Doc.App, h, 3)
        End Function

        ''' <summary>A catalogue drop: creates the ProgId's class and calls methodName(hook), or DropHook(shape, hook)
        ''' with a new shape in the scene when methodName is "DropHook". Returns the created object.</summary>
        Public Function Drop(app As StandInApp, progId As String, methodName As String, target As DragDropHook) As Object
            Dim o = HostTypes.Create(progId)
            If o Is Nothing Then Throw New ArgumentException("No class for " & progId)
            If String.Equals(methodName, "DropHook", StringComparison.OrdinalIgnoreCase) Then
                Dim shape = app.ActiveScene.AddShape(If(target.FastenerParent, Nothing), 3, progId)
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
