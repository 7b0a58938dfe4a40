Imports Xunit
Imports IronCADStandIn

''' <summary>025 Ixtavan: each ring and groove builder leaves the profile it draws in the stand-in scene.</summary>
Public Class Part025_Tests

    ''' <summary>Calls a builder of the Friend module typeName on a new part (or on a new shape of it for the grooves); returns the shape built.</summary>
    Private Shared Function Build(typeName As String, method As String, ParamArray args() As Object) As Element
        Dim doc = New StandInApp().NewScene()
        Dim part = doc.AddPart("P")
        part.Components(23).Add()
        Dim target As Element = If(method.StartsWith("CreateH"), doc.AddShape(part, 5, "Groove"), part)
        Dim m = Reflection.Assembly.Load("Ixtavan").GetType("Ixtavan." & typeName).GetMethod(method)
        m.Invoke(Nothing, New Object() {target}.Concat(args).ToArray())
        Return part.Children.Single()
    End Function

    Private Shared Function Paths(shape As Element) As List(Of Node)
        Return CType(shape.Components(15).Item(1), Node).Profile.Components(3).Items.Cast(Of Node).ToList()
    End Function

    ''' <summary>A ring: one box body 1.2 thick, sized by the outer diameter, whose first path is a closed outline, plus nHoles circles of radius 1.</summary>
    Private Shared Sub AssertRing(body As Element, nHoles As Integer)
        Assert.Equal("Body", body.Name)
        Assert.Equal(5, body.Type)
        Assert.Equal({15.0, 15.0, 1.2}, {1, 2, 3}.Select(Function(i) CDbl(body.Components(1).Item(1).Variable(i).Value)))
        Dim p = Paths(body)
        Assert.Equal(1 + nHoles, p.Count)
        Assert.Equal(p(0).Points.First(), p(0).Points.Last())
        Assert.All(p.Skip(1), Sub(h) Assert.EndsWith(",1)", h.Segments.Last()))
    End Sub

    <Fact>
    Public Sub ShaftRings()
        AssertRing(Build("GeometryUtils", "CreaShaftExt1to9", 30.0, 20.0, 1.2, 4.0, 3.0, 2.0, 1), 0)   ' lug holes are notches of the outline
        AssertRing(Build("GeometryUtils", "CreaShaftExt10to170", 30.0, 20.0, 1.2, 4.0, 3.0, 2.0, 1), 2)
        Dim body = Build("GeometryUtils", "CreaShaftExtUp170", 30.0, 20.0, 1.2, 4.0, 3.0, 2.0, 2)
        AssertRing(body, 2)
        Assert.Equal(-1.2, CDbl(body.Components(4).Item(1).Variable(3).Value))       ' the other direction lowers the ring
    End Sub

    <Fact>
    Public Sub BoreRings()
        AssertRing(Build("GeometryUtils", "CreaHole1to170", 30.0, 20.0, 1.2, 4.0, 2.0, 1), 2)
        AssertRing(Build("GeometryUtils", "CreaHoleUp170", 30.0, 20.0, 1.2, 4.0, 2.0, 1), 2)
    End Sub

    <Fact>
    Public Sub VAndKRings()
        AssertRing(Build("GeometryUtils", "CreaShaftV", 30.0, 20.0, 1.2, 4.0, 2.0, 1), 2)
        AssertRing(Build("GeometryUtils", "CreaHoleV", 30.0, 20.0, 1.2, 4.0, 2.0, 1), 2)
        Dim k = Build("GeometryUtils", "CreaShaftK", 30.0, 20.0, 1.2, 4.0, 3.0, 2.0, 1)
        AssertRing(k, 2)
        Dim bulges = Paths(k)(0).Segments.Where(Function(sg) sg.StartsWith("Arc")).Skip(1).Select(Function(sg) sg.Split(","c).Last()).ToList()
        Assert.Equal(Enumerable.Reverse(bulges), bulges)                                ' the outline mirrors left to right
        AssertRing(Build("GeometryUtils", "CreaHoleK", 30.0, 20.0, 1.2, 4.0, 2.0, 1), 2)
    End Sub

    <Fact>
    Public Sub InchSeriesRings()
        Dim body = Build("GeometryUtilsEng", "CreateExternal", 20.0, 30.0, 1.2, 1.0, 1)
        AssertRing(body, 2)
        Assert.Equal(1.2, CDbl(body.Components(14).Item(1).Variable(55).Value))
        Dim centre = Paths(body)(2).Points.First()                                     ' hole centres at (+-5.625, -14.98)
        Assert.Equal(5.625, centre(0), 3)
        Assert.Equal(-14.98, centre(1), 2)
        AssertRing(Build("GeometryUtilsEng", "CreateInternal", 20.0, 30.0, 1.2, 1.0, 1), 2)
        AssertRing(Build("GeometryUtilsEng", "CreateLugExternal", 20.0, 30.0, 1.2, 1.0, 1), 0)
    End Sub

    <Fact>
    Public Sub GrooveSectionsCut()
        Dim groove = Build("GeometryUtils", "CreateHShaftSimple", 20.0, 1.1, 0.5, 1)
        Assert.Equal("HSeeger 20", groove.Name)
        Assert.Equal("Start(10,1.1) Line(9.5,1.1) Line(9.5,0) Line(10,0) Line(10,1.1)", String.Join(" ", Paths(groove).Single().Segments))
        Assert.Equal(1, CInt(groove.Components(14).Item(1).Variable(1).Value))          ' subtract
        Dim m = Reflection.Assembly.Load("Ixtavan").GetType("Ixtavan.GeometryUtils").GetMethod("CreateHShaftSimple")
        m.Invoke(Nothing, {groove, 20.0, 1.1, 0.5, 1})
        Assert.Single(Paths(groove))                                                   ' a rebuilt groove keeps one outline
        Assert.Contains("Line(10.5,1.1)", Paths(Build("GeometryUtils", "CreateHHoleSimple", 20.0, 1.1, 0.5, 1)).Single().Segments)
        For Each name In {"CreateHShaftChamfered", "CreateHHoleChamfered"}
            Dim g = Build("GeometryUtils", name, 20.0, 1.1, 0.5, 30.0, 2)
            Assert.Equal(1, CInt(g.Components(14).Item(1).Variable(1).Value))
            Assert.Equal(-1.1, CDbl(CType(g.Components(15).Item(1), Node).Profile.Components(4).Item(1).Variable(3).Value))
        Next
    End Sub

End Class
