Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports Cuscinetti

''' <summary>011 Cuscinetti: bearings dropped on a shaft edge, one of each family, edited by double-click.</summary>
Public Class Part011_Tests
    Implements IDisposable

    ' Spelled as 011's Utils spells them: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Shaft As Element

    ''' <summary>A shaft of diameter 20, 50 high: the drop on its top edge picks bore 20.</summary>
    Public Sub New()
        Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("NormeDir", data)
            k.SetValue("PrefsDir", IO.Path.Combine(data, "Prefs"))
            k.Flush()
        End Using
        Using k = Registry.CurrentUser.CreateSubKey(Key & "Bearings\\")
            k.SetValue("Norme#0", "UNI")
            k.SetValue("Norme Dir#0", "\Norme\Bearings\UNI\")
            k.SetValue("Data#0", "Data\")
            k.SetValue("File INI#0", "Bearings.ini")
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-Bearings")   ' the dialog's remembered choices
        Catch
        End Try
        App.NewScene()
        Shaft = HostDrops.AddCylinder(App.ActiveScene, "Shaft", 10, 50)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of dlgBearings).ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Function Drop(Optional target As DragDropHook = Nothing) As dlgBearings
        HostDrops.Drop(App, "Cuscinetti.Placement", "OnDragDropCreateBearing", If(target, HostDrops.CylinderEdge(Shaft)))
        Return Application.OpenForms.OfType(Of dlgBearings).Single()
    End Function

    Private Function Bearings() As List(Of Element)
        Return App.ActiveScene.Root.Children.Where(Function(c) c.Components(34).Count > 0 AndAlso
            "IronPRO".Equals(c.Components(34).Item(1).Variable(2, 0).Value)).ToList()
    End Function

    Private Shared Function Slot(b As Element, kind As Integer, i As Integer) As Object
        Return b.Components(34).Item(1).Variable(kind, i).Value
    End Function

    ''' <summary>The radii of the drawn section of the ring part named name.</summary>
    Private Shared Function RingRadii(b As Element, name As String) As List(Of Double)
        Dim ring = b.Children.Single(Function(c) c.Name = name)
        Dim path As Node = CType(ring.Children.Single().Components(15).Item(1), Node).Profile.Components(3).Item(1)
        Return path.Points.Select(Function(p) p(0)).ToList()
    End Function

    <Theory>
    <InlineData(0, "IPBallBearing", "6204", "47", "Ball bearing UNI 6200 6204")>
    <InlineData(1, "IPRollerBearing", "NU204", "47", "Roller bearing UNI NU 200 NU204")>
    <InlineData(2, "IPThrustBearing", "51104", "35", "Thrust bearing UNI 51100 51104")>
    Public Sub Drop_OnShaftEdge_PlacesEachFamilyWithTheCatalogueSizes(family As Integer, cls As String, code As String, od As String, descr As String)
        Dim f = Drop()
        Assert.False(Ctl(Of TabControl)(f, "TabData").Visible)     ' unlicensed: data tab hidden
        Ctl(Of TabControl)(f, "TabTypes").SelectedIndex = family
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Dim b = Bearings().Single()
        Assert.Equal(cls, Slot(b, 2, 1))
        Assert.Equal(family, CInt(Slot(b, 1, 0)))
        Assert.Equal(code, Slot(b, 2, 14))
        Assert.Equal("20", Slot(b, 2, 7))
        Assert.Equal(od, Slot(b, 2, 8))
        Assert.Equal(code, b.BOMPartNumber)
        Assert.Equal(descr, b.BOMDescription)
        Assert.Equal(50.0, CDbl(b.Components(4).Item(1).Variable(3).Value), 6)   ' on the top edge
    End Sub

    ''' <summary>On a moved, a turned or an assembled shaft the bearing of its bore sits on the shaft's edge;
    ''' on such a block's top face (r 0, no bore to find: the default 20) it sits at the hit point.</summary>
    <Theory>
    <InlineData(0, 10, "20")> <InlineData(1, 10, "20")> <InlineData(2, 10, "20")> <InlineData(0, 12.5, "25")> <InlineData(1, 12.5, "25")> <InlineData(2, 12.5, "25")>
    <InlineData(0, 0, "20")> <InlineData(1, 0, "20")> <InlineData(2, 0, "20")>
    Public Sub Drop_OnAMovedTurnedOrAssembledShaft_SitsOnItsEdge(where As Integer, r As Double, bore As String)
        Dim s = If(r = 0, ShaftTargets.Block(App, where), ShaftTargets.Shaft(App, where, r))
        Ctl(Of Button)(Drop(If(r = 0, HostDrops.BlockTopFace(s), HostDrops.CylinderEdge(s))), "btnOk").PerformClick()
        Assert.Equal(bore, Slot(If(r = 0, ShaftTargets.PlacedAt(s, 50, 30, 20), ShaftTargets.Placed(s)), 2, 7))
    End Sub

    <Fact>
    Public Sub Licensed_BallBearing_RingsSpanBoreToOutsideDiameter_WithBallsAndCustomProperties()
        Dim f = LicensedDrop.Open(Of dlgBearings)(New Placement(), HostDrops.CylinderEdge(Shaft))
        Assert.True(Ctl(Of TabControl)(f, "TabData").Visible)
        Ctl(Of CheckBox)(f, "ToggleDetailed1").Checked = True
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim b = Bearings().Single()
        Assert.Equal(10.0, RingRadii(b, "Inside Ring").Min(), 6)
        Assert.Equal(23.5, RingRadii(b, "Outside Ring").Max(), 6)
        Assert.Equal(8, b.Children.Single(Function(c) c.Name = "Balls").Children.Count)
        Dim props = b.CustomProps.Items.ToDictionary(Function(p) p.Key, Function(p) CStr(p.Value))
        Assert.Equal("6204", props("Size"))
        Assert.Equal("Grease", props("Lubrication"))
    End Sub

    <Fact>
    Public Sub Close_WithoutApply_DeletesThePreview()
        Dim f = Drop()
        Assert.Single(Bearings())
        Ctl(Of Button)(f, "btnCancel").PerformClick()
        Assert.Empty(Bearings())
    End Sub

    <Fact>
    Public Sub DoubleClick_EditsTheBearing_ToTheNextSize()
        Ctl(Of Button)(Drop(), "btnOk").PerformClick()
        HostDrops.DblClick(Bearings().Single())
        Dim f = Application.OpenForms.OfType(Of dlgBearings).Single()
        Dim bore = Ctl(Of ComboBox)(f, "ComboDiamInt")
        Assert.Equal("20", bore.Text)
        bore.SelectedItem = "25"
        Assert.Equal("6205", Ctl(Of TextBox)(f, "txtCode").Text)
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Dim b = Bearings().Single()
        Assert.Equal("6205", Slot(b, 2, 14))
        Assert.Equal("52", Slot(b, 2, 8))
        Assert.Equal(26.0, RingRadii(b, "Outside Ring").Max(), 6)
    End Sub

    <Fact>
    Public Sub DataFileLink_NamesTheTableOfTheChosenType()
        Dim f = Drop()
        Dim lbl = CType(GetType(dlgBearings).GetProperty("StatusLabelDatFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ToolStripItem)
        Assert.EndsWith("\Data\Ball1.dat", lbl.ToolTipText)
        Assert.True(My.Computer.FileSystem.FileExists(lbl.ToolTipText))
    End Sub

    <Fact>
    Public Sub TechGrid_ShowsTheLoadsAndSpeedsOfTheCode()
        Dim f = Drop()
        Dim grid = Ctl(Of DataGridView)(f, "GridTech")
        Assert.Equal("13500", grid.Rows(0).Cells(2).Value)
        Assert.Equal("20000", grid.Rows(3).Cells(2).Value)
    End Sub

    ''' <summary>Every point of the drawn sections under e (its rings when no rolling elements are drawn).</summary>
    Private Shared Function SectionPoints(e As Element) As IEnumerable(Of Double())
        Return e.Components(15).Items.Cast(Of Node).SelectMany(Function(n) n.Profile.Components(3).Items.Cast(Of Node).SelectMany(Function(p) p.Points)).
            Concat(e.Children.SelectMany(AddressOf SectionPoints))
    End Function

    ''' <summary>Each type the dialog offers, chosen from the family's drop-down: the rings lie between bore and
    ''' outside diameter and within the width.</summary>
    <Theory>
    <InlineData(0, "Ball", 2)> <InlineData(0, "Ball", 3)> <InlineData(0, "Ball", 4)> <InlineData(0, "Ball", 5)> <InlineData(0, "Ball", 6)>
    <InlineData(1, "Roller", 1)> <InlineData(1, "Roller", 2)> <InlineData(1, "Roller", 3)> <InlineData(1, "Roller", 4)> <InlineData(1, "Roller", 5)> <InlineData(1, "Roller", 6)>
    <InlineData(2, "Thrust", 1)> <InlineData(2, "Thrust", 2)> <InlineData(2, "Thrust", 3)> <InlineData(2, "Thrust", 4)>
    Public Sub Drop_EachTypeOfTheDialog_PlacesRingsWithinBoreAndOutsideDiameter(family As Integer, name As String, type As Integer)
        Dim f = Drop()
        Ctl(Of TabControl)(f, "TabTypes").SelectedIndex = family
        Dim opt = Ctl(Of RadioButton)(f, "Opt" & name & type)
        Ctl(Of Infragistics.Win.Misc.UltraDropDownButton)(f, "dropBtn" & name).DropDown()
        opt.Checked = True
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Dim od = If(family = 2, 35.0, 47.0), width = If(family = 2, 10.0, 14.0)
        Dim pts = SectionPoints(Bearings().Single()).ToList()
        Assert.NotEmpty(pts)
        Assert.All(pts, Sub(p) Assert.True(p(0) >= 10 - 0.000001 AndAlso p(0) <= od / 2 + 0.000001 AndAlso p(1) >= -0.000001 AndAlso p(1) <= width + 0.000001, $"({p(0)}, {p(1)})"))
    End Sub
End Class

''' <summary>The moved, turned and assembled targets and their check, shared by 011, 017, 019 and 028's drop tests.</summary>
Friend Module ShaftTargets
    ''' <summary>A shaft of radius r, 50 high, at (250,-120,60) (where 0), the same turned 90 degrees about Y (1), or at
    ''' (30,20,10) in an assembly moved to (-300,150,40) and turned 90 degrees about X (2).</summary>
    Friend Function Shaft(app As StandInApp, where As Integer, r As Double) As Element
        Return Moved(app, HostDrops.AddCylinder(app.ActiveScene, "Shaft", r, 50), where)
    End Function

    ''' <summary>A block 100x60x20, put where Shaft puts a shaft.</summary>
    Friend Function Block(app As StandInApp, where As Integer) As Element
        Return Moved(app, HostDrops.AddBlock(app.ActiveScene, "Block", 100, 60, 20), where)
    End Function

    ''' <summary>Puts s where Shaft puts a shaft.</summary>
    Friend Function Moved(app As StandInApp, s As Element, where As Integer) As Element
        If where = 2 Then
            Dim a = app.ActiveScene.AddAssembly("Assembly")
            a.AddChild(s) : s.Shift(30, 20, 10) : a.Rotate(1, Math.PI / 2) : a.Shift(-300, 150, 40)
        Else
            If where = 1 Then s.Rotate(2, Math.PI / 2)
            s.Shift(250, -120, 60)
        End If
        Return s
    End Function

    ''' <summary>The part dropped on s's top edge: beside s in its parent, at the edge's centre, its Z along the shaft's.</summary>
    Friend Function Placed(s As Element) As Element
        Dim p = s.ParentElement.Children.Single(Function(c) c IsNot s AndAlso c.Components(34).Count > 0)
        Dim m = s.Transform.M, t = p.Transform.M
        For j = 0 To 2
            Assert.Equal(50 * m(8 + j) + m(12 + j), t(12 + j), 6)
            Assert.Equal(m(8 + j), t(8 + j), 6)
        Next
        Return p
    End Function

    ''' <summary>The part dropped on s: beside s in its parent, at the point (x, y, z) of s's own frame.</summary>
    Friend Function PlacedAt(s As Element, x As Double, y As Double, z As Double) As Element
        Dim p = s.ParentElement.Children.Single(Function(c) c IsNot s AndAlso c.Components(34).Count > 0)
        Dim m = s.Transform.M, t = p.Transform.M
        For j = 0 To 2
            Assert.Equal(x * m(j) + y * m(4 + j) + z * m(8 + j) + m(12 + j), t(12 + j), 6)
        Next
        Return p
    End Function
End Module
