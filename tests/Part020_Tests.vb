Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn

''' <summary>020 Holes: each hole kind made by its dialog on a block face, edited by double-click, projected in drawings.</summary>
Public Class Part020_Tests
    Implements IDisposable

    ' Spelled as 020's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    Private ReadOnly m_Prefs As String = IO.Path.Combine(IO.Path.GetTempPath(), "p020_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Part As Element
    Private ReadOnly Block As Element

    Public Sub New()
        IO.Directory.CreateDirectory(m_Prefs)
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("NormeDir", IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data")))
            k.SetValue("PrefsDir", m_Prefs & "\")
            k.Flush()
        End Using
        For Each s In {"IronPROXT-Holes", "IronPROXT-HolesNPT"} ' the dialogs' last values
            If Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\" & s) IsNot Nothing Then DeleteSetting(s)
        Next
        Part = HostDrops.AddBlock(App.NewScene(), "Plate", 120, 80, 25) ' the start's "Add block", moved away
        Part.Shift(300, 200, 50)
        Block = Part.Children.Single()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(Holes.HoleSimple).Assembly Then f.Close()
        Next
        IO.Directory.Delete(m_Prefs, True)
    End Sub

    ''' <summary>What DropHook does behind its licence check (the licence is always refused here): the shape the drop
    ''' adds on the face (the block's top face unless given) handed to a new dialog (dlgHoles also takes the fastener
    ''' parent's matrix) shown over the host's main window.</summary>
    Private Function NewHole(dlg As Form, Optional face As DragDropHook = Nothing) As Element
        face = If(face, HostDrops.BlockTopFace(Part))
        Dim hole = HostDrops.DroppedShape(App, If(TypeOf dlg Is Holes.dlgHoles, "Holes.HoleSimple", "Holes.HoleNPT"), face)
        CallByName(dlg, "IZBaseApp", CallType.Let, App)
        CallByName(dlg, "ShapeHole", CallType.Let, hole)
        If TypeOf dlg Is Holes.dlgHoles Then
            Dim mtx As Object = Nothing
            face.GetFastenerParent(mtx)
            Dim parent As New ICAOCommon.ICMatrix4d
            For i = 0 To 15
                parent(i \ 4, i Mod 4) = mtx(i)
            Next
            CallByName(dlg, "ParentMatrix", CallType.Let, parent)
        End If
        CallByName(dlg, "OnEdit", CallType.Let, False)
        dlg.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(App.hwnd)))
        Return hole
    End Function

    ''' <summary>A control of the dialog by its name (the designer's controls are Friend).</summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Picks an entry of a combo's list (filled from the data tables) as the user does.</summary>
    Private Shared Sub Pick(f As Form, name As String, item As String)
        Dim c = Ctl(Of ComboBox)(f, name)
        c.SelectedIndex = c.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList().IndexOf(item)
        Assert.Equal(item, c.Text)
    End Sub

    Private Shared Function Num(shape As Element, slot As Integer) As Double
        Return CDbl(shape.Components(34).Item(1).Variable(1, slot).Value)
    End Function
    Private Shared Function Str(shape As Element, slot As Integer) As String
        Return CStr(shape.Components(34).Item(1).Variable(2, slot).Value)
    End Function
    ''' <summary>The shape's position in its part (page units: mm).</summary>
    Private Shared Function At(shape As Element) As Double()
        Return {1, 2, 3}.Select(Function(i) Math.Round(CDbl(shape.Components(4).Item(1).Variable(i).Value), 6)).ToArray()
    End Function

    <Fact>
    Public Sub SimpleHoleTakesTheTableSizes()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Pick(dlg, "ComboSTDDim", "10")
        Pick(dlg, "ComboLength", "20")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("Hole  10", hole.Name)
        Assert.Equal({1.0, 10.0, 20.0, 118.0}, {Num(hole, 1), Num(hole, 10), Num(hole, 11), Num(hole, 8)})
        Assert.Equal("{88D03352-D7EE-11D4-85A2-00E08110F9CF}", hole.Components(43).Item(1).Variable(1).Value)
        Assert.Contains(hole, Part.Children)
    End Sub

    ''' <summary>Picks the kind, has the dialog load the standard counter sizes, picks d 10 x 20 (and the counter
    ''' angle if given), presses Apply.</summary>
    Private Function HoleOfKind(kind As String, Optional angle As String = Nothing) As Element
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of RadioButton)(dlg, kind).Checked = True
        Ctl(Of CheckBox)(dlg, "ToggleLoadStandardAuto").Checked = kind <> "OptHoleSimple"
        Pick(dlg, "ComboSTDDim", "10")
        Pick(dlg, "ComboLength", "20")
        If angle IsNot Nothing Then Pick(dlg, "ComboCounterAngle", angle)
        Ctl(Of Button)(dlg, "btnApply").PerformClick()
        Return hole
    End Function

    <Fact>
    Public Sub CounterboreHoleTakesTheCounterboreTable()
        Dim hole = HoleOfKind("OptHoleCBore")
        Assert.Equal("CBHole  10", hole.Name)
        ' CDiameters.dat, d 10: counterbore 18 x 10.6
        Assert.Equal({2.0, 10.0, 20.0, 18.0, 10.6}, {Num(hole, 1), Num(hole, 10), Num(hole, 11), Num(hole, 16), Num(hole, 17)})
    End Sub

    ''' <summary>Counter diameter 18 of CDiameters.dat, first angle of CounterAngle.dat or 120: the dialog shows the
    ''' cone's depth (18 / 2 - 10 / 2) / tan(angle / 2).</summary>
    <Theory>
    <InlineData(Nothing, 90.0, "4")>
    <InlineData("120", 120.0, "2.309")>
    Public Sub CountersinkHoleTakesTheTableDiameterAndAngle(angle As String, a As Double, depth As String)
        Dim hole = HoleOfKind("OptHoleCSink", angle)
        Assert.Equal({3.0, 10.0, 20.0, 18.0, a}, {Num(hole, 1), Num(hole, 10), Num(hole, 11), Num(hole, 16), Num(hole, 18)})
        Assert.Equal(depth, Ctl(Of ComboBox)(Application.OpenForms.OfType(Of Holes.dlgHoles)().Last(), "ComboCounterDepth").Text)
    End Sub

    <Fact>
    Public Sub CounterdrilledHoleTakesTheTableDiameter()
        Dim hole = HoleOfKind("OptHoleCDrill")
        ' diameter 18 of the table; the depth follows from it at 90 degrees: 18 / 2 - 10 / 2 = 4
        Assert.Equal({4.0, 10.0, 20.0, 18.0, 4.0, 90.0}, {Num(hole, 1), Num(hole, 10), Num(hole, 11), Num(hole, 16), Num(hole, 17), Num(hole, 18)})
    End Sub

    <Fact>
    Public Sub ThreadedHoleProjectsItsCallout()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of TabControl)(dlg, "TabType").SelectedIndex = 1
        Pick(dlg, "ComboSTDDim", "10")
        Pick(dlg, "ComboLength", "20")
        Ctl(Of ComboBox)(dlg, "ComboPitch").SelectedIndex = 1 ' coarse: 1.5 in ThreadDiameters.dat
        Ctl(Of TextBox)(dlg, "txtThreadDepth").Text = "15"
        Ctl(Of CheckBox)(dlg, "ToggleCallout").Checked = True
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("Hole M10x1.5", hole.Name)
        Dim p As ICAOCommon.IC2DProjectedThreads = New Holes.HoleSimple()
        Dim inner, outer, taper, len, offset, x, y, z As Double, isHole, taperProj As Boolean
        Assert.True(p.GetProjectedThreadInformation(hole, inner, outer, taper, len, offset, x, y, z, isHole, taperProj))
        Assert.Equal({0.0085, 0.01, 0.015}, {Math.Round(inner, 6), Math.Round(outer, 6), Math.Round(len, 6)})
        Assert.True(isHole)
        Assert.Equal(Str(hole, 6), p.Callout)
        Assert.NotEqual("", p.Callout)
    End Sub

    ''' <summary>A threaded hole made by its creation path (as 017 makes its hub's), double-clicked and turned in its
    ''' dialog into an M6 fine hole: its name carries the pitch with its leading zero.</summary>
    <Fact>
    Public Sub FineThreadHoleIsNamedWithItsPitch()
        Dim hole As Element = New Holes.HoleSimple() With {.isThread = True, .Diameter = 10, .ThreadPitch = 1.5, .Depth = 20, .ThreadDepth = 15}.CreateInPart(Part)
        HostDrops.DblClick(hole)
        Dim dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Last()
        Pick(dlg, "ComboSTDDim", "6")
        Ctl(Of ComboBox)(dlg, "ComboPitch").SelectedIndex = 0 ' fine: 0.75 in ThreadDiameters.dat
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("Hole M6x0.75", hole.Name)
    End Sub

    ''' <summary>A counterdrilled hole reports its counter diameter (18 of CDiameters.dat) as the countersink's.</summary>
    <Fact>
    Public Sub CounterdrilledHoleReportsItsCountersinkDiameter()
        Dim hole = HoleOfKind("OptHoleCDrill")
        Dim p As ICAOCommon.IC2DProjectedThreads = New Holes.HoleCDrill()
        Dim finite As Boolean, depth, cbDepth, cbDiam, csDiam, csAngle, bottom As Double
        Assert.True(p.Initialize(hole))
        Assert.True(p.GetHoleInformation(True, finite, depth, cbDepth, cbDiam, csDiam, csAngle, bottom))
        Assert.Equal({0.02, 0.004, 0.018, 0.018, 90.0}, {depth, cbDepth, cbDiam, csDiam, csAngle}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    ''' <summary>A threaded countersunk M10, 20 deep with 15 of thread, double-clicked and confirmed keeps its thread
    ''' depth.</summary>
    <Fact>
    Public Sub CountersunkThreadKeepsItsThreadDepthWhenEdited()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of RadioButton)(dlg, "OptHoleCSink").Checked = True
        Ctl(Of TabControl)(dlg, "TabType").SelectedIndex = 1
        Pick(dlg, "ComboSTDDim", "10")
        Pick(dlg, "ComboLength", "20")
        Ctl(Of TextBox)(dlg, "txtThreadDepth").Text = "15"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        EditUnchanged(hole)
        Assert.Equal({20.0, 15.0}, {Num(hole, 9), Num(hole, 11)})
    End Sub

    ''' <summary>Double-clicks the hole and confirms its dialog as it opens.</summary>
    Private Shared Sub EditUnchanged(hole As Element)
        HostDrops.DblClick(hole)
        Ctl(Of Button)(Application.OpenForms.OfType(Of Holes.dlgHoles)().Last(), "btnOk").PerformClick()
    End Sub

    ''' <summary>A gas-threaded hole 1/4" on its fine pitch (entry 0, 1.337 in GASThreadDiameters.dat), double-clicked
    ''' and confirmed, stays on entry 0.</summary>
    <Fact>
    Public Sub GasThreadKeepsItsPitchEntryWhenEdited()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Pick(dlg, "ComboLength", "20")
        Ctl(Of TabControl)(dlg, "TabType").SelectedIndex = 1
        Ctl(Of CheckBox)(dlg, "ToggleGas").Checked = True
        Pick(dlg, "comboGasDim", "1/4""")
        Ctl(Of ComboBox)(dlg, "ComboPitch").SelectedIndex = 0
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        EditUnchanged(hole)
        Assert.Equal({-1.0, 0.0, 1.337}, {Num(hole, 3), Num(hole, 4), Num(hole, 12)})
    End Sub

    <Fact>
    Public Sub NptHoleTakesTheStandardsTableAndIsEdited()
        Dim dlg As New Holes.dlgHolesNPT
        Dim hole = NewHole(dlg)
        Assert.Equal("NPT", Ctl(Of ComboBox)(dlg, "ComboNormative").Text)
        Pick(dlg, "comboNPTDim", "1/8")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        ' NPT.dat, 1/8: diameter 0.405, pitch 0.037, thread length 0.2639, taper 1.7899
        Assert.Equal({1.0, 0.405, 0.037, 0.2639, 1.7899}, {Num(hole, 1), Num(hole, 10), Num(hole, 12), Num(hole, 9), Num(hole, 19)})
        Assert.Contains(hole, Part.Children)
        ' DblClick opens the editor only with a licence: the edit starts behind that check.
        Dim edit As New Holes.dlgHolesNPT With {.IZBaseApp = App, .ShapeHole = hole, .OnEdit = True}
        edit.Show()
        Assert.Equal("1/8", Ctl(Of ComboBox)(edit, "comboNPTDim").Text)
        Pick(edit, "comboNPTDim", "1/4")
        Ctl(Of Button)(edit, "btnOk").PerformClick()
        Assert.Equal({0.54, 0.0556}, {Num(hole, 10), Num(hole, 12)})
        Assert.Equal("1/4", Str(hole, 14))
    End Sub

    ''' <summary>A preset of NPTHoleSettings.dat (ID, name, size, length, pitch index, pitch, callout flag, callout, taper
    ''' angle) applied in the NPT dialog restores its size and length.</summary>
    <Fact>
    Public Sub NptPresetIsApplied()
        IO.File.WriteAllText(IO.Path.Combine(m_Prefs, "NPTHoleSettings.dat"), String.Join(vbTab, {" 1", "Quarter", "1/4", "0.75", "0", "0.0556", "0", "", "1.7899"}) & vbCrLf)
        Dim dlg As New Holes.dlgHolesNPT
        NewHole(dlg)
        Pick(dlg, "ComboSettings", "Quarter")
        Ctl(Of Button)(dlg, "btnApplySetting").PerformClick()
        Assert.Equal({"1/4", "0.75"}, {Ctl(Of ComboBox)(dlg, "comboNPTDim").Text, Ctl(Of ComboBox)(dlg, "ComboLength").Text})
    End Sub

    <Fact>
    Public Sub DoubleClickEditsTheHole()
        Dim hole = HoleOfKind("OptHoleSimple")
        HostDrops.DblClick(hole)
        Dim dlg = Application.OpenForms.OfType(Of Holes.dlgHoles)().Last()
        Assert.Equal("10", Ctl(Of ComboBox)(dlg, "ComboSTDDim").Text)
        Ctl(Of ComboBox)(dlg, "ComboLength").Text = "25"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal(25.0, Num(hole, 11))
        Assert.Contains(hole, Part.Children)
    End Sub

    <Fact>
    Public Sub DropWithoutLicenceLeavesNoHole()
        Using c As New ModalCloser()
            HostDrops.Drop(App, "Holes.HoleSimple", "DropHook", HostDrops.BlockTopFace(Block))
        End Using
        Assert.Equal({"Block"}, Part.Children.Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub CancelOnANewHoleRemovesIt()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of Button)(dlg, "btnCancel").PerformClick()
        Assert.DoesNotContain(hole, Part.Children)
    End Sub

    ''' <summary>Holes with "drill parts" ticked, picked at (330,220,75) on the plate, drill the base part
    ''' under it (at (280,190,20), 160x100x30) and the foot under that (at (260,180,10), 200x120x10): through d 10
    ''' drilling 2, then 4 parts, then blind 10 x 40 (15 into the base). In inches on the mm page, d 0.25
    ''' through all parts, then blind 1.5 (0.516 into the base): every depth in the dialog's unit.
    ''' The parts sit in an assembly moved to (-300,150,40): the ray starts where the hole is in the scene.</summary>
    <Theory>
    <InlineData(0, "10", "40", New String() {" 2", " 4"}, New Double() {25, 30, 30, 15, 10})>
    <InlineData(1, "0.25", "1.5", New String() {"All parts"}, New Double() {0.984, 1.181, 0.516, 0.394})>
    Public Sub HolesDrillThePartStackedUnderIt(uom As Integer, d As String, blind As String, drill As String(), depths As Double())
        Dim asm = App.ActiveScene.AddAssembly("Asm")
        Dim base = HostDrops.AddBlock(App.ActiveScene, "Base", 160, 100, 30)
        base.Shift(280, 190, 20)
        Dim foot = HostDrops.AddBlock(App.ActiveScene, "Foot", 200, 120, 10)
        foot.Shift(260, 180, 10)
        asm.AddChild(Part) : asm.AddChild(base) : asm.AddChild(foot) : asm.Shift(-300, 150, 40)
        Dim face = HostDrops.BlockTopFace(Part)
        face.HitPoint = {30, 20, 25}
        For Each parts In drill.Append("")
            Dim dlg As New Holes.dlgHoles
            NewHole(dlg, face)
            Ctl(Of ComboBox)(dlg, "ComboUOM").SelectedIndex = uom
            Pick(dlg, "ComboSTDDim", d)
            Ctl(Of CheckBox)(dlg, "ToggleThrough").Checked = parts <> ""
            If parts = "" Then Ctl(Of ComboBox)(dlg, "ComboLength").Text = blind Else Pick(dlg, "ComboDrillParts", parts)
            Ctl(Of CheckBox)(dlg, "ToggleDrillParts").Checked = True
            Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Next
        Dim holes = {Part.Children(1)}.Concat(base.Children.Skip(1)).Concat(foot.Children.Skip(1)).ToList()
        Assert.Equal(depths, holes.Select(Function(h) Math.Round(Num(h, 11), 3)))
        Assert.All(base.Children.Skip(1), Sub(h) Assert.Equal({50.0, 30.0, 30.0}, At(h)))
    End Sub

    ''' <summary>A through hole dropped on the top face of a block 100x60x20 turned 90 degrees about X and
    ''' moved to (400,100,50), its top face looking down the scene's -Y, or on the same block unturned in an assembly
    ''' turned so (ShaftTargets.Block 2), drills the part "Back" behind that face (turned as the block: its hole at
    ''' (80,50,30), 30 deep), not the part "Above" over the block, on the scene's Z line through the hole.</summary>
    <Theory>
    <InlineData(False, 80)>
    <InlineData(True, -140)>
    Public Sub HolesDrillThePartBehindATurnedFace(inAssembly As Boolean, aboveY As Double)
        Dim target = If(inAssembly, ShaftTargets.Block(App, 2), HostDrops.AddBlock(App.ActiveScene, "Block", 100, 60, 20))
        If Not inAssembly Then target.Rotate(1, Math.PI / 2) : target.Shift(400, 100, 50)
        Dim back = Beside(target, "Back", -30, -20, -30), above = Beside(target, "Above", -30, aboveY, 5)
        Dim dlg As New Holes.dlgHoles
        NewHole(dlg, HostDrops.BlockTopFace(target))
        Pick(dlg, "ComboSTDDim", "10")
        Ctl(Of CheckBox)(dlg, "ToggleThrough").Checked = True
        Ctl(Of CheckBox)(dlg, "ToggleDrillParts").Checked = True
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Dim hole = back.Children.Skip(1).Single()
        Assert.Equal({80.0, 50.0, 30.0, 30.0}, At(hole).Append(Math.Round(Num(hole, 11), 6)))
        Assert.Single(above.Children)
    End Sub

    ''' <summary>A part 160x100x30 beside s in its parent, turned as s, at the point (x, y, z) of s's own frame.</summary>
    Private Function Beside(s As Element, name As String, x As Double, y As Double, z As Double) As Element
        Dim b = HostDrops.AddBlock(App.ActiveScene, name, 160, 100, 30)
        s.ParentElement.AddChild(b)
        Dim m = s.Transform
        For j = 0 To 2
            m.M(12 + j) += x * m.M(j) + y * m.M(4 + j) + z * m.M(8 + j)
        Next
        b.Transform = m
        Return b
    End Function

    ''' <summary>Dropped on the top face of the start's block, a through hole is cut in the block at the
    ''' picked point with the block's height as its depth, and follows that height when the host calls Update.</summary>
    <Fact>
    Public Sub ThroughHoleFollowsTheBlockHeight()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Pick(dlg, "ComboSTDDim", "10")
        Ctl(Of CheckBox)(dlg, "ToggleThrough").Checked = True
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Contains(hole, Part.Children)
        Assert.Equal({60.0, 40.0, 25.0}, At(hole))
        Assert.Equal(25.0, Num(hole, 11))
        Block.Box = {0, 0, -20, 120, 80, 25} : Block.Reset(True) ' the user drags the bottom face 20 down
        Call New Holes.HoleSimple().Update(hole)
        Assert.Equal(45.0, Num(hole, 11))
    End Sub
End Class
