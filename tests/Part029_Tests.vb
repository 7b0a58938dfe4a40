Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports SelreZo

''' <summary>029 SelreZo: custom steel sections from the profile library (data/IPROLibrary/Profiles), placed where they
''' are dropped, edited by double-click, updated, and their variant applied to the assembly or the scene.</summary>
Public Class Part029_Tests
    Implements IDisposable

    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()

    Public Sub New()
        Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("IPROLibraryDir", IO.Path.Combine(data, "IPROLibrary") & IO.Path.DirectorySeparatorChar)
            k.SetValue("MaterialDir", IO.Path.Combine(data, "Norme", "Materials"))
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-CustomSteels")
        Catch
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The drop on target just behind its licence check (the Placement's work from there on): the dialog it opens.</summary>
    Private Function DropOn(target As DragDropHook) As dlgCustomSteels
        GetType(Placement).GetMethod("PlaceCustomSteel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(New Placement(), {target})
        Return Application.OpenForms.OfType(Of dlgCustomSteels)().Last()
    End Function

    ''' <summary>As the user does: picks the group, then the model in the drop-down list, types the length, presses OK.</summary>
    Private Shared Sub Pick(dlg As dlgCustomSteels, group As String, model As String, length As String)
        Dim g = Ctl(Of ComboBox)(dlg, "ComboGroup")
        g.SelectedIndex = g.FindStringExact(group)
        Dim lv = Ctl(Of Infragistics.Win.UltraWinListView.UltraListView)(dlg, "UltraListViewSteels")
        lv.Items.Cast(Of Infragistics.Win.UltraWinListView.UltraListViewItem)().Single(Function(i) i.Text = model).Activate()
        Ctl(Of TextBox)(dlg, "txtLength").Text = length
    End Sub

    Private Function Steel(name As String) As Element
        Return Doc.Root.Children.Single(Function(c) c.Name = name)
    End Function

    ''' <summary>Length, width, height of a steel shape's sizebox.</summary>
    Private Shared Function Size(shape As Element) As Double()
        Return {1, 2, 3}.Select(Function(v) CDbl(shape.Components(1).Item(1).Variable(v).Value)).ToArray()
    End Function

    <Fact>
    Public Sub DropWithoutLicenceCreatesNothing()
        Using New ModalCloser()
            HostDrops.Drop(App, "SelreZo.Placement", "OnDragDropCreateCustomSteel", HostDrops.EmptySpace(App, 0, 0, 0))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of dlgCustomSteels)())
        Assert.Empty(Doc.Root.Children)
    End Sub

    <Theory>
    <InlineData("IPE", "IPE100", 55.0, 100.0, "IPE beam")>
    <InlineData("UPN", "UPN80", 45.0, 80.0, "UPN channel")>
    Public Sub DropCreatesTheSectionOfEachFamilyWithItsTableSizesAndBOMData(group As String, model As String, w As Double, h As Double, descr As String)
        Dim dlg = DropOn(HostDrops.EmptySpace(App, 100, 50, 0))
        Pick(dlg, group, model, "750")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()

        Dim part = Steel(model)
        Dim shape = part.Children.Single()
        Assert.Equal({w, h, 750.0}, Size(shape))
        Assert.Equal({100.0, 50.0, 0.0}, {1, 2, 3}.Select(Function(v) CDbl(part.Components(4).Item(1).Variable(v).Value)))
        Assert.Equal(descr, part.BOMDescription)
        Assert.Equal("CustomSteel", part.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal(group, part.Components(34).Item(1).Variable(2, 11).Value)
        Assert.Equal("{C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132}", part.Components(43).Item(1).Variable(1).Value)
        Assert.Equal(7850.0, part.MassDensity)
        Assert.False(App.SilentMode)                                    ' the host's own dialogs show again
    End Sub

    ''' <summary>A cut at one end only, turned to 270 degrees, names its cut type by letter and angle.</summary>
    <Theory>
    <InlineData("ToggleStartSection", "ComboOrientStart", "txtAngleStart")>
    <InlineData("ToggleEndSection", "ComboOrientEnd", "txtAngleEnd")>
    Public Sub DropWithACutAtOneEndNamesItsCutType(toggle As String, orient As String, angle As String)
        Dim dlg = DropOn(HostDrops.EmptySpace(App, 0, 0, 0))
        Pick(dlg, "IPE", "IPE100", "500")
        Ctl(Of CheckBox)(dlg, toggle).Checked = True
        Ctl(Of ComboBox)(dlg, orient).SelectedIndex = 3
        Ctl(Of TextBox)(dlg, angle).Text = "30"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("C, a=30", Steel("IPE100").CustomProps.GetValueByName("Cut type"))
    End Sub

    ''' <summary>A group whose BOM row names a custom data file of 30 lines: the part carries every one, the last too.</summary>
    <Fact>
    Public Sub DropGivesThePartEveryLineOfALongCustomFile()
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p029_" & Guid.NewGuid().ToString("N"))).FullName
        Dim prof = IO.Path.Combine(folder, "Profiles")
        My.Computer.FileSystem.CopyDirectory(IO.Path.Combine(Registry.CurrentUser.OpenSubKey(Key).GetValue("IPROLibraryDir"), "Profiles"), prof)
        Dim bom = IO.Path.Combine(prof, "GARSAVIKLib_BOM.ini")
        IO.File.WriteAllText(bom, IO.File.ReadAllText(bom).Replace("IPE;<DEFAULT>;<C>;IPE beam", "IPE;<DEFAULT>;<C>;IPE beam;IPE.cst"))
        IO.File.WriteAllLines(IO.Path.Combine(prof, "IPE.cst"), Enumerable.Range(1, 30).Select(Function(i) "K" & i & "=v" & i))
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("IPROLibraryDir", folder & IO.Path.DirectorySeparatorChar)
        End Using
        Dim dlg = DropOn(HostDrops.EmptySpace(App, 100, 50, 0))
        Pick(dlg, "IPE", "IPE100", "750")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal("v30", Steel("IPE100").CustomProps.GetValueByName("K30"))
    End Sub

    Private Function Create(model As String, target As DragDropHook, Optional length As String = "1000") As Element
        Dim dlg = DropOn(target)
        Pick(dlg, "IPE", model, length)
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Return If(target.FastenerParent, Doc.Root).Children.Last()
    End Function

    ''' <summary>Dropped on the top face of a plate part moved and turned in a moved assembly, the section lands beside the
    ''' plate (in the assembly) at the face's centre, standing along the face's normal.</summary>
    <Fact>
    Public Sub DroppedOnAPartTheSectionLandsBesideItOnTheFace()
        Dim frame = Doc.AddAssembly("Frame")
        Dim plate = HostDrops.AddBlock(Doc, "Plate", 100, 60, 20)
        frame.AddChild(plate)
        frame.Shift(-300, 150, 40)
        plate.Shift(250, -120, 60)
        plate.Rotate(2, Math.PI / 2)                    ' its top face (normal +Z) now looks along the frame's -X
        Dim part = Create("IPE100", HostDrops.BlockTopFace(plate))
        Assert.Same(frame, part.ParentElement)
        Assert.Equal({230.0, -90.0, 110.0}, {1, 2, 3}.Select(Function(v) Math.Round(CDbl(part.Components(4).Item(1).Variable(v).Value), 6)))
        Dim n(2) As Double
        part.GetNormal(n(0), n(1), n(2))
        Assert.Equal({-1.0, 0.0, 0.0}, n.Select(Function(v) Math.Round(v, 6) + 0.0))
    End Sub

    ''' <summary>Dropped on an edge (2) or a vertex (1) of the top of a block moved (where 0), moved and turned (1) or in a
    ''' moved and turned assembly (2), carrying a variable component as the suite's parts do or plain, the section lands
    ''' beside the block at that point.</summary>
    <Theory>
    <InlineData(0, 2, True)>
    <InlineData(1, 2, True)>
    <InlineData(2, 2, True)>
    <InlineData(0, 1, True)>
    <InlineData(1, 1, True)>
    <InlineData(2, 1, True)>
    <InlineData(2, 1, False)>
    Public Sub DroppedOnAnEdgeOrVertexTheSectionSitsAtThatPoint(where As Integer, hitType As Integer, tagged As Boolean)
        Dim block = ShaftTargets.Block(App, where)
        If tagged Then block.Components(34).Add()
        Dim p = If(hitType = 2, {35.0, 60.0, 20.0}, {100.0, 60.0, 20.0})
        Dim hook = HostDrops.BlockTopFace(block)
        hook.HitElementType = hitType
        hook.HitElement.GeometryType = If(hitType = 2, 10, 0)
        hook.HitPoint = p
        hook.HitElement.PickPointX = p(0) : hook.HitElement.PickPointY = p(1) : hook.HitElement.PickPointZ = p(2)
        Create("IPE100", hook)
        ShaftTargets.PlacedAt(block, p(0), p(1), p(2))
    End Sub

    <Fact>
    Public Sub DoubleClickWithoutLicenceOpensNoDialog()
        Dim part = Create("IPE100", HostDrops.EmptySpace(App, 0, 0, 0))
        Using New ModalCloser()
            Assert.IsType(Of SelreZo.SelreZo)(HostDrops.DblClick(part))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of dlgCustomSteels)().Where(Function(f) f.Visible))
    End Sub

    ''' <summary>Edited behind the licence, the length is measured up to the plate above the section (then moved lower) and
    ''' the same part takes it; the same with both in an assembly turned 90 degrees about X and moved.</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub EditBehindTheLicenceMeasuresTheLengthUpToThePlateAndChangesTheSamePart(turned As Boolean)
        Dim part = Create("IPE100", HostDrops.EmptySpace(App, 300, -80, 0), "200")
        Dim plate = HostDrops.AddBlock(Doc, "Plate", 100, 100, 30)
        plate.Shift(250, -130, 420)
        Dim frame = If(turned, Doc.AddAssembly("Frame"), Doc.Root)
        If turned Then frame.AddChild(part) : frame.AddChild(plate) : frame.Rotate(1, Math.PI / 2) : frame.Shift(-300, 150, 40)
        Dim dlg As New dlgCustomSteels() With {.ICPage = Doc.Page, .OnEdit = True, .ComponentToEdit = New SelreZo.SelreZo(part), .PartToEdit = part}
        dlg.Show()
        Dim length = Ctl(Of TextBox)(dlg, "txtLength")
        Assert.Equal("200", length.Text)
        Ctl(Of Button)(dlg, "btnCalcLen").PerformClick()
        Assert.Equal("420", length.Text)
        plate.Components(4).Item(1).Variable(3).Value = 275.5
        Ctl(Of Button)(dlg, "btnCalcLen").PerformClick()
        Assert.Equal("275.5", length.Text)
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.Equal(275.5, Size(part.Children.Single())(2))
        Assert.Same(part, frame.Children.Single(Function(c) c.Name = "IPE100"))
    End Sub

    ''' <summary>A plate above the section but off to its side (within the ray's reach) is measured up to its nearest
    ''' corner, whichever way that corner lies.</summary>
    <Fact>
    Public Sub EditMeasuresTheLengthUpToAPlateAboveAndAside()
        Dim part = Create("IPE100", HostDrops.EmptySpace(App, 0, 0, 0), "200")
        HostDrops.AddBlock(Doc, "Plate", 100, 100, 30).Shift(-130, -130, 60)
        Dim dlg As New dlgCustomSteels() With {.ICPage = Doc.Page, .OnEdit = True, .ComponentToEdit = New SelreZo.SelreZo(part), .PartToEdit = part}
        dlg.Show()
        Ctl(Of Button)(dlg, "btnCalcLen").PerformClick()
        Assert.Equal("73.485", Ctl(Of TextBox)(dlg, "txtLength").Text)      ' to (-30, -30, 60)
    End Sub

    <Fact>
    Public Sub ActiveVariantIsAppliedToTheSceneThenToTheAssembly()
        Dim frame = Doc.AddAssembly("Frame")
        Dim plate = HostDrops.AddBlock(Doc, "Plate", 100, 60, 20)
        frame.AddChild(plate)
        Dim a = Create("IPE120", HostDrops.BlockTopFace(plate))          ' dropped on the plate: beside it, in the frame
        Dim b = Create("IPE120", HostDrops.BlockTopFace(plate))
        Dim c = Create("IPE120", HostDrops.EmptySpace(App, 0, 0, 0))
        Dim comp As New SelreZo.SelreZo(a)
        Dim dlg As New dlgCustomSteels() With {.ICPage = Doc.Page, .OnEdit = True, .ComponentToEdit = comp, .PartToEdit = a}
        dlg.Show()
        Dim combo = Ctl(Of ComboBox)(dlg, "ComboIShapeActive")
        Assert.Equal(2, combo.Items.Count)
        CType(GetType(dlgCustomSteels).GetProperty("tsApplyConfScene", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), ToolStripMenuItem).PerformClick()
        combo.SelectedIndex = combo.FindStringExact("_IPE120 notched")
        For Each p In {a, b, c}
            Assert.Equal({True, False}, p.Children.Select(Function(s) s.Suppressed))
        Next
        CType(GetType(dlgCustomSteels).GetProperty("tsApplyConfAss", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), ToolStripMenuItem).PerformClick()
        combo.SelectedIndex = combo.FindStringExact("_IPE120")
        For Each p In {a, b}
            Assert.Equal({False, True}, p.Children.Select(Function(s) s.Suppressed))
        Next
        Assert.Equal({True, False}, c.Children.Select(Function(s) s.Suppressed))           ' outside the frame: kept
    End Sub
End Class
