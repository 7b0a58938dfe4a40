Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports IronCADStandIn
Imports FensaRio

''' <summary>030 FensaRio: the architectural sketcher opened from its drop, a room built in the scene, re-opened by double-click.</summary>
Public Class Part030_Tests
    Private ReadOnly m_app As New StandInApp()

    ''' <summary>The sketcher's folder (dimension presets, door and texture pictures, light configurations) as the user
    ''' sets it; each test starts with none of the sketcher's own settings kept.</summary>
    Public Sub New()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VB and VBA Program Settings\Sketcher", False)
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT")
            k.SetValue("ArchDir", IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data", "Arch")) & "/")
            k.Flush()
        End Using
    End Sub

    Private Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub
    Private Shared Function C(dlg As Form, name As String) As Object
        Return dlg.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(dlg)
    End Function

    ''' <summary>OnDragDrop_StartSketcher's work behind its licence check: the hook's application and page kept, the sketcher shown.</summary>
    Private Function Open(doc As SceneDoc) As dlgSketch
        Dim sk As New ICAppSketcher()
        Dim hook = HostDrops.EmptySpace(m_app, 0, 0, 0)
        SetField(sk, "m_objICAppl", hook.application)
        SetField(sk, "m_objICPage", hook.page)
        SetField(sk, "m_cIZBaseApp", hook.application.ZIronCADApp)
        Dim dlg As New dlgSketch With {.ICAppSketcher = sk}
        dlg.Show()
        Application.DoEvents()
        Return dlg
    End Function

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        m_app.NewScene()
        Using c As New ModalCloser()
            HostDrops.Drop(m_app, "ArchSketcher.ICAppSketcher", "OnDragDrop_StartSketcher", HostDrops.EmptySpace(m_app, 0, 0, 0))
            Assert.Contains(c.Texts, Function(s) s.Contains("License not found"))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of dlgSketch)())
    End Sub

    Private Shared Function Sk(dlg As dlgSketch) As SketcherCtrl
        Return CType(C(dlg, "SketcherCtrl"), SketcherCtrl)
    End Function
    Private Shared Sub Mouse(s As SketcherCtrl, what As String, p As Drawing.Point, Optional b As MouseButtons = MouseButtons.Left)
        s.GetType().GetMethod("OnMouse" & what, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(s, {New MouseEventArgs(b, 1, p.X, p.Y, 0)})
    End Sub
    ''' <summary>A click at a model point (mm): the move there, press and release.</summary>
    Private Shared Sub Click(dlg As dlgSketch, x As Double, y As Double, Optional b As MouseButtons = MouseButtons.Left)
        Dim p = Sk(dlg).ConvertModelPoint2Video(New WW.Math.Point2D(x, y))
        Mouse(Sk(dlg), "Move", p, MouseButtons.None)
        Mouse(Sk(dlg), "Down", p, b)
        Mouse(Sk(dlg), "Up", p, b)
    End Sub

    ''' <summary>Four walls 4 x 3 m (2.7 m high, 200 thick), a door in the first, a floor polygon on the room, a light in its middle.</summary>
    Private Sub DrawRoom(dlg As dlgSketch)
        C(dlg, "btnWall").PerformClick()
        C(dlg, "ComboWallH").Text = "2700"
        C(dlg, "ComboWallTh").Text = "200"
        For Each p In {(0, 0), (4000, 0), (4000, 3000), (0, 3000), (0, 0)}
            Click(dlg, p.Item1, p.Item2)
        Next
        Click(dlg, 0, 0, MouseButtons.Right)
        C(dlg, "btnDoor").PerformClick()
        C(dlg, "ComboWinDoorW").Text = "900"
        C(dlg, "ComboWinDoorH").Text = "2100"
        CType(C(dlg, "LVWinDoor1"), ListView).Items(0).Selected = True
        Click(dlg, 1000, 0)
        Click(dlg, 1500, 0)
        C(dlg, "btnPoly").PerformClick()
        C(dlg, "ComboPolyTh").Text = "150"
        For Each p In {(0, 0), (4000, 0), (4000, 3000), (0, 3000), (0, 0)}
            Click(dlg, p.Item1, p.Item2)
        Next
        C(dlg, "btnLigth").PerformClick()
        Click(dlg, 2000, 1500)
    End Sub

    <Fact>
    Public Sub RoomIsBuiltInTheScene()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        DrawRoom(dlg)
        Assert.Equal(4, Sk(dlg).WallList.Count)
        Assert.Single(Sk(dlg).WinDoorsList)
        Assert.Single(Sk(dlg).PolyList)
        Dim at = CType(Assert.Single(Sk(dlg).LightsList), Ligth).Position
        Using m As New ModalCloser()
            C(dlg, "tsBtnCrea3D").PerformClick()
            Assert.Empty(m.Texts)
        End Using
        Assert.False(dlg.Visible)
        Dim walls = Tagged(doc, "WALL")
        Assert.Equal(4, walls.Count)
        Assert.All(walls, Sub(w)
                              Assert.Equal("200", w.Components(34).item(1).Variable(1, 12).Value)
                              Assert.Equal("2700", w.Components(34).item(1).Variable(1, 13).Value)
                          End Sub)
        ' The door: its catalogue image is the finish's texture, and it is pinned in its wall (move control 1: no move).
        Dim door = Assert.Single(Tagged(doc, "WINDOOR"))
        Assert.EndsWith(".jpg", CStr(door.Components(7).item(1).TextureFile))
        Assert.Equal(1, CInt(door.Components(25).item(1).Variable(1).Value))
        Dim poly = Assert.Single(Tagged(doc, "POLYGONAL"))
        Assert.Equal("150", poly.Components(34).item(1).Variable(1, 13).Value)
        ' The light: made by the scene's light manager, its shape placed at the light's point, its configuration
        ' (the first Lights.dat lists for the light and lamp type, "Warm") applied: colour, and power 80 scaled by 0.5.
        Dim l = Assert.Single(doc.LightMgr.Lights)
        Assert.Equal({RGB(255, 200, 120), 0.4, True}, {l.Color, Math.Round(l.Intensity, 6), l.On})
        Assert.Equal({at.X, at.Y}, {1, 2}.Select(Function(i) CDbl(l.Shape.Components(4).item(1).Variable(i).Value)))
    End Sub

    Private Shared Function WallText(w As Wall) As String
        Return String.Join(" ", {w.P0.X, w.P0.Y, w.P1.X, w.P1.Y, w.Thickness, w.Height}.Select(Function(d) d.ToString("F3")))
    End Function

    ''' <summary>The room's parts tagged (slot 10 of their data) as WALL, WINDOOR or POLYGONAL.</summary>
    Private Shared Function Tagged(doc As SceneDoc, tag As String) As List(Of Element)
        Dim room = doc.Root.Children.Single(Function(e) e.Name = "Room")
        Return room.Children.Where(Function(e) e.Components(34).Count > 0 AndAlso e.Components(34).item(1).Variable(1, 10).Value = tag).ToList()
    End Function

    ''' <summary>The add-in as DblClick sets it up behind its licence check, on the room assembly.</summary>
    Private Shared Function ArchOf(room As Element) As ICAppSketcher
        Dim arch As New ICAppSketcher()
        SetField(arch, "m_objICAppl", room.application)
        SetField(arch, "m_objICPage", room.page)
        SetField(arch, "m_objArchAssembly", room)
        Return arch
    End Function

    ''' <summary>DblClick behind its licence check: the room assembly kept as the sketch, its text re-opened in the sketcher.</summary>
    Private Shared Function Reopen(doc As SceneDoc) As dlgSketch
        Dim room = doc.Root.Children.Single(Function(e) e.Name = "Room")
        Dim arch = ArchOf(room)
        arch.StartSketcher()
        Return Application.OpenForms.OfType(Of dlgSketch)().Single()
    End Function

    <Fact>
    Public Sub RoomReopensWithItsWalls()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        DrawRoom(dlg)
        Dim drawn = Sk(dlg).WallList.Cast(Of Wall).Select(AddressOf WallText).ToList()
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim again = Reopen(doc)
        Assert.Equal(drawn, Sk(again).WallList.Cast(Of Wall).Select(AddressOf WallText).ToList())
        Assert.Single(Sk(again).WinDoorsList)
        Assert.Single(Sk(again).PolyList)
        again.Close()
    End Sub

    ''' <summary>Reflection and texture chosen in the wall panel go to the wall drawn and, the panel showing them still,
    ''' to the next wall started with the wall button.</summary>
    <Fact>
    Public Sub WallPanelOptionsGoToTheWall()
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "btnWall").PerformClick()
        C(dlg, "OptWallReflession2").Checked = True
        CType(C(dlg, "ComboWallPaint"), ComboBox).SelectedIndex = 1
        Dim tex = CType(C(dlg, "LVWallTexture"), ListView).Items(0)
        tex.Selected = True
        Click(dlg, 0, 0)
        Click(dlg, 4000, 0)
        Click(dlg, 0, 0, MouseButtons.Right)
        C(dlg, "btnWall").PerformClick()
        Click(dlg, 0, 3000)
        Click(dlg, 4000, 3000)
        Assert.Equal(2, Sk(dlg).WallList.Count)
        Assert.All(Sk(dlg).WallList.Cast(Of Wall), Sub(w) Assert.Equal((40, tex.ImageKey), (w.Reflection, w.Texture)))
        dlg.Close()
    End Sub

    ''' <summary>Text typed into a panel's combo a key at a time, as a user types it over what the combo shows.</summary>
    Private Shared Sub Typed(dlg As dlgSketch, combo As String, text As String)
        For i = 1 To text.Length
            C(dlg, combo).Text = text.Substring(0, i)
        Next
    End Sub

    ''' <summary>Outer and inner walls, and the polygon types, each keep the sizes last used with them: a type chosen,
    ''' also while the panel shows another's, shows its own sizes, and the element drawn next gets them; the wall panel
    ''' opens again on the type last chosen.</summary>
    <Fact>
    Public Sub TypesKeepTheirSizes()
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "btnWall").PerformClick()
        Assert.True(C(dlg, "OptWallExt").Checked)
        For Each t In {("OptWallExt", "2800", "250"), ("OptWallInt", "2700", "100"), ("OptWallExt", "", ""), ("OptWallInt", "", "")}
            C(dlg, t.Item1).Checked = True
            If t.Item2 <> "" Then Typed(dlg, "ComboWallH", t.Item2) : Typed(dlg, "ComboWallTh", t.Item3)
            Dim y = 1000 * Sk(dlg).WallList.Count
            Click(dlg, 0, y)
            Click(dlg, 4000, y)
            Click(dlg, 0, 0, MouseButtons.Right)
        Next
        Assert.Equal({(250.0, 2800.0), (100.0, 2700.0), (250.0, 2800.0), (100.0, 2700.0)}, Sk(dlg).WallList.Cast(Of Wall).Select(Function(w) (w.Thickness, w.Height)))
        C(dlg, "btnWall").PerformClick()
        Assert.Equal((True, "100"), (CBool(C(dlg, "OptWallInt").Checked), CStr(C(dlg, "ComboWallTh").Text)))
        For Each t In {("OptPoly1", "1000", "100"), ("OptPoly2", "500", "200"), ("OptPoly3", "500", "50"), ("OptPoly2", "", ""), ("OptPoly1", "", "")}
            C(dlg, "btnPoly").PerformClick()
            C(dlg, t.Item1).Checked = True
            If t.Item2 <> "" Then Typed(dlg, "ComboPolyH", t.Item2) : Typed(dlg, "ComboPolyTh", t.Item3)
            Dim x = 5000 * Sk(dlg).PolyList.Count
            For Each p In {(x, 0), (x + 4000, 0), (x + 4000, 3000), (x, 0)}
                Click(dlg, p.Item1, p.Item2)
            Next
        Next
        Assert.Equal({(1000.0, 100.0), (500.0, 200.0), (500.0, 50.0), (500.0, 200.0), (1000.0, 100.0)}, Sk(dlg).PolyList.Cast(Of Polyline).Select(Function(p) (p.ZPosition, p.Height)))
        dlg.Close()
    End Sub

    ''' <summary>The settings dialog opens on the shipped data and its OK keeps the units, the roof and the floor's
    ''' thickness (the first preset): the room built next has both, the floor 300 mm thick.</summary>
    <Fact>
    Public Sub SettingsOkKeepsUnitsRoofAndFloor()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        UnitsSetInSettings(dlg, 1)
        Assert.Equal(WW.Cad.Model.DrawingUnits.Centimeters, Sk(dlg).Units)
        DrawRoom(dlg)
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim room = doc.Root.Children.Single(Function(e) e.Name = "Room")
        Assert.Single(room.Children, Function(e) e.Name = "Roof")
        Dim floor = room.Children.Single(Function(e) e.Name = "Floor")
        Assert.Equal(300.0, CDbl(floor.Children.Single().Components(14).item(1).Variable(55).Value))
    End Sub

    ''' <summary>A light takes the panel's options and the configuration Lights.dat lists for its light and lamp type;
    ''' a light of a type with none listed has none.</summary>
    <Fact>
    Public Sub LightTakesThePanelOptions()
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "btnLigth").PerformClick()
        Click(dlg, 1000, 1500)
        C(dlg, "OptLight2").Checked = True
        C(dlg, "OptLamp3").Checked = True
        C(dlg, "UDLampPower").Value = 150D
        Click(dlg, 2000, 1500)
        Dim l = Sk(dlg).LightsList.Cast(Of Ligth).ToList()
        Assert.Equal({0, 0, 80}, {l(0).TypeLight, l(0).TypeLamp, l(0).Power})
        Assert.Equal({1, 2, 150}, {l(1).TypeLight, l(1).TypeLamp, l(1).Power})
        Assert.Equal({"Warm", ""}, l.Select(Function(x) x.Config))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub DoubleClickIsRefusedWithoutLicence()
        Using m As New ModalCloser()
            Call New ICAppSketcher().DblClick(Nothing, 0, 0)
            Assert.Contains(m.Texts, Function(s) s.Contains("License not found"))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f Is dlgSketch OrElse TypeOf f Is dlgView))
    End Sub

    <Fact>
    Public Sub SketcherOpensReadyToSelect()
        Dim dlg = Open(m_app.NewScene())
        Assert.True(dlg.Visible)
        Assert.Equal("Select an element", CType(C(dlg, "tsLblPrompt"), ToolStripStatusLabel).Text)
        Assert.Equal(WW.Cad.Model.DrawingUnits.Millimeters, Sk(dlg).Units)
        dlg.Close()
    End Sub

    ''' <summary>The room built in the host's viewer variant: the wall goes through the 3D viewport with its door opening
    ''' cut out, and the viewport's OBJ writer gives back the solid 030 added (its volume by the divergence theorem).</summary>
    <Fact>
    Public Sub ViewerCutsTheDoorOutOfTheWall()
        m_app.Title = "IRONCAD COMPOSE"
        Dim dlg = Open(m_app.NewScene())
        WallWithDoor(dlg)
        Sk(dlg).Refresh()
        Dim w = CType(Sk(dlg).WallList(0), Wall)
        Assert.Equal(((w.P1.X - w.P0.X) * 2700 - 900 * 2100) * 200 / 1000000.0, Built3DVolume(dlg, "GARDENIAWall.obj") / 1000000.0, 3)
    End Sub

    ''' <summary>Creates the 3D room in the viewer and gives the volume of the solid its OBJ writer leaves in the named
    ''' file, by the divergence theorem.</summary>
    Private Shared Function Built3DVolume(dlg As Form, file As String) As Double
        Dim obj = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, file)
        IO.File.Delete(obj)
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim v As New List(Of Double())
        Dim vol = 0.0
        For Each l In IO.File.ReadAllLines(obj).Select(Function(s) s.Split(" "c))
            If l(0) = "v" Then v.Add(l.Skip(1).Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray())
            If l(0) = "f" Then
                Dim f = l.Skip(1).Select(Function(i) v(CInt(i) - 1)).ToList()
                For k = 1 To f.Count - 2
                    Dim a = f(0), b = f(k), c = f(k + 1)
                    vol += (a(0) * (b(1) * c(2) - b(2) * c(1)) - a(1) * (b(0) * c(2) - b(2) * c(0)) + a(2) * (b(0) * c(1) - b(1) * c(0))) / 6
                Next
            End If
        Next
        Return vol
    End Function

    ''' <summary>A polygon 4 x 3 m, 150 high, whose first side is stored as an arc (ratio 0.5: a half circle of radius 2 m
    ''' into the outline), built in the viewer: the solid has the arc, not its chord.</summary>
    <Fact>
    Public Sub ViewerBuildsThePolygonsFirstArc()
        m_app.Title = "IRONCAD COMPOSE"
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "btnPoly").PerformClick()
        C(dlg, "ComboPolyTh").Text = "150"
        For Each p In {(0, 0), (4000, 0), (4000, 3000), (0, 3000), (0, 0)}
            Click(dlg, p.Item1, p.Item2)
        Next
        CType(Sk(dlg).PolyList(0), Polyline).Elements(0).EllipticalRatio = 0.5
        Assert.Equal((4000 * 3000 - Math.PI * 2000 ^ 2 / 2) * 150 / 1000000000.0, Built3DVolume(dlg, "GARDENIAPoly.obj") / 1000000000.0, 1)
    End Sub

    ''' <summary>Opens the settings dialog from the sketch, chooses the units at index (OptUnitOfMeasure) and presses OK.</summary>
    Private Shared Sub UnitsSetInSettings(dlg As dlgSketch, index As Integer)
        Assert.True(Answer(Of dlgSettings)(Sub(f)
                                               CType(C(f, "OptUnitOfMeasure"), ComboBox).SelectedIndex = index
                                               CType(C(f, "btnOk"), Button).PerformClick()
                                           End Sub, Sub() C(dlg, "tsBtnSettings").PerformClick()))
    End Sub

    ''' <summary>Runs act; the first visible form of type T it opens is answered by reply, as the user does.</summary>
    Private Shared Function Answer(Of T As Form)(reply As Action(Of T), act As Action) As Boolean
        Dim shown As T = Nothing
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    shown = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                    If shown Is Nothing Then Exit Sub
                                    tm.Stop()
                                    reply(shown)
                                End Sub
            tm.Start()
            act()
        End Using
        Return shown IsNot Nothing
    End Function
    Private Shared Sub AssertAt(x As Double, y As Double, p As WW.Math.Point2D)
        Assert.Equal((Math.Round(x, 3), Math.Round(y, 3)), (Math.Round(p.X, 3), Math.Round(p.Y, 3)))
    End Sub

    ''' <summary>A wall's texture is kept as chosen when the built room is opened again in the sketcher.</summary>
    <Fact>
    Public Sub WallTextureIsKeptWhenTheRoomReopens()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        C(dlg, "btnWall").PerformClick()
        CType(C(dlg, "ComboWallPaint"), ComboBox).SelectedIndex = 1
        Dim tex = CType(C(dlg, "LVWallTexture"), ListView).Items(0)
        tex.Selected = True
        Click(dlg, 1000, 500)
        Click(dlg, 5000, 500)
        Click(dlg, 5000, 500, MouseButtons.Right)
        Assert.Equal(tex.ImageKey, CType(Sk(dlg).WallList(0), Wall).Texture)
        Using m As New ModalCloser()
            C(dlg, "tsBtnCrea3D").PerformClick()
            Assert.Empty(m.Texts)
        End Using
        Dim again = Reopen(doc)
        Dim walls = Sk(again).WallList.Cast(Of Wall).ToList()
        again.Close()
        Assert.Equal(tex.ImageKey, Assert.Single(walls).Texture)
    End Sub

    ''' <summary>A polygon away from the origin, 3 m high, its left side slanting from (1000, 3500) down to (2000, 500);
    ''' and the door panel's first door.</summary>
    Private Sub PolygonAndDoor(dlg As dlgSketch)
        C(dlg, "btnPoly").PerformClick()
        For Each p In {(2000, 500), (5000, 500), (5000, 3500), (1000, 3500), (2000, 500)}
            Click(dlg, p.Item1, p.Item2)
        Next
        Assert.Single(Sk(dlg).PolyList)
        C(dlg, "btnDoor").PerformClick()
        C(dlg, "ComboWinDoorW").Text = "900"
        C(dlg, "ComboWinDoorH").Text = "2100"
        CType(C(dlg, "LVWinDoor1"), ListView).Items(0).Selected = True
    End Sub

    ''' <summary>A door being placed on a polygon and cancelled with the right button: the next click, away from
    ''' everything, places no door.</summary>
    <Fact>
    Public Sub CancelledDoorOnAPolygonIsNotPlaced()
        Dim dlg = Open(m_app.NewScene())
        PolygonAndDoor(dlg)
        Click(dlg, 1166.667, 3000)
        Click(dlg, 1166.667, 3000, MouseButtons.Right)
        Click(dlg, 9000, 9000)
        Dim placed = Sk(dlg).WinDoorsList.Count
        dlg.Close()
        Assert.Equal(0, placed)
    End Sub

    ''' <summary>A door placed down the polygon's slanting left side (from y 3000 towards y 2000, heading about 288
    ''' degrees) opens into the polygon: its side is +90 from its heading, as the perpendicular from it meets the polygon's
    ''' right side at about 18 degrees.</summary>
    <Fact>
    Public Sub DoorDownAPolygonSideOpensInward()
        Dim dlg = Open(m_app.NewScene())
        PolygonAndDoor(dlg)
        Click(dlg, 1166.667, 3000)
        Click(dlg, 1500, 2000)
        Dim doors = Sk(dlg).WinDoorsList.Cast(Of WinDoor).ToList()
        dlg.Close()
        Dim d = Assert.Single(doors)
        Assert.InRange(d.Angle, 287.0, 290.0)
        Assert.Equal(90.0, d.Direction)
    End Sub

    ''' <summary>Two walls drawn on one line (1000 to 5000 to 9000, 500 up), the first one's end dragged back along that
    ''' line to 3000: the end moves, the next wall's start goes with it, and the drag goes on without an error.</summary>
    <Fact>
    Public Sub DraggingAWallEndInLineWithTheNextWall()
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "btnWall").PerformClick()
        C(dlg, "ComboWallTh").Text = "200"
        For Each p In {(1000, 500), (5000, 500), (9000, 500)}
            Click(dlg, p.Item1, p.Item2)
        Next
        Click(dlg, 9000, 500, MouseButtons.Right)
        C(dlg, "btnSelect").PerformClick()
        Click(dlg, 3000, 500)
        Dim a = CType(Sk(dlg).WallList(0), Wall), b = CType(Sk(dlg).WallList(1), Wall)
        Assert.True(a.IsSelected)
        Mouse(Sk(dlg), "Down", Sk(dlg).ConvertModelPoint2Video(New WW.Math.Point2D(5000, 500)))
        Mouse(Sk(dlg), "Move", Sk(dlg).ConvertModelPoint2Video(New WW.Math.Point2D(3000, 500)))
        dlg.Close()
        Assert.InRange(a.P1.X, 2950.0, 3050.0)
        AssertAt(a.P1.X, a.P0.Y, a.P1)
        AssertAt(a.P1.X, b.P1.Y, a.P1)
        AssertAt(a.P1.X, a.P1.Y, b.P0)
    End Sub

    ''' <summary>Units set by a measure: two points, metres chosen in the dialog and its button pressed; the sketch is
    ''' then in metres.</summary>
    <Fact>
    Public Sub MeasureSetsTheUnitsChosen()
        Dim dlg = Open(m_app.NewScene())
        C(dlg, "tsBtnSetUnit1").PerformClick()
        Click(dlg, 1000, 500)
        Assert.True(Answer(Of dlgMeasureToCADUnit)(Sub(f)
                                                       CType(C(f, "OptUnitOfMeasure"), ComboBox).SelectedIndex = 2
                                                       CType(C(f, "btnOk"), Button).PerformClick()
                                                   End Sub, Sub() Click(dlg, 5000, 500)))
        Dim units = Sk(dlg).Units
        dlg.Close()
        Assert.Equal(WW.Cad.Model.DrawingUnits.Meters, units)
    End Sub

    ''' <summary>Answers Mono's file dialogs with the names given, one each (its file-name box and accept button), and
    ''' closes any other modal form, or a file dialog once the names are used up; Asked counts the file dialogs.</summary>
    Private NotInheritable Class FileAnswers
        Implements IDisposable
        Private ReadOnly m_Timer As New Timer With {.Interval = 50}
        Private ReadOnly m_Names As Queue(Of String)
        Public Asked As Integer
        Public Sub New(ParamArray names As String())
            m_Names = New Queue(Of String)(names)
            AddHandler m_Timer.Tick, Sub()
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                             Dim box = All(f).OfType(Of ComboBox)().FirstOrDefault(Function(b) b.GetType() Is GetType(ComboBox) AndAlso b.DropDownStyle = ComboBoxStyle.DropDown)
                                             If box IsNot Nothing Then Asked += 1
                                             If box Is Nothing OrElse m_Names.Count = 0 Then f.Close() Else box.Text = m_Names.Dequeue() : CType(f.AcceptButton, Button).PerformClick()
                                         Next
                                     End Sub
            m_Timer.Start()
        End Sub
        Private Shared Function All(c As Control) As IEnumerable(Of Control)
            Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Timer.Dispose()
        End Sub
    End Class

    Private Shared Function NewFolder() As String
        Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "p030_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>The background colour chosen in the settings dialog (kept as "A;R;G;B;Name") is the sketch's background
    ''' when the sketcher opens next.</summary>
    <Fact>
    Public Sub BackgroundColourIsKeptForTheNextSketch()
        Dim dlg = Open(m_app.NewScene())
        Assert.True(Answer(Of dlgSettings)(Sub(f)
                                               C(f, "ColorPickerBackground").Color = Drawing.Color.FromArgb(255, 200, 30, 60)
                                               CType(C(f, "btnOk"), Button).PerformClick()
                                           End Sub, Sub() C(dlg, "tsBtnSettings").PerformClick()))
        dlg.Close()
        Dim again = Open(m_app.NewScene())
        Assert.Equal(Drawing.Color.FromArgb(255, 200, 30, 60).ToArgb(), Sk(again).BackColor.ToArgb())
        again.Close()
    End Sub

    ''' <summary>A sketch saved with a reference image, the image then moved next to the sketch file: the sketch opened
    ''' again shows the image from there when asked, without asking for the file.</summary>
    <Fact>
    Public Sub ImageMovedNextToTheSketchIsShownAgain()
        Dim d1 = NewFolder(), d2 = NewFolder()
        Dim img = IO.Path.Combine(d1, "plan.png"), xsk = IO.Path.Combine(d2, "room.xsk")
        Using b As New Drawing.Bitmap(40, 30)
            b.Save(img, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim dlg = Open(m_app.NewScene())
        Using New FileAnswers(img, xsk)
            C(dlg, "tsBtnOpenImageRefFile").PerformClick()
            C(dlg, "tsBtnSaveFile").PerformClick()
        End Using
        Assert.True(IO.File.Exists(xsk))
        dlg.Close()
        IO.File.Move(img, IO.Path.Combine(d2, "plan.png"))
        Dim again = Open(m_app.NewScene())
        Using a As New FileAnswers(xsk)
            C(again, "tsBtnFileOpen").PerformClick()
            Assert.Equal(xsk, Sk(again).FileName)
            C(again, "tsBtnShowImageRefFile").PerformClick()
            Assert.Equal(1, a.Asked)
        End Using
        Assert.Equal(IO.Path.Combine(d2, "plan.png"), Sk(again).ImageReferenceFile)
        Assert.NotEmpty(Sk(again).DxfModel.Images)
        again.Close()
    End Sub

    ''' <summary>An untitled sketch whose reference image is gone: showing it asks for the image file.</summary>
    <Fact>
    Public Sub ImageGoneFromAnUntitledSketchIsAskedFor()
        Dim img = IO.Path.Combine(NewFolder(), "plan.png")
        Using b As New Drawing.Bitmap(40, 30)
            b.Save(img, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim dlg = Open(m_app.NewScene())
        Using a As New FileAnswers(img)
            C(dlg, "tsBtnOpenImageRefFile").PerformClick()
            IO.File.Delete(img)
            C(dlg, "tsBtnShowImageRefFile").PerformClick()
            Assert.Equal(2, a.Asked)
        End Using
        Assert.Equal("", Sk(dlg).ImageReferenceFile)
        dlg.Close()
    End Sub

    ''' <summary>A CAD drawing with an arc from 300 to 60 degrees (centre 2000,1500, radius 1000) under the sketch: once the
    ''' cursor has rested on the arc, a wall started a few pixels off the arc's middle starts on it, at 3000,1500.</summary>
    <Fact>
    Public Sub WallSnapsToTheMiddleOfACadArc()
        Dim dxf = IO.Path.Combine(NewFolder(), "plan.dxf")
        Dim m As New WW.Cad.Model.DxfModel()
        m.Header.InsUnits = WW.Cad.Model.DrawingUnits.Millimeters
        m.Entities.Add(New WW.Cad.Model.Entities.DxfArc(New WW.Math.Point3D(2000, 1500, 0), 1000, 300 * Math.PI / 180, 60 * Math.PI / 180))
        WW.Cad.IO.DxfWriter.Write(dxf, m)
        Dim dlg = Open(m_app.NewScene())
        Using New FileAnswers(dxf)
            C(dlg, "tsBtnOpenCADFile").PerformClick()
        End Using
        C(dlg, "btnWall").PerformClick()
        Dim mid = Sk(dlg).ConvertModelPoint2Video(New WW.Math.Point2D(3000, 1500))
        ' The pointer itself rests there: the sketcher follows the real pointer while it waits.
        Dim was = Cursor.Position
        Cursor.Position = Sk(dlg).PointToScreen(mid)
        Mouse(Sk(dlg), "Move", mid, MouseButtons.None)
        Dim until = Now.AddSeconds(1)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Dim near As New Drawing.Point(mid.X + 3, mid.Y + 3)
        Mouse(Sk(dlg), "Move", near, MouseButtons.None)
        Mouse(Sk(dlg), "Down", near)
        Mouse(Sk(dlg), "Up", near)
        Click(dlg, 3000, 4000)
        Click(dlg, 3000, 4000, MouseButtons.Right)
        Cursor.Position = was
        Dim w = CType(Assert.Single(Sk(dlg).WallList), Wall)
        Assert.Equal((3000.0, 1500.0), (Math.Round(w.P0.X, 6), Math.Round(w.P0.Y, 6)))
        dlg.Close()
    End Sub

    ''' <summary>A wall from (1000,500) to (5000,500) with a door of the first catalogue type (its first picture) at 2000-2500.</summary>
    Private Shared Function WallWithDoor(dlg As dlgSketch) As WinDoor
        C(dlg, "btnWall").PerformClick()
        C(dlg, "ComboWallH").Text = "2700"
        C(dlg, "ComboWallTh").Text = "200"
        Click(dlg, 1000, 500)
        Click(dlg, 5000, 500)
        Click(dlg, 0, 0, MouseButtons.Right)
        C(dlg, "btnDoor").PerformClick()
        C(dlg, "ComboWinDoorW").Text = "900"
        C(dlg, "ComboWinDoorH").Text = "2100"
        CType(C(dlg, "LVWinDoor1"), ListView).Items(0).Selected = True
        Click(dlg, 2000, 500)
        Click(dlg, 2500, 500)
        Return CType(Assert.Single(Sk(dlg).WinDoorsList), WinDoor)
    End Function

    ''' <summary>The element's dialog opened as the user opens it (select, double-click on the element), driven by act while
    ''' it shows; gives back the error its buttons raised, and whether the dialog closed itself.</summary>
    Private Shared Function EditAt(Of T As Form)(dlg As dlgSketch, at As WW.Math.Point2D, act As Action(Of T)) As (err As Exception, closed As Boolean)
        Dim err As Exception = Nothing
        Dim closed As Boolean
        C(dlg, "btnSelect").PerformClick()
        Assert.True(Answer(Of T)(Sub(f)
                                     Try
                                         act(f)
                                     Catch ex As Exception
                                         err = ex
                                     End Try
                                     closed = Not f.Visible
                                     If Not closed Then f.Close()
                                 End Sub,
                                 Sub()
                                     Try
                                         Mouse(Sk(dlg), "DoubleClick", Sk(dlg).ConvertModelPoint2Video(at))
                                     Catch ex As TargetInvocationException
                                         err = ex.InnerException
                                     End Try
                                 End Sub))
        Return (err, closed)
    End Function

    ''' <summary>The door's dialog with no picture selected in its list (the user clicked the list's blank area): OK applies
    ''' the new width, keeps the door's picture and closes.</summary>
    <Fact>
    Public Sub DoorDialogOkWithNoPictureSelected()
        Dim dlg = Open(m_app.NewScene())
        Dim door = WallWithDoor(dlg)
        Dim pic = door.Name
        Assert.NotEqual("", pic)
        Dim r = EditAt(Of dlgWinDoor)(dlg, door.Position, Sub(f)
                                                             CType(C(f, "LVWinDoor1"), ListView).SelectedItems.Clear()
                                                             C(f, "ComboWinDoorW").Text = "1200"
                                                             C(f, "btnOk").PerformClick()
                                                         End Sub)
        dlg.Close()
        Assert.Null(r.err)
        Assert.True(r.closed)
        Assert.Equal((1200.0, pic), (door.Width, door.Name))
    End Sub

    ''' <summary>The door's dialog opens when the picture the door was given has since been taken out of the catalogue
    ''' folder; OK applies the new height and keeps the door's picture.</summary>
    <Fact>
    Public Sub DoorDialogOpensWhenItsPictureIsGone()
        Dim dlg = Open(m_app.NewScene())
        Dim door = WallWithDoor(dlg)
        Dim pic = door.Name
        Dim away = IO.Path.Combine(IO.Path.GetTempPath(), "g030door" & Guid.NewGuid().ToString("N") & ".jpg")
        IO.File.Move(pic, away)
        Dim r As (err As Exception, closed As Boolean)
        Try
            r = EditAt(Of dlgWinDoor)(dlg, door.Position, Sub(f)
                                                             C(f, "ComboWinDoorH").Text = "2000"
                                                             C(f, "btnOk").PerformClick()
                                                         End Sub)
        Finally
            IO.File.Move(away, pic)
            dlg.Close()
        End Try
        Assert.Null(r.err)
        Assert.True(r.closed)
        Assert.Equal((2000.0, pic), (door.Height, door.Name))
    End Sub

    ''' <summary>A room of four walls and a light built, re-opened, two walls deleted (each selected with a click, Delete key)
    ''' and the room built again into the same assembly, in the host and in its viewer variant: opened once more, the
    ''' sketch has the two walls left and its one light, not the old text's lines past the shorter new text's end.</summary>
    <Theory>
    <InlineData("CAD host stand-in")>
    <InlineData("IRONCAD COMPOSE")>
    Public Sub RoomRebuiltWithFewerWallsReopensAsBuilt(title As String)
        m_app.Title = title
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        C(dlg, "btnWall").PerformClick()
        For Each p In {(0, 0), (4000, 0), (4000, 3000), (0, 3000), (0, 0)}
            Click(dlg, p.Item1, p.Item2)
        Next
        Click(dlg, 0, 0, MouseButtons.Right)
        C(dlg, "btnLigth").PerformClick()
        Click(dlg, 2000, 1500)
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim again = Reopen(doc)
        For Each p In {(2000, 0), (4000, 1500)}
            Click(again, p.Item1, p.Item2)
            Sk(again).GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Sk(again), {New KeyEventArgs(Keys.Delete)})
        Next
        Dim left = Sk(again).WallList.Cast(Of Wall).Select(AddressOf WallText).ToList()
        Assert.Equal(2, left.Count)
        Using m As New ModalCloser()
            C(again, "tsBtnCrea3D").PerformClick()
            Assert.Empty(m.Texts)
        End Using
        Dim third = Reopen(doc)
        Dim walls = Sk(third).WallList.Cast(Of Wall).Select(AddressOf WallText).ToList()
        Dim lights = Sk(third).LightsList.Count
        third.Close()
        Assert.Equal(left, walls)
        Assert.Equal(1, lights)
    End Sub

    ''' <summary>The corners (min X, Y, Z, then max) of the vertices the viewport's OBJ writer left in the named file.</summary>
    Private Shared Function ObjBox(file As String) As Double()
        Dim r = {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
        For Each l In IO.File.ReadAllLines(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, file)).Select(Function(s) s.Split(" "c))
            If l(0) <> "v" Then Continue For
            For i = 0 To 2
                Dim d = Double.Parse(l(i + 1), Globalization.CultureInfo.InvariantCulture)
                r(i) = Math.Min(r(i), d) : r(i + 3) = Math.Max(r(i + 3), d)
            Next
        Next
        Return r
    End Function

    ''' <summary>A page in centimetres, the sketch in millimetres: the viewer builds a wall 1 m from the origin with its
    ''' door 900 x 2100 cut out, and the door part 90 cm wide from its point on the wall, all in page units.</summary>
    <Fact>
    Public Sub ViewerBuildsTheDoorInPageUnits()
        m_app.Title = "IRONCAD COMPOSE"
        Dim doc = m_app.NewScene()
        doc.Page.LengthUnits = 1
        Dim dlg = Open(doc)
        Dim d = WallWithDoor(dlg)
        Sk(dlg).Refresh()
        Dim w = CType(Sk(dlg).WallList(0), Wall)
        Assert.Equal(((w.P1.X - w.P0.X) / 10 * 270 - 90 * 210) * 20 / 1000000.0, Built3DVolume(dlg, "GARDENIAWall.obj") / 1000000.0, 3)
        Dim b = ObjBox("GARDENIADoor.obj")
        Assert.Equal(d.Position.X / 10, b(0), 6)
        Assert.Equal(d.Position.X / 10 + 90, b(3), 6)
    End Sub

    ''' <summary>A wall with a door built, opened again and made 3 m high in its dialog, built again: the wall part's one
    ''' wall solid (beside the door's opening) is 3 m high.</summary>
    <Fact>
    Public Sub WallWithADoorRebuiltTaller()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        WallWithDoor(dlg)
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim again = Reopen(doc)
        Dim r = EditAt(Of dlgWall)(again, New WW.Math.Point2D(4000, 400), Sub(f)
                                                                             C(f, "ComboWallH").Text = "3000"
                                                                             C(f, "btnOk").PerformClick()
                                                                         End Sub)
        Assert.Null(r.err)
        C(again, "tsBtnCrea3D").PerformClick()
        Dim solids = Assert.Single(Tagged(doc, "WALL")).Children.Where(Function(e) e.Components(34).Count > 0 AndAlso e.Components(34).item(1).Variable(1, 10).Value = "WALL")
        Assert.Equal(3000.0, CDbl(Assert.Single(solids).Components(14).item(1).Variable(55).Value))
    End Sub

    ''' <summary>A room built in the host's viewer variant, opened again and built in the host: its wall is the host's own
    ''' part with its wall solid, not the viewer's mesh left in place.</summary>
    <Fact>
    Public Sub RoomBuiltInTheViewerIsRebuiltInTheHost()
        m_app.Title = "IRONCAD COMPOSE"
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        WallWithDoor(dlg)
        C(dlg, "tsBtnCrea3D").PerformClick()
        Assert.Equal("GARDENIAWall", Assert.Single(Tagged(doc, "WALL")).Name)
        m_app.Title = "CAD host stand-in"
        C(Reopen(doc), "tsBtnCrea3D").PerformClick()
        Dim wall = Assert.Single(Tagged(doc, "WALL"))
        Assert.Equal("Wall", wall.Name)
        Assert.Single(wall.Children, Function(e) e.Name = "Wall")
    End Sub

    ''' <summary>The viewer as a double-click on the room opens it behind its licence check: the room's text as a sketch
    ''' file, shown.</summary>
    Private Shared Function View(doc As SceneDoc) As dlgView
        Dim room = doc.Root.Children.Single(Function(e) e.Name = "Room")
        Dim arch = ArchOf(room)
        Dim file = IO.Path.GetTempFileName(), text = room.Components(34).item(1)
        IO.File.WriteAllLines(file, Enumerable.Range(10, 100000).Select(Function(i) CStr(text.Variable(1, i).Value)).TakeWhile(Function(s) s <> ""))
        Dim dlg As New dlgView With {.ICAppSketcher = arch, .ICPage = room.page}
        Assert.True(CType(C(dlg, "SketcherCtrl"), SketcherCtrl).OpenFile(file))
        dlg.Show()
        Return dlg
    End Function

    ''' <summary>A wall drawn with a camera of the given height at (2000, 3000) looking along +X, built, and the viewer
    ''' opened with the camera picked there: the viewer, and the camera's sketch position in at.</summary>
    Private Shared Function CameraPickedInTheViewer(doc As SceneDoc, dlg As dlgSketch, height As String, ByRef at As WW.Math.Point2D) As dlgView
        C(dlg, "btnWall").PerformClick()
        Click(dlg, 1000, 500) : Click(dlg, 5000, 500) : Click(dlg, 5000, 500, MouseButtons.Right)
        C(dlg, "btnCamera").PerformClick()
        C(dlg, "ComboCameraHeight").Text = height
        Click(dlg, 2000, 3000) : Click(dlg, 4000, 3000)
        at = CType(Assert.Single(Sk(dlg).CamerasList), FensaRio.Camera).Position
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim v = View(doc)
        Dim s = CType(C(v, "SketcherCtrl"), SketcherCtrl), p = s.ConvertModelPoint2Video(at)
        Mouse(s, "Down", p) : Mouse(s, "Up", p)
        Return v
    End Function

    ''' <summary>A sketch in yards with a wall and a camera 1.5 yd high, built, shown in the viewer and the camera picked
    ''' there: the scene's camera is 1.3716 m high, the viewer's height slider (in mm) stands at 1372, and moved to 1829
    ''' it sets 2 yd.</summary>
    <Fact>
    Public Sub ViewerHeightSliderInYards()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        UnitsSetInSettings(dlg, 5)
        Dim at As WW.Math.Point2D, v = CameraPickedInTheViewer(doc, dlg, "1.5", at)
        Dim s = CType(C(v, "SketcherCtrl"), SketcherCtrl), track = CType(C(v, "TrackHeight"), TrackBar)
        Dim shown = track.Value, high = CType(doc.Page.ActivePane.Camera.Position, Double())(2)
        track.Value = 1829
        v.GetType().GetMethod("TrackHeight_Scroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(v, {track, EventArgs.Empty})
        Dim set2 = Math.Round(CType(s.CamerasList(0), FensaRio.Camera).Height, 3)
        v.Close()
        Assert.Equal((1372, 1.3716, 2.0), (shown, Math.Round(high, 6), set2))
    End Sub

    ''' <summary>A polygon built, opened again, its corner at (5000, 3500) dragged to (6000, 4000) and built again: the
    ''' polygon part holds the moved corner and its one polygon solid.</summary>
    <Fact>
    Public Sub PolygonCornerMovedIsRebuilt()
        Dim doc = m_app.NewScene()
        Dim dlg = Open(doc)
        C(dlg, "btnPoly").PerformClick()
        For Each p In {(1000, 500), (5000, 500), (5000, 3500), (1000, 3500), (1000, 500)}
            Click(dlg, p.Item1, p.Item2)
        Next
        C(dlg, "tsBtnCrea3D").PerformClick()
        Dim again = Reopen(doc)
        C(again, "btnSelect").PerformClick()
        Click(again, 3000, 500)
        Dim poly = CType(Assert.Single(Sk(again).PolyList), Polyline)
        Assert.True(poly.IsSelected)
        Mouse(Sk(again), "Down", Sk(again).ConvertModelPoint2Video(New WW.Math.Point2D(5000, 3500)))
        Mouse(Sk(again), "Move", Sk(again).ConvertModelPoint2Video(New WW.Math.Point2D(6000, 4000)))
        Dim moved = poly.Elements(2).PStart
        Assert.InRange(moved.X, 5950.0, 6050.0)
        C(again, "tsBtnCrea3D").PerformClick()
        Dim part = Assert.Single(Tagged(doc, "POLYGONAL"))
        Dim corner = CStr(part.Components(34).item(1).Variable(1, 21).Value).Split(";"c).Select(Function(s) Math.Round(Val(s), 3))
        Assert.Equal({Math.Round(moved.X, 3), Math.Round(moved.Y, 3)}, corner)
        Assert.Single(part.Children, Function(e) e.Components(34).Count > 0 AndAlso CStr(e.Components(34).item(1).Variable(1, 10).Value) = "POLYGONAL")
    End Sub

    ''' <summary>A page in centimetres, the sketch in millimetres with a camera at (2000, 3000), 1500 high, looking along
    ''' +X: picked in the viewer, the scene's camera (in metres) stands at (2, 3, 1.5).</summary>
    <Fact>
    Public Sub ViewerPutsTheCameraInMetres()
        Dim doc = m_app.NewScene()
        doc.Page.LengthUnits = 1
        Dim dlg = Open(doc)
        Dim at As WW.Math.Point2D
        CameraPickedInTheViewer(doc, dlg, "1500", at).Close()
        Dim cam = CType(doc.Page.ActivePane.Camera.Position, Double())
        Assert.Equal({Math.Round(at.X / 1000, 6), Math.Round(at.Y / 1000, 6), 1.5}, cam.Select(Function(d) Math.Round(d, 6)))
    End Sub
End Class
