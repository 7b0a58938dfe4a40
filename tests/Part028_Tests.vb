Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn
Imports PROSprings

''' <summary>028 PROSprings: compression, extension and torsion springs placed through dlgSprings, edited by double-click.</summary>
Public Class Part028_Tests
    Implements IDisposable

    Private ReadOnly App As New StandInApp()

    Public Sub New()
        Using k = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT")
            Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
            k.SetValue("NormeDir", data)
            k.SetValue("PrefsDir", IO.Path.Combine(data, "Prefs"))
            k.Flush()
        End Using
        Try
            DeleteSetting("IronPROXT-Springs")
        Catch
        End Try
        App.NewScene()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of dlgSprings).ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>A control of the dialog by its field name.</summary>
    Private Shared Function Fld(Of T)(f As Form, name As String) As T
        Return CType(f.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), T)
    End Function

    ''' <summary>Shows the dialog over the host's main window, as the drop and DblClick show it.</summary>
    Private Function Shown(f As dlgSprings) As dlgSprings
        f.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(App.hwnd)))
        Return f
    End Function

    ''' <summary>Presses one of the dialog's buttons.</summary>
    Private Shared Sub Press(f As dlgSprings, name As String)
        Fld(Of Button)(f, name).PerformClick()
    End Sub

    ''' <summary>The drop just behind its licence check (the stand-in refuses every licence), at (10, 20, 0) in empty space or on target,
    ''' with the spring kind's tab remembered and its fast mode off (so the coils are drawn).</summary>
    Private Function Drop(kind As Integer, Optional target As DragDropHook = Nothing) As dlgSprings
        SaveSetting("IronPROXT-Springs", "Springs", "SpringType", CStr(kind))
        Dim p As New Placement()
        Dim f = Shown(CType(GetType(Placement).GetMethod("Place", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {If(target, HostDrops.EmptySpace(App, 10, 20, 0))}), dlgSprings))
        Fld(Of CheckBox)(f, {"ToggleFastCompression", "ToggleFastExtension", "ToggleFastTorsion"}(kind)).Checked = False
        Return f
    End Function

    Private Function Springs() As List(Of Element)
        Return App.ActiveScene.Root.Children.Where(Function(c) c.Components(34).Count > 0 AndAlso
            CStr(c.Components(34).Item(1).Variable(2, 1).Value).StartsWith("ProSprings")).ToList()
    End Function

    Private Shared Function Num(e As Element, slot As Integer) As Double
        Return CDbl(e.Components(34).Item(1).Variable(1, slot).Value)
    End Function

    ''' <summary>Wire sections of the spring's helix lofts (8 a turn).</summary>
    Private Shared Function Sections(spring As Element, loftName As String) As Integer
        Return spring.Children.Where(Function(c) c.Type = 7 AndAlso c.Name = loftName).Sum(Function(l) l.Children.Count)
    End Function

    <Fact>
    Public Sub Compression_PlacedFromTheTable_WithItsCoils()
        Dim f = Drop(0)
        Assert.Equal({"18", "22"}, {Fld(Of TextBox)(f, "txtDDCompression").Text, Fld(Of TextBox)(f, "txtDECompression").Text})   ' inner and outer diameter shown
        Press(f, "btnOk")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringCompression", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal({2.0, 20.0, 50.0, 5.0}, {Num(s, 1), Num(s, 2), Num(s, 5), Num(s, 6)})   ' wire, mean coil diameter, L0, pitch
        Assert.Equal(10.0, CDbl(s.Components(4).Item(1).Variable(1).Value))
        Assert.Equal("CS 2x20x50 Right", s.BOMPartNumber)
        Assert.Equal("Wire diameter=2 Coil diameter=20 Pitch=5 Material=EN 10270-1 SH", String.Join(" ", s.CustomProps.Items.Select(Function(k) $"{k.Key}={k.Value}")))
        Assert.Equal(2, s.Children.Where(Function(c) c.Name = "SpringEnd").Count())
        Assert.Equal(9 * 8, Sections(s, "SpringBody"))          ' 9 turns of the 5 mm pitch between the ends
    End Sub

    ''' <summary>On a moved, a turned or an assembled shaft a compression or a torsion spring sits on the shaft's edge;
    ''' on such a block's top face it sits at the hit point.</summary>
    <Theory>
    <InlineData(0, 0, False)> <InlineData(1, 0, False)> <InlineData(2, 0, False)> <InlineData(0, 2, False)> <InlineData(1, 2, False)> <InlineData(2, 2, False)>
    <InlineData(0, 0, True)> <InlineData(1, 0, True)> <InlineData(2, 0, True)>
    Public Sub Drop_OnAMovedTurnedOrAssembledShaft_SitsOnItsEdge(where As Integer, kind As Integer, onBlock As Boolean)
        Dim s = If(onBlock, ShaftTargets.Block(App, where), ShaftTargets.Shaft(App, where, 10))
        Press(Drop(kind, If(onBlock, HostDrops.BlockTopFace(s), HostDrops.CylinderEdge(s))), "btnOk")
        If onBlock Then ShaftTargets.PlacedAt(s, 50, 30, 20) Else ShaftTargets.Placed(s)
    End Sub

    <Fact>
    Public Sub Extension_PlacedFromTheTable_WithItsCoils()
        Press(Drop(1), "btnOk")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringExtension", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal({2.0, 16.0, 60.0, 44.0, 8.0}, {Num(s, 1), Num(s, 2), Num(s, 4), Num(s, 5), Num(s, 6)})   ' wire, D, L0, body, loop height
        Assert.Equal("ES 2x16x60 Right", s.BOMPartNumber)
        Assert.Equal(22 * 8 + 1, Sections(s, "SpringBody"))     ' the 44 mm body wound closed (pitch 2.01): 22 turns
    End Sub

    ''' <summary>An extension spring's loops and cuts are built in the part's own units: on a page in inches they sit in
    ''' the spring where they sit on a page in millimetres.</summary>
    <Fact>
    Public Sub Extension_LoopsSitTheSameOnAPageInInches()
        Press(Drop(1), "btnOk")
        App.ActiveScene.Page.LengthUnits = 3
        Press(Drop(1), "btnOk")
        Dim ends = Springs().Select(Function(s) s.Children.Where(Function(c) c.Name = "Loop" OrElse c.Name = "Cut").SelectMany(Function(c) c.Transform.M.Skip(12).Take(3)).ToArray()).ToList()
        Assert.Equal(12, ends(0).Length)
        Assert.Equal(ends(0), ends(1))
    End Sub

    <Fact>
    Public Sub Torsion_PlacedFromTheTable_WithItsCoilsAndLegs()
        Press(Drop(2), "btnOk")
        Dim s = Springs().Single()
        Assert.Equal("ProSprings.SpringTorsion", s.Components(34).Item(1).Variable(2, 1).Value)
        Assert.Equal(2, s.Children.Where(Function(c) c.Name = "Leg").Count())
        Assert.Equal(9 * 8 + 1, Sections(s, "SpringBody"))      ' body 20 at pitch 2.2: 9 turns
    End Sub

    <Fact>
    Public Sub Edit_RebuildsTheSameSpringAtTheNewTableSize()
        Press(Drop(0), "btnOk")
        Dim s = Springs().Single()
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})   ' what DblClick opens behind its licence check
        Assert.Equal("20", Fld(Of ComboBox)(f, "ComboDCompression").Text)
        Dim dw = Fld(Of ComboBox)(f, "ComboDWCompression")
        dw.SelectedIndex = dw.FindStringExact("1.5")                          ' the user picks another wire
        Press(f, "btnOk")
        Assert.Same(s, Springs().Single())
        Assert.Equal({1.5, 12.0, 30.0, 3.0}, {Num(s, 1), Num(s, 2), Num(s, 5), Num(s, 6)})   ' the table's 1.5 wire row
        Assert.Equal("CS 1.5x12x30 Right", s.BOMPartNumber)
        Assert.Equal(69, Sections(s, "SpringBody"))             ' was 72 at the 5 mm pitch
    End Sub

    ''' <summary>While one spring is edited the user picks another in the scene: back on the dialog, it edits the picked one.</summary>
    <Fact>
    Public Sub Edit_PickingAnotherSpring_SwitchesTheDialogToIt()
        For Each size In {({"1.5", "12"}), ({"2", "16"})}                   ' a 1.5 wire spring, then the table's second 2 mm row
            Dim f0 = Drop(0)
            Dim dw = Fld(Of ComboBox)(f0, "ComboDWCompression"), dc = Fld(Of ComboBox)(f0, "ComboDCompression")
            dw.SelectedIndex = dw.FindStringExact(size(0))
            dc.SelectedIndex = dc.FindStringExact(size(1))
            Press(f0, "btnOk")
        Next
        Dim a = Springs()(0), b = Springs()(1)
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = a})
        App.ActiveScene.Page.SelectItem(b)
        GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})   ' the mouse back on the dialog
        Assert.Equal({"16", "40"}, {Fld(Of ComboBox)(f, "ComboDCompression").Text, Fld(Of ComboBox)(f, "ComboL0Compression").Text})
        Assert.Same(b, App.ActiveScene.Page.SelectedItems().Item(1))
    End Sub

    <Theory>
    <InlineData(0, "ComboDWCompression"), InlineData(1, "ComboDWExtension")>
    Public Sub Edit_KeepsTheUsersCustomProperties(kind As Integer, wireCombo As String)
        Press(Drop(kind), "btnOk")
        Dim s = Springs().Single()
        s.CustomProps.AddCustomProp("Supplier", "Works", True) : s.CustomProps.AddCustomProp("Stock", "12", True)
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Dim dw = Fld(Of ComboBox)(f, wireCombo)
        dw.SelectedIndex = dw.FindStringExact("1.5")
        Press(f, "btnOk")
        Assert.Equal({"Works", "12"}, {CStr(s.CustomProps.GetValueByName("Supplier")), CStr(s.CustomProps.GetValueByName("Stock"))})
    End Sub

    ''' <summary>A custom property the user types in the dialog's grid below the spring's own reaches the spring on OK.</summary>
    <Theory>
    <InlineData(0)> <InlineData(1)> <InlineData(2)>
    Public Sub Edit_ACustomPropertyTypedInTheGrid_ReachesTheSpring(kind As Integer)
        Press(Drop(kind), "btnOk")
        Dim s = Springs().Single()
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Dim row = Fld(Of DataGridView)(f, "GridCustom").Rows(s.CustomProps.Count)
        row.Cells(0).Value = "Supplier" : row.Cells(1).Value = "Works"
        Press(f, "btnOk")
        Assert.Equal("Works", CStr(s.CustomProps.GetValueByName("Supplier")))
    End Sub

    ''' <summary>A spring holding 25 custom properties, its own and the user's, opens for edit with a grid of 30 rows;
    ''' Apply and OK with nothing changed close the dialog and leave the spring as it was.</summary>
    <Theory>
    <InlineData(0)> <InlineData(2)>
    Public Sub Edit_OfASpringWith25CustomProperties_ClosesOnApplyAndOk(kind As Integer)
        Press(Drop(kind), "btnOk")
        Dim s = Springs().Single()
        For i = s.CustomProps.Count To 24 : s.CustomProps.AddCustomProp("Note " & i, "x", True) : Next
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Press(f, "btnApply")
        Press(f, "btnOk")
        Assert.True(f.IsDisposed)
        Assert.Equal(25, s.CustomProps.Count)
    End Sub

    ''' <summary>An endless spring stays endless when opened for edit and rebuilt at another wire.</summary>
    <Theory>
    <InlineData(0, "ComboTypeCompression", "ComboDWCompression"), InlineData(1, "ComboTypeExtension", "ComboDWExtension")>
    Public Sub Edit_KeepsAnEndlessSpringEndless(kind As Integer, typeCombo As String, wireCombo As String)
        Dim f = Drop(kind)
        Fld(Of ComboBox)(f, typeCombo).SelectedIndex = 1                    ' endless
        Press(f, "btnOk")
        Dim s = Springs().Single()
        Assert.NotEqual(0.0, Num(s, 32))
        f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Assert.Equal(1, Fld(Of ComboBox)(f, typeCombo).SelectedIndex)
        Dim dw = Fld(Of ComboBox)(f, wireCombo)
        dw.SelectedIndex = dw.FindStringExact("1.5")
        Press(f, "btnOk")
        Assert.Equal(1.5, Num(s, 1))
        Assert.NotEqual(0.0, Num(s, 32))
    End Sub

    ''' <summary>A spring given its own length (compression L0, extension spiral delta, torsion body length) keeps it when
    ''' opened for edit and applied: the dialog shows the spring's value, not the table's.</summary>
    <Theory>
    <InlineData(0, "ComboL0Compression", "60", 5, "ToggleAuthoredCompression")>
    <InlineData(1, "ComboMExtension", "3", 7, "ToggleAuthoredExtension")>
    <InlineData(2, "ComboLk0Torsion", "25", 5, "ToggleAuthoredTorsion")>
    Public Sub Edit_KeepsTheSpringsOwnLength(kind As Integer, field As String, value As String, slot As Integer, authored As String)
        Dim f = Drop(kind)
        Fld(Of ComboBox)(f, field).Text = value
        Press(f, "btnOk")
        Dim s = Springs().Single()
        Assert.Equal(CDbl(value), Num(s, slot))
        f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Assert.Equal(value, Fld(Of ComboBox)(f, field).Text)
        Fld(Of CheckBox)(f, authored).Checked = Not Fld(Of CheckBox)(f, authored).Checked
        Press(f, "btnOk")
        Assert.Equal(CDbl(value), Num(s, slot))
    End Sub

    ''' <summary>A spring placed with "add to BOM" on (the default) is in the BOM; unticked in the edit, it leaves it.</summary>
    <Theory>
    <InlineData(0)> <InlineData(1)> <InlineData(2)>
    Public Sub AddToBOM_PlacedInTheBOM_EditTakesItOut(kind As Integer)
        Press(Drop(kind), "btnOk")
        Dim s = Springs().Single()
        Assert.True(s.IncludedInBOM)
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Assert.True(Fld(Of CheckBox)(f, "ToggleBOM").Checked)
        Fld(Of CheckBox)(f, "ToggleBOM").Checked = False
        Press(f, "btnOk")
        Assert.False(s.IncludedInBOM)
    End Sub

    ''' <summary>An edit that only turns the winding to the left rebuilds the spring left-handed.</summary>
    <Theory>
    <InlineData(0, "ComboDirCompression")> <InlineData(1, "ComboDirExtension")> <InlineData(2, "ComboDirTorsion")>
    Public Sub Edit_OfTheDirectionAlone_IsApplied(kind As Integer, dirCombo As String)
        Press(Drop(kind), "btnOk")
        Dim s = Springs().Single()
        Assert.Equal(0.0, Num(s, 31))
        Dim f = Shown(New dlgSprings With {.OnEdit = True, .PartToEdit = s})
        Fld(Of ComboBox)(f, dirCombo).SelectedIndex = 1                     ' left
        Press(f, "btnOk")
        Assert.NotEqual(0.0, Num(s, 31))
    End Sub

    <Fact>
    Public Sub ClosingWithoutApply_DeletesThePreview()
        Dim f = Drop(1)
        Assert.Single(Springs())
        Press(f, "btnCancel")
        Assert.Empty(Springs())
    End Sub
End Class
