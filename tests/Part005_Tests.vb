Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn

''' <summary>005 IPROLibrary: catalogue pipes sized from the library table (data/IPROLibrary/UNI/Pipes), edited, modified together, cut.</summary>
Public Class Part005_Tests
    Implements IDisposable

    ' Spelled as 005's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    ''' <summary>
    ''' Reaches private instance members only: GetField and GetMethod return Nothing for a public or
    ''' shared member, so SetField and Invoke below would fail with a NullReferenceException.
    ''' </summary>
    Private Const NonPublic As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so each test gets its own host and
    ''' scene and no shape carries over between tests.
    ''' </summary>
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()

    ''' <summary>
    ''' Runs before every test. It points the library and material folders at the data folder beside
    ''' the test output, then saves the add-on's defaults, so every test starts with DropBehavior 2
    ''' unless it saves another value first.
    ''' </summary>
    Public Sub New()
        ' GetFullPath collapses the "..", so the folders stored in the registry are absolute
        ' paths.
        Dim data = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data"))
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("IPROLibraryDir", IO.Path.Combine(data, "IPROLibrary"))
            ' Only MaterialDir gets a trailing separator; IPROLibraryDir is stored without one.
            k.SetValue("MaterialDir", IO.Path.Combine(data, "Norme", "Materials") & IO.Path.DirectorySeparatorChar)
            k.Flush()
        End Using
        ' Each triple is section, key and value under the IronPROXT-IPROLibrary application name.
        ' The Pipes\Pipes.ini section matches the component INI that CataloguePipe writes into the
        ' tag.
        For Each s In {({"Norma", "Name", "UNI"}), ({"Dialog", "DropBehavior", "2"}), ({"Dialog", "PNMode", "0"}), ({"Dialog", "AddToBOM", "1"}),
                       ({"Dialog", "PartNameUsingDescr", "0"}), ({"Pipes\Pipes.ini", "IdxType", "0"}), ({"Pipes\Pipes.ini", "IdxMaterial", "0"})}
            SaveSetting("IronPROXT-IPROLibrary", s(0), s(1), s(2))
        Next
    End Sub

    ''' <summary>
    ''' Dialogs are shown modelessly and stay in OpenForms, so forms from the add-on's assembly are
    ''' closed here; otherwise a later test's Single() over OpenForms would find two dialogs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(IPROLibrary.IPROLibraryActions).Assembly Then f.Close()
        Next
    End Sub

    ''' <summary>The catalogue pipe as authored: tag and component INI, parameters D (key), s, L (the sizebox height), a connector.</summary>
    Private Function CataloguePipe(d As Double, s As Double, Optional name As String = "Pipe") As Element
        ' A type 3 shape whose box spans ±d/2 in X and Y and 0 to 500 in Z; for example, d = 26.9
        ' gives X from -13.45 to 13.45.
        Dim p = Doc.AddShape(Nothing, 3, name)
        p.Box = {-d / 2, -d / 2, 0, d / 2, d / 2, 500} : p.FaceType = interop.ICApiIronCAD.eZSurfaceType.Z_SURFACE_CYLINDER
        ' The first item of component 34 serves as the tag. Entry (2,1) names the library and
        ' (2,2) the INI, and the drop fills further entries that the tests read back.
        Dim tag As Object = p.Components(34).Item(1)
        tag.Variable(2, 1).Value = "IPROLibrary" : tag.Variable(2, 2).Value = "Pipes\Pipes.ini"
        ' Variable 3 of component 1 is the sizebox height; it is set to 500 to match the box top,
        ' and L follows it through its expression.
        p.Components(1).Item(1).Variable(3).Value = 500.0
        Dim prm As Object = p.Components(73).Item(1)
        ' CreateNewParameter returns the new parameter's index, which is used here to mark D with
        ' the note "key".
        prm.ParameterNotes(prm.CreateNewParameter(1, "D", d)) = "key"
        prm.CreateNewParameter(1, "s", s)
        ' L is created as 0 and then driven by the SizeBox\Height expression, which gives 500 (the
        ' SetParamsAndAttachment test reads 500.0 back).
        prm.ParameterExpression(prm.CreateNewParameter(1, "L", 0)) = "SizeBox\Height"
        ' The SetParamsAndAttachment test expects this connector, C1, to be copied onto the hit
        ' part.
        p.CreateConnector(interop.ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "C1", New MathMatrix())
        Return p
    End Function

    Private Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, NonPublic).SetValue(o, value)
    End Sub
    Private Shared Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, NonPublic).Invoke(o, args)
    End Function
    ''' <summary>
    ''' Walks the 1-based parameter list and returns the first value whose name matches. It returns
    ''' NaN when nothing matches, so an assertion on a missing parameter fails instead of comparing
    ''' against 0.
    ''' </summary>
    Private Shared Function Param(p As Element, name As String) As Double
        Dim c As Object = p.Components(73).Item(1)
        For i = 1 To CInt(c.NumberOfParameters)
            If c.ParameterName(i) = name Then Return c.ParameterValue(i)
        Next
        Return Double.NaN
    End Function
    ''' <summary>
    ''' With searchAllChildren set to True, Find reaches controls nested in containers; Single
    ''' throws when the name is missing or appears twice.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(dlg As Form, name As String) As T
        Return CType(dlg.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>DropHook's work behind its licence check (hit = the part under the drop or Nothing), then the timer's table lookup.</summary>
    Private Function Drop(pipe As Element, Optional hook As DragDropHook = Nothing) As IPROLibrary.IPROLibraryActions
        ' A new actions object on every call, so nothing from an earlier drop carries over.
        Dim a As New IPROLibrary.IPROLibraryActions()
        SetField(a, "m_cIZBaseApp", App) : SetField(a, "m_objShape", pipe) : SetField(a, "m_cIZElement", pipe)
        ' Without a hook, or with a hook that has no hit element, the hit fields stay unset, as
        ' for a drop on empty space.
        If hook IsNot Nothing AndAlso hook.HitElement IsNot Nothing Then
            Dim hit = hook.HitElement.Part(True)
            SetField(a, "m_objHitShape", hit) : SetField(a, "m_cIZHitElement", hit) : a.NormativeDir = "UNI"
        End If
        ' The parameter array holds only the pipe's parameter component. m_strOrgParams starts as
        ' one empty string for GetOriginalParams to fill.
        Dim prm As New ArrayList From {pipe.Components(73).Item(1)}
        SetField(a, "m_cParamArray", prm) : SetField(a, "m_strOrgParams", New String() {""})
        Invoke(a, "GetOriginalParams")
        Invoke(a, "UpdateDataInfo")
        ' The sender is a new timer that is never started. With DropBehavior 2 this tick applies
        ' the matched row directly; with 0 it opens dlgSelectComponent.
        Invoke(a, "OnTimedEvent", New Timer(), EventArgs.Empty)
        Return a
    End Function

    <Fact>
    Public Sub DroppedPipeTakesTheRowItsKeySelects()
        ' 26.9 × 2.6 is the size the assertions below tie to the DN20 row.
        Dim pipe = CataloguePipe(26.9, 2.6)
        Drop(pipe)
        Assert.Empty(Application.OpenForms.OfType(Of IPROLibrary.dlgSelectComponent)())  ' DropBehavior 2: no dialog
        Dim tag As Object = pipe.Components(34).Item(1)
        ' Tag entries 3, 14, 15, 16 and 18 receive the norm, the key value, the table file, the
        ' material and s.
        Assert.Equal({"UNI", "DN20", "Pipes\Pipes_ISO4200.dat", "Steel", "2.6"}, {tag.Variable(2, 3).Value, tag.Variable(2, 14).Value, tag.Variable(2, 15).Value, tag.Variable(2, 16).Value, tag.Variable(2, 18).Value})
        ' The part number is the key value, s and L joined: DN20, 2.6 and 500 give PDN20-2.6-500.
        ' Because PartNameUsingDescr is 0, the name takes the same text.
        Assert.Equal("PDN20-2.6-500", pipe.BOMPartNumber)
        Assert.Equal("Steel pipe ISO 4200 DN20 26.9x2.6 L=500 Steel", pipe.BOMDescription)
        Assert.Equal("PDN20-2.6-500", pipe.Name)
        ' The steel density is 7850, checked to 6 decimal places.
        Assert.Equal(7850.0, pipe.MassDensity, 6)
        Assert.Equal("Steel", pipe.MaterialName)
        Assert.Equal("DN20", pipe.GetAttributeSet("IPROLibrary").Item("DN").AttributeValue)
    End Sub

    <Fact>
    Public Sub DroppedPipeWithoutATableRowKeepsItsSize()
        ' D = 30 selects no row, so D stays 30 and tag entry 14 stays unset.
        Dim pipe = CataloguePipe(30, 2.6)
        Drop(pipe)
        Assert.Equal(30.0, Param(pipe, "D"))
        ' Appending "" turns Nothing into "", so the assertion passes whether the entry is Nothing
        ' or empty.
        Assert.Equal("", pipe.Components(34).Item(1).Variable(2, 14).Value & "")
    End Sub

    <Fact>
    Public Sub DropOpensTheDialogAndCancelDeletesThePipe()
        ' Saved before Drop so that the timer tick reads 0 and opens the dialog.
        SaveSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", "0")
        Dim pipe = CataloguePipe(26.9, 2.6)
        Drop(pipe)
        Dim dlg = Application.OpenForms.OfType(Of IPROLibrary.dlgSelectComponent)().Single()
        Ctl(Of Button)(dlg, "btnCancel").PerformClick()
        Assert.DoesNotContain(pipe, Doc.Root.Children)
    End Sub

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        Using c As New ModalCloser()
            ' Runs the public DropHook through the host. ModalCloser closes any modal box raised
            ' meanwhile, and the test expects the scene to stay empty.
            HostDrops.Drop(App, "IPROLibrary.IPROLibraryActions", "DropHook", HostDrops.EmptySpace(App, 0, 0, 0))
        End Using
        Assert.Empty(Doc.Root.Children)
    End Sub

    ''' <summary>DblClick's work behind its licence check: the edit dialog on the dropped pipe.</summary>
    Private Function Edit(pipe As Element) As IPROLibrary.dlgSelectComponent
        Dim a As New IPROLibrary.IPROLibraryActions()
        SetField(a, "m_objShape", pipe) : SetField(a, "m_cIZBaseApp", App) : SetField(a, "m_cIZElement", pipe)
        SetField(a, "m_cParamArray", New ArrayList From {pipe.Components(73).Item(1)})
        ' GetData and GetCustomData load the pipe's stored table data into the actions object
        ' before the dialog reads it.
        Invoke(a, "GetData", pipe) : Invoke(a, "GetCustomData", pipe)
        ' OnEdit makes the dialog edit the existing part; Show is modeless, so the test can drive
        ' the controls before pressing OK.
        Dim dlg As New IPROLibrary.dlgSelectComponent With {.OnEdit = True, .IPROActions = a}
        dlg.Show()
        Return dlg
    End Function

    <Fact>
    Public Sub EditChangesSizeAndBom()
        Dim pipe = CataloguePipe(26.9, 2.6)
        Drop(pipe)
        Dim dlg = Edit(pipe)
        Assert.Equal("DN20", Ctl(Of ComboBox)(dlg, "ComboKey").Text)
        ' The key DN25 and the sub-key 3.2 select the row with D 33.7; L is typed in the grid as
        ' 750, giving PDN25-3.2-750.
        Ctl(Of ComboBox)(dlg, "ComboKey").SelectedItem = "DN25"
        Ctl(Of ComboBox)(dlg, "ComboSubKey1").SelectedItem = "3.2"
        Dim grid = Ctl(Of DataGridView)(dlg, "GridParams")
        grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "L").Cells(1).Value = "750"
        Ctl(Of Button)(dlg, "btnOK").PerformClick()
        Assert.Equal({33.7, 3.2, 750.0}, {Param(pipe, "D"), Param(pipe, "s"), Param(pipe, "L")})
        Assert.Equal("PDN25-3.2-750", pipe.BOMPartNumber)
        Assert.Equal("Steel pipe ISO 4200 DN25 33.7x3.2 L=750 Steel", pipe.BOMDescription)
        Assert.Equal("DN25", pipe.Components(34).Item(1).Variable(2, 14).Value)
        Assert.Contains(pipe, Doc.Root.Children)                                    ' OK keeps the edited part
    End Sub

    <Fact>
    Public Sub ModifySelectionResizesEveryPipeAndPROActivePart()
        Dim p1 = CataloguePipe(26.9, 2.6, "P1"), p2 = CataloguePipe(21.3, 2.6, "P2")
        Drop(p1) : Drop(p2)
        ' a PROActive part (010): key D, its size table in its attributes
        Dim part = Doc.AddPart("Flange")
        ' Type 3 with a parameter component and a component 43 holding a class id string; D is the
        ' key, and ColData maps columns D and H to parameters.
        part.Type = 3 : part.Components(73).Add() : part.Components(43).Add()
        part.Components(43).Item(1).Variable(1).Value = "{FA748AB7-1C1B-4F4A-B29B-7779DD4C786A}"
        part.Parameters.Add(New Parameter("D", interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_LENGTH, 26.9) With {.Notes = "Key"})
        part.Parameters.Add(New Parameter("H", interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_LENGTH, 1))
        Dim root = part.AttributeMgr.CreateAttributeSet("IPROActivePart")
        root.Add("IColumns", Nothing, True) : root.Add("IRows", Nothing, True)
        root.ByName("IColumns").AttributeSet.Add("ColData", "D;\D\;Parameter|H;\H\;Parameter|", False)
        root.ByName("IColumns").AttributeSet.Add("ColPosition", "0|1|", False)
        root.ByName("IRows").AttributeSet.Add("Row0", "26.9|1|", False)
        ' Row1 has D 42.4 and H 2, so after the key DN32 sets D to 42.4 this part takes H = 2.
        root.ByName("IRows").AttributeSet.Add("Row1", "42.4|2|", False)
        Dim a As New IPROLibrary.IPROLibraryActions()
        SetField(a, "m_cIZBaseApp", App) : SetField(a, "m_objShape", p1)
        ' Only p1's data is loaded, yet OK resizes everything in ActiveSelection.
        Invoke(a, "GetData", p1)
        Dim dlg As New IPROLibrary.dlgModify With {.IPROActions = a, .ActiveSelection = New ItemList(New Object() {p1, p2, part})}
        dlg.Show()
        Ctl(Of ComboBox)(dlg, "ComboKey").SelectedItem = "DN32"
        Ctl(Of Button)(dlg, "btnOK").PerformClick()
        For Each p In {p1, p2}
            Assert.Equal(42.4, Param(p, "D"))
            Assert.Equal("DN32", p.Components(34).Item(1).Variable(2, 14).Value)
            Assert.StartsWith("PDN32-", p.BOMPartNumber)
        Next
        Assert.Equal({42.4, 2.0}, {part.Parameters(0).Value, part.Parameters(1).Value})
    End Sub

    <Fact>
    Public Sub UpdateRoundsTheSizeboxAndStoresTheParameters()
        Dim pipe = CataloguePipe(26.9, 2.6)
        Dim a = Drop(pipe)
        ' StoreNumOfDecimals keeps the decimal count on the pipe itself, which lets Update on a
        ' new actions object round 612.36 to 612.4.
        a.NumOfDecimalInLen = 1 : a.StoreNumOfDecimals(pipe)
        pipe.Components(1).Item(1).Variable(3).Value = 612.36
        Call New IPROLibrary.IPROLibraryActions().Update(pipe)
        Assert.Equal(612.4, CDbl(pipe.Components(1).Item(1).Variable(3).Value), 6)
        Assert.Equal(612.4, CDbl(pipe.CustomProps.GetValueByName("L")), 6)
        Assert.Equal(26.9, CDbl(pipe.CustomProps.GetValueByName("D")), 6)
    End Sub

    ''' <summary>A 420 long pipe at (30,20,10) in an assembly moved to (-300,150,40) and turned 90 degrees about X, cut 133 up.</summary>
    <Fact>
    Public Sub CutLeavesTwoPipesWhoseLengthsAddUp()
        Dim asm = Doc.AddAssembly("Frame"), pipe = CataloguePipe(26.9, 2.6)
        ' The pipe sits at (30,20,10) inside the assembly; the assembly's own turn and shift do
        ' not enter the local values checked below.
        asm.AddChild(pipe) : pipe.Shift(30, 20, 10)
        asm.Rotate(1, Math.PI / 2) : asm.Shift(-300, 150, 40)
        pipe.Components(1).Item(1).Variable(3).Value = 420.0
        Drop(pipe)
        Dim hook = HostDrops.CylinderFace(pipe)
        ' A cut 133 up a 420 pipe gives the lengths 133 and 287, which add up to 420. The second
        ' piece starts at Z 10 + 133 = 143 in the assembly's frame.
        hook.HitElement.PickPointZ = 133
        Dim cut As New IPROLibrary.IPROLibraryCutTube()
        ' The cut object receives the host, the page and the base app the same way Drop fills the
        ' actions object.
        SetField(cut, "m_objICApp", App) : SetField(cut, "m_objPage", Doc.Page) : SetField(cut, "m_cIZBase", App)
        Invoke(cut, "CutTubeAtDrop", hook)
        Assert.DoesNotContain(pipe, asm.Children)
        Dim pieces = asm.Children.ToList()
        Assert.Equal(2, pieces.Count)
        Assert.Equal({133.0, 287.0}, pieces.Select(Function(p) Math.Round(Param(p, "L"), 6)))
        Assert.Equal({30.0, 20.0, 143.0}, {1, 2, 3}.Select(Function(i) Math.Round(CDbl(pieces(1).Components(4).Item(1).Variable(i).Value), 6)))  ' the second starts at the cut
        Assert.All(pieces, Sub(p) Assert.Equal("IPROLibrary", p.Components(34).Item(1).Variable(2, 1).Value))
    End Sub

    <Fact>
    Public Sub SetParamsAndAttachmentCopyThePipeOntoTheHitPart()
        SaveSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", "0")
        Dim block = HostDrops.AddBlock(Doc, "Block", 100, 60, 20)
        Dim pipe = CataloguePipe(26.9, 2.6)
        ' The hit on the block's top face is what makes btnSetParamsAndAttachment visible.
        Drop(pipe, HostDrops.BlockTopFace(block))
        Dim dlg = Application.OpenForms.OfType(Of IPROLibrary.dlgSelectComponent)().Single()
        Dim btn = Ctl(Of Button)(dlg, "btnSetParamsAndAttachment")
        Assert.True(btn.Visible)
        btn.PerformClick()
        ' The click copies D, s and L (26.9, 2.6, 500) and the connector C1 from the pipe onto the
        ' block.
        Assert.Equal({26.9, 2.6, 500.0}, {Param(block, "D"), Param(block, "s"), Param(block, "L")})
        Assert.Equal("C1", block.GetConnectorNameByIndex(0))
    End Sub

    <Fact>
    Public Sub SettingsNeverOpenTheDialogOnDrop()
        SaveSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", "0")
        Dim dlg As New IPROLibrary.dlgSettings()
        dlg.Show()
        ' Index 2 in ComboDropBehavior is the setting that opens no dialog. OK saves it over the 0
        ' saved just above, so the next drop applies its row directly.
        Ctl(Of ComboBox)(dlg, "ComboDropBehavior").SelectedIndex = 2
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Drop(CataloguePipe(26.9, 2.6))
        Assert.Empty(Application.OpenForms.OfType(Of IPROLibrary.dlgSelectComponent)())
    End Sub
End Class
