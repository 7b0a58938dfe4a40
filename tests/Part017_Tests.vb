Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports PROGears

''' <summary>017 PROGears: gears of each family placed from the catalogue tables, meshing, edit by double-click.</summary>
Public Class Part017_Tests
    Implements IDisposable

    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    Private ReadOnly App As New StandInApp()

    Public Sub New()
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
            k.SetValue("NormeDir", data)
            k.SetValue("PrefsDir", IO.Path.Combine(data, "Prefs"))
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-Gears")
        Catch
        End Try
        App.NewScene()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Form).Where(Function(x) x.GetType().Assembly Is GetType(dlgGears).Assembly).ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Shows the dialog over the host's main window, as the drop and DblClick show it.</summary>
    Private Function Shown(f As dlgGears) As dlgGears
        f.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(App.hwnd)))
        Return f
    End Function

    ''' <summary>The drop's work behind its licence check (Placement.Place) with the family's tab remembered, then the dialog shown.</summary>
    Private Function Drop(tab As Integer, target As DragDropHook) As dlgGears
        SaveSetting("IronPROXT-Gears", "Gears", "GearType", CStr(tab))
        Dim p As New Placement()
        Return Shown(CType(GetType(Placement).GetMethod("Place", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {target}), dlgGears))
    End Function

    Private Function Gears(kind As String) As List(Of Element)
        Return App.ActiveScene.Root.Children.Where(Function(c) c.Components(34).Count > 0 AndAlso
            ("PROGears." & kind).Equals(c.Components(34).Item(1).Variable(2, 1).Value)).ToList()
    End Function

    Private Shared Function Num(e As Element, slot As Integer) As Double
        Return CDbl(e.Components(34).Item(1).Variable(1, slot).Value)
    End Function

    ''' <summary>The curves of the profile paths of the gear's shape named name (drawn teeth: 2 to 4 curves each).</summary>
    Private Shared Function Curves(gear As Element, name As String) As Integer
        Dim all As New List(Of Element) From {gear}
        For i = 0 To Integer.MaxValue
            If i >= all.Count Then Exit For
            all.AddRange(all(i).Children)
        Next
        Dim s = all.First(Function(e) e.Name = name)
        Return CType(s.Components(15).Item(1), Node).Profile.Components(3).Items.Cast(Of Node).Sum(Function(n) n.NumberOfCurves)
    End Function

    ''' <summary>A new gear of the tab's family in empty space, teeth drawn (fast mode off), OK pressed.</summary>
    Private Function Place(tab As Integer, fastToggle As String, kind As String) As Element
        Dim f = Drop(tab, HostDrops.EmptySpace(App, 0, 0, 0))
        Ctl(Of CheckBox)(f, fastToggle).Checked = False
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Return Gears(kind).Single()
    End Function

    <Fact>
    Public Sub Spur_PlacedFromTheTable_AndCloseWithoutApplyDeletesThePreview()
        Dim f = Drop(0, HostDrops.EmptySpace(App, 10, 20, 0))
        Assert.Single(Gears("Spur"))
        Ctl(Of Button)(f, "btnCancel").PerformClick()   ' closed without Apply
        Assert.Empty(Gears("Spur"))

        f = Drop(0, HostDrops.EmptySpace(App, 10, 20, 0))
        Ctl(Of CheckBox)(f, "ToggleFastSpur").Checked = False
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim spur = Gears("Spur").Single()
        Assert.Equal(20, Num(spur, 1))
        Assert.Equal(2, Num(spur, 2))
        Assert.Equal(40, Num(spur, 10))
        Assert.Equal("SPUR-M2-Z20", spur.BOMPartNumber)
        Assert.Equal(4 * 20 + 1, Curves(spur, "Spur Gear"))   ' 4 curves a tooth, closed
    End Sub
    ''' <summary>A spur dropped on a spur (both fast: no interference turning) takes ratio x teeth and sits the
    ''' centre distance from it toward the pick (given in the gear's own frame), and a third (ratio 0.5) on the second
    ''' the same: for a first gear at the origin (where -1), on a shaft at (250,-120,60), the same turned 30 degrees about
    ''' its own axis, one lying along X, and one in a moved and turned assembly.</summary>
    <Theory>
    <InlineData(-1, 0)> <InlineData(0, 0)> <InlineData(0, 30)> <InlineData(1, 0)> <InlineData(2, 0)>
    Public Sub Spur_DroppedOnASpur_MeshesTowardThePick(where As Integer, turn As Double)
        Dim s = If(where < 0, Nothing, ShaftTargets.Shaft(App, where, 10))
        Dim f = Drop(0, If(s Is Nothing, HostDrops.EmptySpace(App, 0, 0, 0), HostDrops.CylinderEdge(s)))
        Ctl(Of CheckBox)(f, "ToggleFastSpur").Checked = True
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim gear = If(s Is Nothing, Gears("Spur").Single(), ShaftTargets.Placed(s)), a = 14.93 * Math.PI / 180
        gear.Rotate(3, turn * Math.PI / 180)
        For Each ratio In {"2", "0.5"}
            Dim hook = HostDrops.BlockTopFace(gear)
            hook.HitPoint = {100 * Math.Cos(a), 100 * Math.Sin(a), hook.HitPoint(2)}
            hook.HitElement.PickPointX = hook.HitPoint(0) : hook.HitElement.PickPointY = hook.HitPoint(1)
            f = Drop(0, hook)
            Ctl(Of CheckBox)(f, "ToggleFastSpur").Checked = True
            Ctl(Of TextBox)(f, "txtSpurI").Text = ratio
            GetType(dlgGears).GetMethod("txtSpurI_Validating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, New ComponentModel.CancelEventArgs()})
            Ctl(Of Button)(f, "btnOk").PerformClick()
            Dim driven = gear.ParentElement.Children.Last()
            Dim m = gear.Transform.M, t = driven.Transform.M, d = Num(gear, 1) + Num(driven, 1)   ' m (z1 + z2) / 2, m 2
            Assert.Equal(Num(gear, 1) * Val(ratio), Num(driven, 1))
            For k = 0 To 2
                Assert.Equal(d * Math.Cos(a) * m(k) + d * Math.Sin(a) * m(4 + k) + m(12 + k), t(12 + k), 3)   ' 017's angle is a Single
            Next
            gear = driven
        Next
    End Sub

    ''' <summary>A spur dropped on a module 3 spur at (250,-120,60) with a ratio the table lacks (no M3 Z40: the message shown)
    ''' takes the target's module and sits m (z1 + z2) / 2 from it.</summary>
    <Fact>
    Public Sub Spur_DroppedOnAModule3Spur_TakesItsModule()
        Dim gear, driven As Element
        Using New ModalCloser()
            Dim s = ShaftTargets.Shaft(App, 0, 10)
            Dim f = Drop(0, HostDrops.CylinderEdge(s)), m = Ctl(Of ComboBox)(f, "ComboSpurM")
            m.SelectedIndex = m.FindStringExact("3")
            Ctl(Of Button)(f, "btnOk").PerformClick()
            gear = ShaftTargets.Placed(s)
            Dim hook = HostDrops.BlockTopFace(gear)
            hook.HitElement.PickPointX = 100 : hook.HitElement.PickPointY = 0
            f = Drop(0, hook)
            Ctl(Of CheckBox)(f, "ToggleFastSpur").Checked = True
            Ctl(Of TextBox)(f, "txtSpurI").Text = "2"
            GetType(dlgGears).GetMethod("txtSpurI_Validating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, New ComponentModel.CancelEventArgs()})
            Ctl(Of Button)(f, "btnOk").PerformClick()
            driven = gear.ParentElement.Children.Last()
            Ctl(Of TextBox)(f, "txtSpurI").Text = "1"   ' a ratio the table holds (M3 Z20) lets the dialog close
            f.Close()
        End Using
        Dim g = gear.Transform.M, t = driven.Transform.M
        Assert.Equal({3.0, 40}, {Num(driven, 2), Num(driven, 1)})
        For k = 0 To 2
            Assert.Equal(3 * (20 + 40) / 2 * g(k) + g(12 + k), t(12 + k), 3)
        Next
    End Sub

    ''' <summary>On a moved, a turned or an assembled shaft a spur of either size sits on the shaft's edge.</summary>
    <Theory>
    <InlineData(0, "20")> <InlineData(1, "20")> <InlineData(2, "20")> <InlineData(0, "40")> <InlineData(1, "40")> <InlineData(2, "40")>
    Public Sub Spur_DroppedOnAMovedTurnedOrAssembledShaft_SitsOnItsEdge(where As Integer, z As String)
        Dim s = ShaftTargets.Shaft(App, where, 10)
        Dim f = Drop(0, HostDrops.CylinderEdge(s)), c = Ctl(Of ComboBox)(f, "ComboSpurZ")
        c.SelectedIndex = c.FindStringExact(z)
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Assert.Equal(CDbl(z), Num(ShaftTargets.Placed(s), 1))
    End Sub

    ''' <summary>A spur dropped on the top face of a moved, a turned or an assembled block sits at the hit point.</summary>
    <Theory>
    <InlineData(0)> <InlineData(1)> <InlineData(2)>
    Public Sub Spur_DroppedOnABlocksTopFace_SitsAtTheHitPoint(where As Integer)
        Dim b = ShaftTargets.Block(App, where)
        Ctl(Of Button)(Drop(0, HostDrops.BlockTopFace(b)), "btnOk").PerformClick()
        ShaftTargets.PlacedAt(b, 50, 30, 20)
    End Sub

    ''' <summary>A spur dropped on a rack from the table (at the origin, moved to (250,-120,60), also turned 90
    ''' degrees about Y, or in an assembly as ShaftTargets puts it) sits at (pick X, Ho + Dp / 2, 0) of the rack's frame.</summary>
    <Theory>
    <InlineData(-1)> <InlineData(0)> <InlineData(1)> <InlineData(2)>
    Public Sub Spur_DroppedOnARack_SitsOnItsPitchLine(where As Integer)
        Dim rack = Place(1, "ToggleFastRack", "Rack")
        If where >= 0 Then ShaftTargets.Moved(App, rack, where)
        Dim hook = HostDrops.BlockTopFace(rack)
        hook.HitPoint = {40, 18, hook.HitPoint(2)}
        hook.HitElement.PickPointX = hook.HitPoint(0) : hook.HitElement.PickPointY = hook.HitPoint(1)
        Dim f = Drop(0, hook)
        Ctl(Of CheckBox)(f, "ToggleFastSpur").Checked = True
        Ctl(Of Button)(f, "btnOk").PerformClick()
        ShaftTargets.PlacedAt(rack, 40, 18 + 20, 0)   ' Ho 18 + Dp 40 / 2 (m 2, z 20)
    End Sub

    ''' <summary>In an inch page a spur without hub height (A 0) cuts hollows from the hub (DM 25) to the root circle (Df 35)
    ''' of its millimetre table: the cut reaches (25 / 2 + (35 - 25) / 4) mm, in inches.</summary>
    <Fact>
    Public Sub Spur_InAnInchPage_HollowsReachTheRootCircle()
        App.ActiveScene.Page.LengthUnits = 3
        Dim f = Drop(0, HostDrops.EmptySpace(App, 0, 0, 0))
        Ctl(Of TextBox)(f, "txtSpurA").Text = "0"
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim all As New List(Of Element) From {Gears("Spur").Single()}
        For i = 0 To Integer.MaxValue
            If i >= all.Count Then Exit For
            all.AddRange(all(i).Children)
        Next
        Dim path = CType(all.Single(Function(e) e.Name = "Hollows").Components(15).Item(1), Node).Profile.Components(3).Items.Cast(Of Node).First()
        Assert.Equal(15 / 25.4, path.Points(1)(0), 6)
    End Sub

    <Fact>
    Public Sub Rack_PlacedFromTheTable()
        Dim rack = Place(1, "ToggleFastRack", "Rack")
        Assert.Equal({2.0, 18, 20, 20, 100}, {Num(rack, 2), Num(rack, 10), Num(rack, 11), Num(rack, 12), Num(rack, 13)})   ' m, Ho, H, B, L
        Assert.Equal("RACK-M2-20X20-L100", rack.BOMPartNumber)
        Assert.Equal(4 * 15 + 4, Curves(rack, "SpurGear Rack"))   ' 15 whole pitches (2 pi) in 100
    End Sub

    ''' <summary>DblClick's work behind its licence check on a rack: the material list holds Gears.dat's materials, and
    ''' another one picked alone + Apply goes to the rack.</summary>
    <Fact>
    Public Sub Rack_EditedByDoubleClick_TakesAnotherMaterial()
        Dim rack = Place(1, "ToggleFastRack", "Rack")
        Dim f = Shown(New dlgGears With {.OnEdit = True, .PartToEdit = rack})
        Dim mat = Ctl(Of ComboBox)(f, "ComboRackMaterial")
        mat.SelectedIndex = mat.FindStringExact("Cast iron")
        Ctl(Of Button)(f, "btnApply").PerformClick()
        Assert.Equal("Cast iron", rack.CustomProps.GetValueByName("Material"))
    End Sub

    <Fact>
    Public Sub BevelPair_CrownAndPinionPlacedAndLinked()
        Dim f = Drop(2, HostDrops.EmptySpace(App, 0, 0, 0))
        Ctl(Of CheckBox)(f, "ToggleFastBevel").Checked = False
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim pair = Gears("Bevel")
        Dim crown = pair.Single(Function(g) Num(g, 25) <> 0), pinion = pair.Single(Function(g) Num(g, 25) = 0)
        Assert.Equal({20.0, 2, 40, 42.8}, {Num(crown, 1), Num(crown, 2), Num(crown, 10), Num(crown, 11)})   ' ratio 1:1
        Assert.Equal(20, Num(pinion, 1))
        Assert.Same(pinion, New Bevel().GetAssociateBevelShape(crown))
        Assert.Same(crown, New Bevel().GetAssociateBevelShape(pinion))
        Assert.Equal("BEVEL-M2-Z20", crown.BOMPartNumber)
        Dim loft = crown.Children.Single(Function(c) c.Name = "Bevel Gear")
        Assert.All(loft.Children, Sub(sec) Assert.Equal(4 * 20 + 1, sec.Components(3).Items.Cast(Of Node).Sum(Function(n) n.NumberOfCurves)))
    End Sub

    ''' <summary>A crown holding custom properties of the user's (one of them without a value), edited by double-click:
    ''' Apply after a new part number keeps them.</summary>
    <Fact>
    Public Sub BevelPair_EditedByDoubleClick_KeepsTheCustomProperties()
        Ctl(Of Button)(Drop(2, HostDrops.EmptySpace(App, 0, 0, 0)), "btnOk").PerformClick()
        Dim crown = Gears("Bevel").Single(Function(g) Num(g, 25) <> 0)
        crown.CustomProps.AddCustomProp("Empty", Nothing, True)
        crown.CustomProps.AddCustomProp("Note", "v", True)
        Dim f = Shown(New dlgGears With {.OnEdit = True, .PartToEdit = crown})
        Ctl(Of TextBox)(f, "txtPN").Text = "BEVEL-X"
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Assert.Equal({"Empty", "Note"}, crown.CustomProps.Items.Select(Function(p) p.Key))
    End Sub

    <Fact>
    Public Sub Sprocket_PlacedFromTheTable()
        Dim s = Place(3, "ToggleFastSprocket", "Sprocket")
        Assert.Equal({15.0, 66.5, 61.08, 1, 12.7}, {Num(s, 1), Num(s, 11), Num(s, 10), Num(s, 7), Num(s, 15)})   ' z, De, Dp, plates, pitch
        Assert.Equal("PIN-08B-Z15", s.BOMPartNumber)
        Assert.Equal(3 * 15 + 1, Curves(s, "Sprocket"))
        Assert.Contains(s.Children.Where(Function(c) c.Name = "Hole"), Function(h) CType(h.Components(15).Item(1), Node).Profile.Components(3).Items.Cast(Of Node).Any(
            Function(n) n.Segments.Take(2).SequenceEqual({"Start(7.8,0)", "Line(7.8,2)"})))   ' keyway D1/2 + depth 1.8 out, width 4 / 2 up
    End Sub

    <Fact>
    Public Sub Pulley_PlacedFromTheTable_WithItsFlanges()
        Dim p = Place(4, "ToggleFastPulley", "Pulley")
        Assert.Equal({24.0, 61.12, 70, 2}, {Num(p, 1), Num(p, 10), Num(p, 6), Num(p, 8)})   ' z, Dp, flange D, flanges
        Assert.Equal("HTD-24-8M-20", p.BOMPartNumber)
        Assert.Equal(2 * 24, Curves(p, "Pulley"))
        Assert.Contains(p.Children, Function(c) c.Name = "Flanges")
    End Sub

    ''' <summary>Two pulleys selected, right button: the belt holds a circle of De/2 a pulley, the first selected (at x 100) at 0.</summary>
    <Fact>
    Public Sub Belt_AroundTheSelectedPulleys()
        Place(4, "ToggleFastPulley", "Pulley")
        Ctl(Of Button)(Drop(4, HostDrops.EmptySpace(App, 100, 0, 0)), "btnOk").PerformClick()
        Dim page = App.ActiveScene.Page
        For Each p In Gears("Pulley")
            page.SelectItem(p, 1)
        Next
        Call New Belt With {.ICPage = page}.StartBeltPlacementCMD(page.SelectedItems(), True)
        Dim belt = App.ActiveScene.Root.Children.SelectMany(Function(c) c.Children).Single(Function(c) c.Name = "Belt")
        Dim paths = CType(belt.Components(15).Item(1), Node).Profile.Components(3).Items.Cast(Of Node).ToList()
        Assert.Equal({"Ellipse(0,0,29.875)", "Ellipse(-100,0,29.875)"}, paths.Select(Function(n) n.Segments.Last()))
    End Sub

    ''' <summary>DblClick's work behind its licence check: the dialog in edit mode shows only the spur tab; 40 teeth + Apply rebuilds the same part.</summary>
    <Fact>
    Public Sub Spur_EditedByDoubleClick_Rebuilds()
        Dim spur = Place(0, "ToggleFastSpur", "Spur")
        Dim f = Shown(New dlgGears With {.OnEdit = True, .PartToEdit = spur})
        Dim tabs = Ctl(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(f, "TabTypes").Tabs
        Assert.Equal({True, False, False, False, False}, Enumerable.Range(0, 5).Select(Function(i) tabs(i).Visible).ToArray())
        Dim z = Ctl(Of ComboBox)(f, "ComboSpurZ")
        z.SelectedIndex = z.FindStringExact("40")
        Ctl(Of Button)(f, "btnApply").PerformClick()
        Assert.Same(spur, Gears("Spur").Single())
        Assert.Equal(40, Num(spur, 1))
        Assert.Equal("SPUR-M2-Z40", spur.BOMPartNumber)
        Assert.Equal(4 * 40 + 1, Curves(spur, "Spur Gear"))
    End Sub
End Class
