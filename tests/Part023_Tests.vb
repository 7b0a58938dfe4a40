Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports Orings

''' <summary>023 Orings: an O-ring dropped on a shaft edge with its seat, edited by double-click, cancelled.</summary>
Public Class Part023_Tests
    Implements IDisposable

    ' Spelled as 023's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Shaft As Element

    ''' <summary>The start's cylinder part, diameter 20, placed away from the scene's origin.</summary>
    Public Sub New()
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
            k.SetValue("NormeDir", data)
            k.SetValue("MaterialDir", IO.Path.Combine(data, "Norme", "Materials"))
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-ORings")   ' the dialog's remembered choices
        Catch
        End Try
        App.NewScene()
        Shaft = HostDrops.AddCylinder(App.ActiveScene, "Shaft", 10, 50)
        Shaft.Shift(200, 100, -20)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of dlgORings).ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The drop from the catalogue on a shaft's top edge (licensed: its dialog opened again as the drop
    ''' opens it behind a granted licence); the user then picks the shaft tab (its first type, dynamic).</summary>
    Private Function DropOnShaft(Optional target As Element = Nothing, Optional licensed As Boolean = False) As dlgORings
        Dim p As Placement
        Using New ModalCloser()
            p = HostDrops.Drop(App, "Orings.Placement", "OnDragDropCreateOring", HostDrops.CylinderEdge(If(target, Shaft)))
        End Using
        Dim f = Application.OpenForms.OfType(Of dlgORings).Single()
        If licensed Then
            Ctl(Of Button)(f, "btnCancel").PerformClick()
            f = New dlgORings With {.OnEdit = False, .LicenseExpired = False, .Placement = p, .IsOnSolidEdge = f.IsOnSolidEdge}
            f.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(App.hwnd)))
        End If
        Dim tabs = Ctl(Of Infragistics.Win.UltraWinTabControl.UltraTabControl)(f, "TabTypes")
        tabs.SelectedTab = tabs.Tabs(0)
        Return f
    End Function

    Private Function Rings() As List(Of Element)
        Return App.ActiveScene.Root.Children.Where(Function(c) "ORing".Equals(c.Components(34).Item(1).Variable(2, 1).Value)).ToList()
    End Function

    Private Function Seats(Optional part As Element = Nothing) As List(Of Element)
        Return If(part, Shaft).Children.Where(Function(c) "HORing".Equals(c.Components(34).Item(1).Variable(2, 1).Value)).ToList()
    End Function

    ''' <summary>The points of the shape's drawn section (x = radius, y = axial), rounded.</summary>
    Private Shared Function Points(shape As Element) As Double()
        Dim path As Node = CType(shape.Components(15).Item(1), Node).Profile.Components(3).Item(1)
        Return path.Points.SelectMany(Function(p) p).Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function

    <Fact>
    Public Sub DropOnShaftEdge_PlacesTheRingOfTheEdgeDiameterWithItsBOMData()
        Dim f = DropOnShaft()
        Assert.True(Ctl(Of Panel)(f, "PanelLicExpired").Visible)          ' the licence is refused here
        Assert.Equal("20", Ctl(Of ComboBox)(f, "ComboDiamShaft").Text)     ' sized from the edge
        Assert.Equal("16x2.4", Ctl(Of ComboBox)(f, "ComboCode").Text)
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Dim ring = Rings().Single()
        Assert.Equal(1, CInt(ring.Components(34).Item(1).Variable(1, 1).Value))   ' shaft, dynamic
        Assert.Equal("20", ring.Components(34).Item(1).Variable(2, 10).Value)
        Assert.Equal("2.4", ring.Components(34).Item(1).Variable(2, 11).Value)
        ' torus of section 2.4 between the shaft (20) and the ring's inner diameter (16)
        Assert.Equal({9.0, 0, -1.2, -1.2, 1.2, 1.2}, Points(ring.Children.Single()))
        Assert.Equal("O-ring 16x2.4", ring.Name)
        Assert.Equal("OR-16x2.4-NBR 70", ring.BOMPartNumber)
        Assert.Equal("O-ring 16x2.4 ISO 3601 dynamic NBR 70", ring.BOMDescription)
        Assert.Equal(1250.0, ring.MassDensity)
        Assert.Contains(New KeyValuePair(Of String, Object)("Catalogue number", "0160-024"), ring.CustomProps.Items)
        Assert.Equal("{41FFE156-E64A-11D4-85AB-00E08110F9CF}", ring.Components(43).Item(1).Variable(1).Value)
        Assert.Empty(Seats())
    End Sub

    ''' <summary>where: 0 moved, 1 also turned about Y, 2 in an assembly turned about X and moved.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub SeatModeCutsTheGrooveInTheCylinderToTheTableDimensions(where As Integer)
        Dim cyl = ShaftTargets.Shaft(App, where, 15)   ' d30, its top edge 50 above its origin
        Dim f = DropOnShaft(cyl, licensed:=True)
        Ctl(Of ComboBox)(f, "ComboHollowMode").SelectedIndex = 1             ' O-ring and seat
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Assert.Empty(Seats())
        Dim seat = Seats(cyl).Single()
        Assert.Equal("HORing 30", seat.Name)
        ' in the cylinder, a quarter of the groove width below its top edge; from the shaft radius 15 down to 12.8, width 4
        Assert.Equal({0.0, 0, 49}, {1, 2, 3}.Select(Function(i) Math.Round(CDbl(seat.Components(4).Item(1).Variable(i).Value), 6)))
        Assert.Equal({15, 4, 12.8, 4, 12.8, 0, 15, 0, 15, 4}, Points(seat))
        Assert.Equal(1, CInt(seat.Components(14).Item(1).Variable(1).Value))                       ' subtracted
        Assert.Equal(ShaftTargets.Placed(cyl).Id, CInt(seat.Components(34).Item(1).Variable(1, 2).Value))    ' linked to its ring
    End Sub

    ''' <summary>The ring's part also carries more custom properties than the dialog's grid has rows (25): all are shown.</summary>
    <Fact>
    Public Sub DoubleClickEditsTheRingToAnotherSize()
        Dim f = DropOnShaft()
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim ring = Rings().Single()
        For i = 2 To 30
            ring.CustomProps.AddCustomProp("Note " & i, "v" & i, False)
        Next

        Using New ModalCloser()
            Assert.IsType(Of Oring)(HostDrops.DblClick(ring))
        End Using
        Dim dlg = Application.OpenForms.OfType(Of dlgORings).Single()
        Assert.Equal("16x2.4", Ctl(Of ComboBox)(dlg, "ComboCode").Text)
        Dim grid = Ctl(Of DataGridView)(dlg, "GridCustom")
        Assert.Contains("v30", Enumerable.Range(0, grid.RowCount).Select(Function(i) CStr(grid.Rows(i).Cells(1).Value)))
        Dim code = Ctl(Of ComboBox)(dlg, "ComboCode")
        code.SelectedIndex = code.FindStringExact("26x3")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()

        Assert.Same(ring, Rings().Single())
        Assert.Equal("30", ring.Components(34).Item(1).Variable(2, 10).Value)
        Assert.Equal("3", ring.Components(34).Item(1).Variable(2, 11).Value)
        Assert.Equal({14.0, 0, -1.5, -1.5, 1.5, 1.5}, Points(ring.Children.Single()))   ' between 30 and 26
        Assert.Equal("OR-26x3-NBR 70", ring.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub CancelDeletesThePreview()
        Dim f = DropOnShaft()
        Assert.Single(Rings())
        Ctl(Of Button)(f, "btnCancel").PerformClick()
        Assert.Empty(Rings())
    End Sub

    <Fact>
    Public Sub DropOnAPlaneFaceIsRefused()
        Dim block = HostDrops.AddBlock(App.ActiveScene, "Block", 40, 40, 10)
        Using c As New ModalCloser()
            HostDrops.Drop(App, "Orings.Placement", "OnDragDropCreateOring", HostDrops.BlockTopFace(block))
            Assert.Contains(c.Texts, Function(t) t.StartsWith("Bad selection"))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of dlgORings)())
        Assert.Empty(Rings())
    End Sub

End Class
