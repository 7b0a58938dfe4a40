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
        Dim scene = App.NewScene()
        Part = scene.AddShape(Nothing, 3, "Part")
        Block = scene.AddShape(Part, 5, "Block")
        Block.Box = {0, 0, 0, 100, 60, 30}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(Holes.HoleSimple).Assembly Then f.Close()
        Next
        IO.Directory.Delete(m_Prefs, True)
    End Sub

    ''' <summary>What DropHook does behind its licence check (the licence is always refused here): the dropped shape
    ''' on the block's top face, in the part, handed to a new dialog.</summary>
    Private Function NewHole(Of T As Form)(dlg As T) As Element
        Dim hook = HostDrops.BlockTopFace(Block)
        Dim hole = App.ActiveScene.AddShape(hook.FastenerParent, 6, "Hole")
        CallByName(dlg, "IZBaseApp", CallType.Let, App)
        CallByName(dlg, "ShapeHole", CallType.Let, hole)
        CallByName(dlg, "OnEdit", CallType.Let, False)
        ' Set only to skip the TriBall key press (user32, missing under Mono) that ends the load of a new hole.
        If TypeOf dlg Is Holes.dlgHoles Then CallByName(dlg, "LicenseExpired", CallType.Let, True)
        dlg.Show()
        Return hole
    End Function

    ''' <summary>A control of the dialog by its name (the designer's controls are Friend).</summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Num(shape As Element, slot As Integer) As Double
        Return CDbl(shape.Components(34).Item(1).Variable(1, slot).Value)
    End Function
    Private Shared Function Str(shape As Element, slot As Integer) As String
        Return CStr(shape.Components(34).Item(1).Variable(2, slot).Value)
    End Function

    <Fact>
    Public Sub SimpleHoleTakesTheTableSizes()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Assert.Equal("3", Ctl(Of ComboBox)(dlg, "ComboSTDDim").Items(0))
        Ctl(Of ComboBox)(dlg, "ComboSTDDim").Text = "10"
        Ctl(Of ComboBox)(dlg, "ComboLength").Text = "20"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("Hole  10", hole.Name)
        Assert.Equal({1.0, 10.0, 20.0, 118.0}, {Num(hole, 1), Num(hole, 10), Num(hole, 11), Num(hole, 8)})
        Assert.Equal("{88D03352-D7EE-11D4-85A2-00E08110F9CF}", hole.Components(43).Item(1).Variable(1).Value)
        Assert.Contains(hole, Part.Children)
    End Sub

    ''' <summary>Picks the kind in the dialog, sizes the hole 10 x 20, presses Apply.</summary>
    Private Function HoleOfKind(kind As String) As Element
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of RadioButton)(dlg, kind).Checked = True
        Ctl(Of ComboBox)(dlg, "ComboSTDDim").Text = "10"
        Ctl(Of ComboBox)(dlg, "ComboLength").Text = "20"
        If kind <> "OptHoleSimple" Then ' the counter sizes of CDiameters.dat for d 10
            Assert.Contains("18", Ctl(Of ComboBox)(dlg, "ComboCounterDiameter").Items.Cast(Of String))
            Ctl(Of ComboBox)(dlg, "ComboCounterDiameter").Text = "18"
            Ctl(Of ComboBox)(dlg, "ComboCounterDepth").Text = "10.6"
        End If
        Ctl(Of Button)(dlg, "btnApply").PerformClick()
        Return hole
    End Function

    <Fact>
    Public Sub CounterboreHoleTakesTheCounterboreTable()
        Dim hole = HoleOfKind("OptHoleCBore")
        Assert.Equal("CBHole  10", hole.Name)
        Assert.Equal({2.0, 10.0, 20.0}, {Num(hole, 1), Num(hole, 10), Num(hole, 11)})
    End Sub

    <Fact>
    Public Sub CountersinkHole()
        Dim hole = HoleOfKind("OptHoleCSink")
        Assert.Equal({3.0, 10.0, 90.0}, {Num(hole, 1), Num(hole, 10), Num(hole, 18)})
    End Sub

    <Fact>
    Public Sub CounterdrilledHole()
        Dim hole = HoleOfKind("OptHoleCDrill")
        Assert.Equal({4.0, 10.0}, {Num(hole, 1), Num(hole, 10)})
    End Sub

    <Fact>
    Public Sub ThreadedHoleProjectsItsCallout()
        Dim dlg As New Holes.dlgHoles
        Dim hole = NewHole(dlg)
        Ctl(Of TabControl)(dlg, "TabType").SelectedIndex = 1
        Ctl(Of ComboBox)(dlg, "ComboSTDDim").Text = "10"
        Ctl(Of ComboBox)(dlg, "ComboLength").Text = "20"
        Ctl(Of ComboBox)(dlg, "ComboPitch").SelectedIndex = 1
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

    <Fact>
    Public Sub NptHoleIsEditedFromTheStandardsTable()
        ' Under Mono a new hole's dialog fails at its closing TriBall key press (user32) and, closing, removes
        ' its preview: the hole is made here as other parts make one, with CreateInPart.
        Dim npt As New Holes.HoleNPT With {.Norme = "NPT", .Code = "1/8", .IsImperial = True, .Diameter = 0.405,
            .ThreadPitch = 0.037, .Depth = 0.5, .ThreadDepth = 0.5, .TaperAngle = 1.7899}
        Dim hole As Element = npt.CreateInPart(Part)
        Assert.Equal({0.405, 0.037, 1.0}, {Num(hole, 10), Num(hole, 12), Num(hole, 1)})
        ' DblClick opens the editor only with a licence: the test starts behind that check.
        Dim dlg As New Holes.dlgHolesNPT With {.IZBaseApp = App, .ShapeHole = hole, .OnEdit = True}
        dlg.Show()
        Assert.Equal("1/8", Ctl(Of ComboBox)(dlg, "comboNPTDim").Text)
        Ctl(Of ComboBox)(dlg, "comboNPTDim").SelectedIndex = 1
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal({0.54, 0.0556}, {Num(hole, 10), Num(hole, 12)})
        Assert.Equal("1/4", Str(hole, 14))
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
End Class
