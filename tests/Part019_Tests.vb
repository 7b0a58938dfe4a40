Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports AnelliTenuta
Imports V = AnelliTenuta.IPROConstParts.DataVariables

''' <summary>019 AnelliTenuta: seal rings dropped on a shaft edge, edited by double-click, BOM data from the catalogue.</summary>
Public Class Part019_Tests
    Implements IDisposable

    ' Spelled as 019's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    ''' <summary>
    ''' A new App per test, since xUnit constructs the class for each test; Shaft is rebuilt with
    ''' it.
    ''' </summary>
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Shaft As Element

    ''' <summary>A shaft of diameter 22 standing on the origin, 50 high; the table's next lower shaft size is 20.</summary>
    Public Sub New()
        ' Both directories are rewritten before every test, which also puts NormeDir back after
        ' the long custom-property test points it at a temporary copy.
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
            k.SetValue("NormeDir", data)
            k.SetValue("PrefsDir", IO.Path.Combine(data, "Prefs"))
            k.Flush()
        End Using
        ' DeleteSetting raises an error when the section does not exist yet; the empty Catch lets
        ' every test start without remembered dialog choices either way.
        Try
            DeleteSetting("IronPROXT-HRings")   ' the dialog's remembered choices
        Catch
        End Try
        App.NewScene()
        ' Radius 11 and height 50: diameter 22 lies between table sizes, so a drop picks the lower
        ' row, 20.
        Shaft = HostDrops.AddCylinder(App.ActiveScene, "Shaft", 11, 50)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the ring dialogs are closed; ToList snapshots OpenForms because Close removes forms
        ' from it.
        For Each f In Application.OpenForms.OfType(Of dlgHolderRings).ToList()
            f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Function Drop(Optional target As DragDropHook = Nothing) As dlgHolderRings
        ' The entry is reached by class and method name through HostDrops, so its own licence
        ' check runs and the dialog opens in its expired state; the default target is the shaft's
        ' edge.
        HostDrops.Drop(App, "AnelliTenuta.Placement", "OnDragDropCreateHolderRing", If(target, HostDrops.CylinderEdge(Shaft)))
        ' Single fails when the drop opened no dialog or an earlier one is still open.
        Return Application.OpenForms.OfType(Of dlgHolderRings).Single()
    End Function

    Private Function Rings() As List(Of Element)
        ' Only direct children of the scene root are searched; Count > 0 with AndAlso keeps
        ' Item(1) off shapes without that component.
        Return App.ActiveScene.Root.Children.Where(Function(c) c.Components(34).Count > 0 AndAlso
            "ANTenuta".Equals(c.Components(34).Item(1).Variable(2, V.eyeValTypePart).Value)).ToList()
    End Function

    Private Shared Function Slot(ring As Element, kind As Integer, v As V) As Object
        ' Kind 1 holds the numeric type and kind 2 the strings, as these tests read them.
        Return ring.Components(34).Item(1).Variable(kind, v).Value
    End Function

    ''' <summary>The drawn cross-section of the ring's body.</summary>
    Private Shared Function Outline(ring As Element) As Node
        ' The ring must have exactly one child, its body; Single fails otherwise.
        Return CType(ring.Children.Single().Components(15).Item(1), Node).Profile.Components(3).Item(1)
    End Function

    Private Shared Sub ChooseType(f As dlgHolderRings, type As Integer)
        ' type is the suffix of OptHRing1 to OptHRing3; the drop-down is opened before the option
        ' is checked.
        Dim opt = Ctl(Of RadioButton)(f, "OptHRing" & type)
        Ctl(Of Infragistics.Win.Misc.UltraDropDownButton)(f, "dropBtnHRing").DropDown()
        opt.Checked = True
    End Sub

    <Fact>
    Public Sub Drop_OnShaftEdge_PlacesTheNextLowerSize_UnlicensedWithTheExpiredPanel()
        Dim f = Drop()
        ' Without a licence the expired panel replaces the data tab, yet OK still places a ring.
        Assert.True(Ctl(Of Panel)(f, "PanelLicExpired").Visible)
        Assert.False(Ctl(Of TabControl)(f, "TabData").Visible)
        Ctl(Of Button)(f, "btnOk").PerformClick()

        Dim ring = Rings().Single()
        ' Diameter 22 falls to the 20 row, whose code 20x35x7 gives D1 20 and D2 35.
        Assert.Equal("20x35x7", Slot(ring, 2, V.eyeStrCodMeasure))
        Assert.Equal("20", Slot(ring, 2, V.eyeArrD1))
        Assert.Equal("35", Slot(ring, 2, V.eyeArrD2))
        ' The height 50 of the cylinder, compared to six decimals.
        Assert.Equal(50.0, CDbl(ring.Components(4).Item(1).Variable(3).Value), 6)   ' on the top edge
        Assert.Equal("{D11F00B4-EAB9-11D4-85B0-00E08110F9CF}", ring.Components(43).Item(1).Variable(1).Value)
    End Sub

    ''' <summary>On a moved, a turned or an assembled shaft the ring of the next lower size sits on the shaft's edge.</summary>
    <Theory>
    <InlineData(0, 11, "20")> <InlineData(1, 11, "20")> <InlineData(2, 11, "20")> <InlineData(0, 20.3, "40")> <InlineData(1, 20.3, "40")> <InlineData(2, 20.3, "40")>
    Public Sub Drop_OnAMovedTurnedOrAssembledShaft_SitsOnItsEdge(where As Integer, r As Double, d1 As String)
        ' where 0, 1 and 2 build a moved, turned or assembled shaft; r 11 gives diameter 22 and
        ' the row 20, r 20.3 gives 40.6 and the row 40.
        Dim s = ShaftTargets.Shaft(App, where, r)
        Ctl(Of Button)(Drop(HostDrops.CylinderEdge(s)), "btnOk").PerformClick()
        Assert.Equal(d1, Slot(ShaftTargets.Placed(s), 2, V.eyeArrD1))
    End Sub

    <Fact>
    Public Sub Close_WithoutApply_DeletesThePreview()
        Dim f = Drop()
        ' The preview ring exists as soon as the dialog opens; Cancel without Apply removes it.
        Assert.Single(Rings())
        Ctl(Of Button)(f, "btnCancel").PerformClick()
        Assert.Empty(Rings())
    End Sub

    <Theory>
    <InlineData(1, 1, 6.7)>
    <InlineData(2, 3, 6.7)>
    <InlineData(3, 1, 7.0)>
    Public Sub EachProfile_DrawsItsOwnSection(type As Integer, arcs As Integer, startY As Double)
        Dim f = Drop()
        ChooseType(f, type)
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Dim ring = Rings().Single()
        Assert.Equal(type, CInt(Slot(ring, 1, V.eyeEnumTypeComponent)))
        Dim path = Outline(ring)
        Assert.Equal(arcs, path.Segments.Where(Function(s) s.StartsWith("Arc")).Count())
        ' 17.5 is half of D2, 35, for every profile type.
        Assert.Equal(17.5, path.Points(0)(0), 6)
        Assert.Equal(startY, path.Points(0)(1), 6)
    End Sub

    <Fact>
    Public Sub DoubleClick_EditsTheRing_AndAChangedTypeRebuildsIt()
        Ctl(Of Button)(Drop(), "btnOk").PerformClick()
        HostDrops.DblClick(Rings().Single())
        Dim f = Application.OpenForms.OfType(Of dlgHolderRings).Single()
        ' The dialog reopens on the stored shaft size 20, not the measured 22.
        Assert.Equal("20", Ctl(Of ComboBox)(f, "ComboDiamShaft").Text)
        ChooseType(f, 2)
        Ctl(Of Button)(f, "btnOk").PerformClick()

        ' Still a single ring: the changed type rebuilds it instead of adding another.
        Dim ring = Rings().Single()
        Assert.Equal(2, CInt(Slot(ring, 1, V.eyeEnumTypeComponent)))
        Assert.Equal("DIN 3760 AS", Slot(ring, 2, V.eyeStrNormative))
        Assert.Equal(3, Outline(ring).Segments.Where(Function(s) s.StartsWith("Arc")).Count())
    End Sub

    ''' <summary>A ring holding a custom property of the user's without a value still opens for edit on double-click.</summary>
    <Fact>
    Public Sub DoubleClick_OnARingWithAnEmptyCustomProperty_OpensTheDialog()
        Ctl(Of Button)(Drop(), "btnOk").PerformClick()
        Dim ring = Rings().Single()
        ring.CustomProps.AddCustomProp("Empty", Nothing, True)
        HostDrops.DblClick(ring)
        Assert.Single(Application.OpenForms.OfType(Of dlgHolderRings)())
    End Sub

    ''' <summary>A custom-property file of 30 lines (more than the ring's free slots): the ring takes every line, also when
    ''' edited by double-click and rebuilt.</summary>
    <Fact>
    Public Sub LongCustomPropertyFile_EveryLineReachesTheRing()
        ' The data directory is copied to a unique temporary folder so the appended lines leave
        ' the shared files untouched; Finally deletes the copy even when an assert fails.
        Dim data = IO.Path.Combine(IO.Path.GetTempPath(), "p019-" & Guid.NewGuid().ToString("N"))
        My.Computer.FileSystem.CopyDirectory(IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data")), data)
        ' 28 lines P1=v1 to P28=v28, on top of the lines already in the file.
        IO.File.AppendAllLines(IO.Path.Combine(data, "Norme", "UNI", "SealRing.prp"), Enumerable.Range(1, 28).Select(Function(i) "P" & i & "=v" & i))
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("NormeDir", data) : k.Flush()
        End Using
        Try
            Ctl(Of Button)(Drop(), "btnOk").PerformClick()
            Dim props = Rings().Single().CustomProps.Items.ToDictionary(Function(p) p.Key, Function(p) CStr(p.Value))
            Assert.Equal("Generic seals", props("Supplier"))
            ' Missing keys map to Nothing, so a dropped line shows as a mismatch at its own
            ' position instead of a KeyNotFoundException.
            Assert.Equal(Enumerable.Range(1, 28).Select(Function(i) "v" & i), Enumerable.Range(1, 28).Select(Function(i) If(props.ContainsKey("P" & i), props("P" & i), Nothing)))
            HostDrops.DblClick(Rings().Single())
            Dim f = Application.OpenForms.OfType(Of dlgHolderRings).Single()
            ChooseType(f, 2)
            Ctl(Of Button)(f, "btnOk").PerformClick()   ' rebuilt, and the grid takes every line again
            props = Rings().Single().CustomProps.Items.ToDictionary(Function(p) p.Key, Function(p) CStr(p.Value))
            ' After the rebuild the last appended line still arrives.
            Assert.Equal("v28", props("P28"))
        Finally
            IO.Directory.Delete(data, True)
        End Try
    End Sub

    ''' <summary>An edit just behind DblClick's licence check: part number and description from IPRO_BOM.INI.</summary>
    <Fact>
    Public Sub Bom_FromTheCatalogueTemplates_WithPrefixAndCustomProperties()
        Ctl(Of Button)(Drop(), "btnOk").PerformClick()
        Dim ring = Rings().Single()
        Dim comp As New AnTenuta(ring)
        ' LoadData is private and invoked by reflection to fill comp from the ring; the dialog is
        ' then built by hand with OnEdit and an unexpired licence, skipping DblClick.
        GetType(AnTenuta).GetMethod("LoadData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(comp, Nothing)
        Dim f As New dlgHolderRings With {.OnEdit = True, .LicenseExpired = False, .ComponentToEdit = comp, .PartToEdit = ring}
        f.Show()
        ' Mode index 0 with the prefix P- yields P-SR-20x35x7, while Name keeps SR-20x35x7 without
        ' the prefix.
        Ctl(Of ComboBox)(f, "ComboPNMode").SelectedIndex = 0
        Ctl(Of CheckBox)(f, "TogglePNPrefix").Checked = True
        Ctl(Of TextBox)(f, "txtBOMPrefix").Text = "P-"
        ' Apply, not OK, so the dialog stays open until Dispose closes it.
        Ctl(Of Button)(f, "btnApply").PerformClick()

        Assert.Equal("P-SR-20x35x7", ring.BOMPartNumber)
        Assert.Equal("Seal ring DIN 3760 A 20x35x7", ring.BOMDescription)
        Assert.Equal("SR-20x35x7", ring.Name)
        Dim props = ring.CustomProps.Items.ToDictionary(Function(p) p.Key, Function(p) CStr(p.Value))
        Assert.Equal("20x35x7", props("Size"))
        Assert.Equal("DIN 3760 A", props("Standard"))
        Assert.Equal("Generic seals", props("Supplier"))
        Assert.Equal("A20-35", props("Catalogue code"))
    End Sub

    <Fact>
    Public Sub Info_ShowsTheLicenceState_AndTheStatusLabelNamesTheDataFile()
        Dim f = Drop()
        Dim label = Ctl(Of StatusStrip)(f, "StatusStrip").Items("StatusLabelDatFile")
        ' The tooltip holds a backslash path; replacing the separators lets File.Exists find it
        ' where the separator is /.
        Assert.EndsWith("Seeger\DIN3760.dat", label.ToolTipText)
        Assert.True(IO.File.Exists(label.ToolTipText.Replace("\", "/")))
        Using c As New ModalCloser()
            Ctl(Of Button)(f, "btnInfo").PerformClick()
            Assert.Contains(c.Texts, Function(t) t.Contains("No valid licence"))
        End Using
    End Sub

    <Fact>
    Public Sub Licensed_CustomCombos_WriteIntoTheEnteredRow_AndTheRingTakesIt()
        ' LicensedDrop opens the dialog through Placement's licensed path, so the data tab is
        ' shown.
        Dim f = LicensedDrop.Open(Of dlgHolderRings)(New Placement(), HostDrops.CylinderEdge(Shaft))
        Assert.True(Ctl(Of TabControl)(f, "TabData").Visible)
        Dim grid = Ctl(Of DataGridView)(f, "GridCustom")
        ' Row 5 becomes the current row; the two combos then write title and value into its
        ' columns 0 and 1.
        grid.CurrentCell = grid.Rows(5).Cells(1)
        Ctl(Of ComboBox)(f, "ComboCustomTitles").Text = "Colour"
        Ctl(Of ComboBox)(f, "ComboCustomValues").Text = "Black"
        Assert.Equal("Colour", grid.Rows(5).Cells(0).Value)
        Assert.Equal("Black", grid.Rows(5).Cells(1).Value)
        Ctl(Of Button)(f, "btnOk").PerformClick()
        Assert.Contains(New KeyValuePair(Of String, Object)("Colour", "Black"), Rings().Single().CustomProps.Items)
    End Sub

    ''' <summary>In an inch page the chamfer still follows D1 in millimetres: a 40 mm shaft takes 0.4 mm.</summary>
    <Fact>
    Public Sub InchPage_SizesAndChamferFollowMillimetres()
        App.ActiveScene.Page.LengthUnits = 3
        Shaft.Box = {-0.8, -0.8, 0, 0.8, 0.8, 2}         ' d = 1.6 in = 40.64 mm -> the 40 mm row
        Ctl(Of Button)(Drop(), "btnOk").PerformClick()
        Dim ring = Rings().Single()
        Assert.Equal("40x62x8", Slot(ring, 2, V.eyeStrCodMeasure))
        ' 8, the last figure of 40x62x8, minus the chamfer 0.4 is 7.6 mm, which the inch page
        ' holds as 7.6 / 25.4, about 0.2992, checked to nine decimals.
        Assert.Equal((8 - 0.4) / 25.4, Outline(ring).Points(0)(1), 9)
    End Sub
End Class
