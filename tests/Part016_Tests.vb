Imports Xunit
Imports IronCADStandIn

''' <summary>016 IPRODrill: drill shapes cut holes into the parts they touch, and the holes are removed again.</summary>
Public Class Part016_Tests

    ''' <summary>A group G holding part A with a drill shape that runs out of A into the parts B (+X) and C (-X), which only the drill touches.</summary>
    Private Class Scene
        Public ReadOnly App As New StandInApp()
        Public ReadOnly Doc As SceneDoc = App.NewScene()
        Public G, A, B, C, Drill As Element
        Public Sub New(Optional drillName As String = "DRILL1", Optional bName As String = "B")
            G = Doc.AddAssembly("G") : G.Type = 1
            ' A spans X 0 to 10, B spans 11 to 20 and C spans -10 to -1, so B and C do not touch
            ' A. The drill's X -5 to 15, at Y and Z 4 to 6, reaches into both of them.
            A = AddPart("A", {0, 0, 0, 10, 10, 10})
            B = AddPart(bName, {11, 0, 0, 20, 10, 10})
            C = AddPart("C", {-10, 0, 0, -1, 10, 10})
            Drill = Doc.AddShape(A, 5, drillName) : Drill.Box = {-5, 4, 4, 15, 6, 6}
        End Sub
        Private Function AddPart(name As String, box As Double()) As Element
            Dim p = Doc.AddPart(name, G)
            p.Type = 3 : p.Box = box : p.Components(23).Add()
            Return p
        End Function
    End Class

    Private Shared Function Holes(part As Element) As List(Of Element)
        Return part.Children.Where(Function(c) c.Name = "Hole").ToList()
    End Function

    ''' <summary>The drop's work behind its licence check: the fields the entry sets, then the drill run on target.</summary>
    Private Shared Function Drop(s As Scene, target As Object, Optional onShown As Action(Of IPRODrill.dlgDrillStatus) = Nothing) As IPRODrill.dlgDrillStatus
        ' The ten private fields link the drill to the app, the page and the status dialog's
        ' controls. The working flag starts set to True.
        Dim d As New IPRODrill.IPRODrill()
        Dim dlg As New IPRODrill.dlgDrillStatus With {.IPRODrill = d}
        Dim values As New Dictionary(Of String, Object) From {
            {"m_cIZBaseApp", s.App}, {"m_objPage", s.Doc.Page}, {"m_dlgDrillStatus", dlg}, {"m_bPRODrillIsWorking", True},
            {"m_cProgressBar", dlg.ProgressBar}, {"m_cLblDrillCount", dlg.lblDrillingElms}, {"m_cLblHolesCount", dlg.lblHoles},
            {"m_clblStatus", dlg.tsLblStatus}, {"m_cLblAcisWarning", dlg.lblAcisPart}, {"m_cErrProvider", dlg.ErrorProvider}}
        For Each kv In values
            GetType(IPRODrill.IPRODrill).GetField(kv.Key, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(d, kv.Value)
        Next
        dlg.Show()
        ' The hook runs after Show and before the drill runs, so a test can attach handlers to the
        ' dialog first.
        onShown?.Invoke(dlg)
        ' elaborateDrill takes the element to work on as its only argument.
        Invoke(d, "elaborateDrill", target)
        Return dlg
    End Function

    Private Shared Sub Invoke(d As IPRODrill.IPRODrill, name As String, arg As Object)
        GetType(IPRODrill.IPRODrill).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {arg})
    End Sub

    <Fact>
    Public Sub DropDrillsBothTouchingPartsAndASecondDropRemovesTheHoles()
        Dim s As New Scene()
        ' One drill produces two holes, one in B and one in C, and the dialog arms its auto-close
        ' timer.
        Dim dlg = Drop(s, s.Doc.Page.Shape)                                    ' nothing selected: the whole page
        Assert.Equal(1, dlg.NumberOfDrillingElements)
        Assert.Equal("2", dlg.lblHoles.Text)
        Assert.True(dlg.TimerAutoClose.Enabled)
        For Each part In {s.B, s.C}
            Dim hole = Holes(part).Single()
            Assert.Equal(1, CInt(hole.Components(14).Item(1).Variable(1).Value))       ' subtract
            Dim tag As Object = hole.Components(34).Item(1)
            Assert.Equal("PRODrillHole", tag.Variable(2, 1).Value)
            ' The tag stores the drilling part's TSID and an ID that GetIDData reproduces from the
            ' hole.
            Assert.Equal(s.A.TSID, CInt(tag.Variable(1, 0).Value))
            Assert.Equal(tag.Variable(2, 2).Value, New IPRODrill.IPRODrill().GetIDData(hole))
        Next
        Assert.Empty(Holes(s.A))
        ' The drill shape is suppressed after it cuts.
        Assert.True(s.Drill.Suppressed)
        dlg.Close()

        Dim d As New IPRODrill.IPRODrill()
        ' Only the page field is set before the holes are removed, and that is enough for the
        ' removal to clear B and C.
        GetType(IPRODrill.IPRODrill).GetField("m_objPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(d, s.Doc.Page)
        Invoke(d, "RemoveDrillHoles", s.Doc.Page.Shape)
        Assert.Empty(Holes(s.B))
        Assert.Empty(Holes(s.C))
    End Sub

    <Fact>
    Public Sub CancelAfterTheFirstHoleRestoresTheFeaturesTheRunSuppressed()
        Dim s As New Scene()
        Dim fillet = s.Doc.AddElement(s.C, interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FEATURE_COMPOUND, "Fillet") : fillet.Type = 5
        ' Cancel is pressed the first time the hole count changes.
        Drop(s, s.G, Sub(dlg) AddHandler dlg.lblHoles.TextChanged, Sub() dlg.btnCancel.PerformClick())   ' the user cancels once the first hole is counted
        ' Only B has a hole, so B was drilled before C, and the run stopped before reaching C.
        Assert.Single(Holes(s.B))
        Assert.Empty(Holes(s.C))
        ' The fillet in C is no longer suppressed, and its name is unchanged.
        Assert.False(fillet.Suppressed)
        Assert.Equal("Fillet", fillet.Name)
    End Sub

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        Dim s As New Scene()
        Using c As New ModalCloser()
            Call New IPRODrill.IPRODrill().OnDragDropStartDrillElaboration(New DragDropHook(s.App, Nothing, 0))
        End Using
        ' After the refused drop, no hole is cut.
        Assert.Empty(Holes(s.B))
    End Sub

    <Fact>
    Public Sub ApplyAndRemoveHolesOfOneDrillingPart()
        Dim s As New Scene()
        Dim d As New IPRODrill.IPRODrill()
        ' The Nothing entry is passed over, and C is not drilled because it is not in the list.
        d.ApplyDrillHoles(s.A, {s.B, Nothing})
        Assert.Single(Holes(s.B))
        Assert.Empty(Holes(s.C))
        ' Removal goes by the drilling part A and takes away B's hole.
        d.RemoveDrillHolesCreatedByTShape(s.A)
        Assert.Empty(Holes(s.B))
    End Sub

    <Fact>
    Public Sub UnderscorePartIsDrilledOnlyByPlusDrills()
        Dim s As New Scene(bName:="_B")
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        ' A part whose name starts with "_" is skipped by the plain DRILL1.
        Assert.Empty(Holes(s.B))
        s = New Scene(drillName:="DRILL+1", bName:="_B")
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        ' A "+" in the drill name drills the "_" part.
        Assert.Single(Holes(s.B))
    End Sub

    <Fact>
    Public Sub NumberedDrillsKeepToTheirAssembly()
        ' "#1": only parts in the drill's own assembly; "#2": only parts outside it.
        Dim s As New Scene(drillName:="DRILL#2")
        ' B sits in G, the drill's own assembly, so "#2" skips it.
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        Assert.Empty(Holes(s.B))
        s = New Scene(drillName:="DRILL#1")
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        Assert.Single(Holes(s.B))
        ' "#1" drills B and suppresses the drill, just as a plain drill does.
        Assert.True(s.Drill.Suppressed)
        s = New Scene(drillName:="#DRILL1")
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        Assert.Single(Holes(s.B))
        Assert.False(s.Drill.Suppressed)           ' a "#" name keeps the drill shown
        s = New Scene(drillName:="#DRILL#2")
        Call New IPRODrill.IPRODrill().ApplyDrillHoles(s.A, {s.B})
        ' The leading "#" and the "#2" suffix together still leave B undrilled.
        Assert.Empty(Holes(s.B))
    End Sub

End Class
