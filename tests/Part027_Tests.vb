Imports Xunit
Imports IronCADStandIn

''' <summary>027 LorraRia: the catalogue drop tools' work on shapes, each called just behind its licence check.</summary>
Public Class Part027_Tests
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()
    ''' <summary>
    ''' One ShapeUtils instance serves every call that Behind makes in a test.
    ''' </summary>
    Private ReadOnly Tools As New LorraRia.ShapeUtils()

    ''' <summary>Calls the ShapeUtils member the drop runs behind its licence check; returns args (ByRef results).</summary>
    Private Function Behind(name As String, ParamArray args As Object()) As Object()
        Using New ModalCloser()
            ' The method is found by name alone, so an overloaded name throws an ambiguity error
            ' and a missing one fails on Invoke. Errors inside the method arrive wrapped in
            ' TargetInvocationException.
            GetType(LorraRia.ShapeUtils).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(Tools, args)
        End Using
        ' Invoke writes ByRef parameters back into the same array, so callers read counts from the
        ' returned elements.
        Return args
    End Function

    ''' <summary>A part holding one extruded shape (type 5) of the given box in its history (in the scene, or in parent).</summary>
    Private Function PartWithBlock(name As String, box As Double(), Optional parent As Element = Nothing) As Element
        Dim part = Doc.AddShape(If(parent, Doc.Root), 3, name)
        Dim block = Doc.AddShape(part, 5, name & "Block")
        ' The box is set on the block and not on the part, so tests that fit or read sizes see the
        ' shape's extent.
        block.Box = box
        Return part
    End Function

    <Fact>
    Public Sub ToggleSolidToHole_TurnsASolidIntoAHoleAndBack()
        Dim block = Doc.AddShape(Doc.Root, 5, "Block")
        Dim sel As New ItemList({block})
        ' A second call on the same selection must restore the original state, so the tool toggles
        ' rather than always setting one mode.
        Behind("TransformShapesSolidToHole", sel, False)
        Assert.Equal(1, CInt(block.Components(14).Item(1).Variable(1).Value))      ' triSubtract
        Behind("TransformShapesSolidToHole", sel, False)
        Assert.Equal(0, CInt(block.Components(14).Item(1).Variable(1).Value))      ' triUnite
    End Sub

    <Fact>
    Public Sub JoinShapes_PutsTheSelectedPartsShapesIntoOneNewPart()
        Dim a = PartWithBlock("A", {0, 0, 0, 1, 1, 1}), b = PartWithBlock("B", {2, 0, 0, 3, 1, 1})
        ' The second SelectItem must leave A selected as well, since both parts' blocks are
        ' expected in the joined part.
        Doc.Page.SelectItem(a) : Doc.Page.SelectItem(b, 1)
        Behind("JoinSelected", HostDrops.EmptySpace(App, 0, 0, 0))     ' the Join Shapes drop
        ' Both source parts are gone from the root, which leaves only the new type 3 part, holding
        ' the blocks in selection order.
        Dim joined = Doc.Root.Children.Single()
        Assert.Equal(3, joined.Type)
        Assert.Equal({"ABlock", "BBlock"}, joined.Children.Select(Function(c) c.Name).ToArray())
    End Sub

    <Fact>
    Public Sub SplitShapes_MovesEachSelectedShapeIntoAPartOfItsOwn()
        Dim asm = Doc.AddAssembly("Asm")
        Dim a = PartWithBlock("A", {0, 0, 0, 1, 1, 1}, asm)
        Dim blk = a.Children.Single()
        Behind("SplitIntelliShapes", New ItemList({blk}), False)
        ' Only one child remains, so the original part A, emptied by the move, has been removed.
        Dim part = asm.Children.Single()                                        ' the emptied part goes
        Assert.NotSame(a, part)
        Assert.Equal("ABlock", part.Children.Single().Name)
    End Sub

    <Fact>
    Public Sub SplitShapes_LeavesASelectedShapeItCannotMoveInItsPart()
        Dim asm = Doc.AddAssembly("Asm")
        Dim a = PartWithBlock("A", {0, 0, 0, 1, 1, 1}, asm)
        ' A type 10 shape added after the block is the one the split must leave where it is.
        Dim bevel = Doc.AddShape(a, 10, "Bevel")                                ' an edge bevel: not moved
        Behind("SplitIntelliShapes", New ItemList({a.Children(0), bevel}), False)
        Assert.Equal({"Bevel"}, a.Children.Select(Function(c) c.Name).ToArray())
        Assert.Equal("ABlock", asm.Children.Single(Function(c) c IsNot a).Children.Single().Name)
    End Sub

    <Fact>
    Public Sub RemoveAddOn_RemovesTheShapesAddOn()
        Dim p = Doc.AddPart("P")
        ' Writing this variable is what gives the part an add-on entry in component 43.
        p.Components(43).Item(1).Variable(1).Value = "Some.AddOn"
        Behind("RemoveAddon", p)
        Assert.Equal(0, p.Components(43).Count)
    End Sub

    <Fact>
    Public Sub SetSmoothness_ReachesEveryPartOfAnAssembly()
        Dim asm = Doc.AddAssembly("Asm"), p1 = Doc.AddPart("P1", asm), p2 = Doc.AddPart("P2", asm)
        Dim r = Behind("ApplySmoothness", asm, 70, 0)
        ' With an assembly and two parts the count is 2, so only parts are counted here.
        Assert.Equal(2, CInt(r(2)))
        Assert.Equal({70, 70}, {p1.FacetSurfaceSmoothness, p2.FacetSurfaceSmoothness})
    End Sub

    <Fact>
    Public Sub SetIncludeInBOM_ExcludesTheAssemblyAndItsParts()
        Dim asm = Doc.AddAssembly("Asm"), p1 = Doc.AddPart("P1", asm)
        Dim r = Behind("SetIncludeInBOMStatus", asm, False, 0L)
        ' Here the count is 2 for one assembly and one part, so the assembly itself is counted.
        Assert.Equal(2L, CLng(r(2)))
        ' Or is the non-short-circuit Boolean operator, so the check fails if either flag is still
        ' set.
        Assert.False(asm.IncludedInBOM Or p1.IncludedInBOM)
    End Sub

    <Fact>
    Public Sub ResetSizeBox_FitsEachPartsSizeboxToItsShape()
        Dim asm = Doc.AddAssembly("Asm"), p = Doc.AddPart("P", asm)
        p.Box = {0, 0, 0, 0.1, 0.2, 0.3}
        Dim r = Behind("ResetSizebox", asm, 0L)
        Assert.Equal(1L, CLng(r(1)))
        ' The Z extent 0.3 of the shape's box lands in variable 3 of the sizebox, compared to 9
        ' decimal places.
        Assert.Equal(0.3, CDbl(p.Components(1).Item(1).Variable(3).Value), 9)
    End Sub

    <Theory>
    <InlineData("PlaceTriBallOnCOG", False), InlineData("PlaceTriBallOnCOG", True), InlineData("PlaceSphereOnCOG", False), InlineData("PlaceSphereOnCOG", True)>
    Public Sub PlaceOnCOG_PutsTheTriBallOrSphereAtATurnedPartsCentreInItsFrame(entry As String, inAssembly As Boolean)
        Dim p = HostDrops.AddBlock(Doc, "P", 100, 60, 20)                         ' centre (50,30,10) in its frame
        ' The shift and quarter turn must not change the expected values, which are the centre in
        ' the part's own frame.
        p.Shift(250, -120, 60) : p.Rotate(2, Math.PI / 2)
        If inAssembly Then                                                       ' in an assembly moved and turned
            Dim asm = Doc.AddAssembly("Asm") : asm.AddChild(p) : asm.Shift(-300, 150, 40) : asm.Rotate(1, Math.PI / 2)
        End If
        Behind(entry, HostDrops.BlockTopFace(p))                                 ' dropped on the part, nothing selected
        ' The tri-ball case reads component 17 of the part, and the sphere case reads the position
        ' of a child named "Sphere".
        Dim at = If(entry = "PlaceTriBallOnCOG", p.Components(17).Item(1), p.Children.Single(Function(c) c.Name = "Sphere").Components(4).Item(1))
        Assert.Equal({50.0, 30.0, 10.0}, Enumerable.Range(1, 3).Select(Function(i) Math.Round(CDbl(at.Variable(i).Value), 6)).ToArray())
    End Sub

    <Fact>
    Public Sub PlaceSphereOnCOG_OfASelectedAssembly_PutsTheMarkerInItAtItsCentre()
        Dim p = HostDrops.AddBlock(Doc, "P", 100, 60, 20)
        Dim asm = Doc.AddAssembly("Asm") : asm.AddChild(p) : asm.Shift(-300, 150, 40) : asm.Rotate(1, Math.PI / 2)
        Doc.Page.SelectItem(asm)
        Behind("PlaceSphereOnCOG", HostDrops.BlockTopFace(p))
        ' The marker is placed in the selected assembly, not in the part it was dropped on, and
        ' its global transform is read.
        Dim m = CType(asm.Children.Single(Function(c) c.Name = "CenterOfGravity").GetTransformToGlobal(), MathMatrix).M
        Assert.Equal({-250.0, 140.0, 70.0}, {Math.Round(m(12), 6), Math.Round(m(13), 6), Math.Round(m(14), 6)})
    End Sub

    <Fact>
    Public Sub ConfigUsingCustomData_LeavesOnlyTheListedPartsUnsuppressedAndNamesTheConfiguration()
        Dim asm = Doc.AddAssembly("Asm"), p1 = Doc.AddPart("P1", asm), p2 = Doc.AddPart("P2", asm)
        ' The Ids listed are the parts to keep. P2 is not listed, so the configuration suppresses
        ' it.
        Behind("CreateConfigUsingCustomData", Doc, "Steel only", New Integer() {p1.Id})
        Dim cfg = Doc.Configurations.Single(Function(c) c.Name = "Steel only")
        Assert.Equal({p2.Id}, cfg.SuppressedIds.ToArray())
        ' Creating the configuration does not apply it to the scene shown.
        Assert.False(p2.Suppressed)                                            ' the scene is shown as before
    End Sub
End Class
