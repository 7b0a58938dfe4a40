Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn

''' <summary>018 LanteVo: grooves cut at a revolved face, edited by double-click, following the cylinder, projected.</summary>
Public Class Part018_Tests
    Implements IDisposable

    ' Spelled as 018's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so each test gets its own App and
    ''' scene; only the registry value outlives a test.
    ''' </summary>
    Private ReadOnly App As New StandInApp()
    ''' <summary>
    ''' Both are set once in New; Bore is added as a child of Part, so Part.Children starts as just
    ''' {Bore}, as the licence test checks.
    ''' </summary>
    Private ReadOnly Part, Bore As Element

    ''' <summary>A housing part at (300,200,0) with a blind bore of diameter 25 (the bore feature carries its sizebox width)
    ''' from 10 below its origin.</summary>
    Public Sub New()
        ' CreateSubKey also opens an existing key, so every test overwrites NormeDir with the data
        ' directory in the parent of the test binaries' folder.
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("NormeDir", IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data")))
            k.Flush()
        End Using
        Dim doc = App.NewScene()
        Part = doc.AddShape(Nothing, 3, "Housing") : Part.Box = {-30, -30, -20, 30, 30, 40}
        Part.Shift(300, 200, 0)
        ' Radius 12.5 gives diameter 25; the shift below turns z 10..60 into -10..40, so the bore
        ' ends at -10, where the groove is expected to sit.
        Bore = doc.AddShape(Part, 6, "Bore") : Bore.Box = {-12.5, -12.5, 10, 12.5, 12.5, 60}
        Bore.Shift(0, 0, -20)                                   ' its axis on the housing's bottom face, 10 below the bore
        ' The update test later raises only this value, not the box, and the groove follows it.
        Bore.Components(1).Item(1).Variable(2).Value = 25.0
        Bore.Components(14).Item(1).Variable(1).Value = 2       ' the operation the hollow-cylinder search looks for
    End Sub

    ''' <summary>
    ''' ToList takes a snapshot first because Close removes forms from the collection being walked;
    ''' closing leftovers keeps a later test's OpenForms checks empty.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(LanteVo.Grooves).Assembly Then f.Close()
        Next
    End Sub

    Private Function FaceHook() As DragDropHook
        Dim hook = HostDrops.CylinderFace(Bore)
        hook.HitElement.Shape = Part      ' the hit element names the part that owns the face
        Return hook
    End Function

    ''' <summary>The drop's work behind its licence check: the hit face, its diameter, the probes, the dialog.</summary>
    Private Function Drop(Optional hook As DragDropHook = Nothing) As LanteVo.dlgGroove
        hook = If(hook, FaceHook())
        Dim g As New LanteVo.Grooves()
        ' The fields are filled before the two private steps run; m_D is twice the hit element's
        ' major radius, so 12.5 yields the diameter 25 the groove later stores.
        For Each kv In New Dictionary(Of String, Object) From {{"m_cIZApp", App}, {"m_objPage", hook.Page},
                {"m_objTShapeToDrill", hook.HitElement.Part(True)}, {"m_cSelEdge", hook.HitElement}, {"m_D", hook.HitElement.MajorRadius * 2}}
            ' A renamed field makes GetField return Nothing, and SetValue then throws here rather
            ' than later.
            GetType(LanteVo.Grooves).GetField(kv.Key, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(g, kv.Value)
        Next
        ' They run in this order, verifyIntersectEdge then getDirection; an exception inside
        ' either reaches the test wrapped by Invoke.
        For Each m In {"verifyIntersectEdge", "getDirection"}
            GetType(LanteVo.Grooves).GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, Nothing)
        Next
        Dim dlg As New LanteVo.dlgGroove With {.Groove = g}
        dlg.Show()
        Return dlg
    End Function

    Private Shared Function Ctl(Of T As Control)(dlg As Form, name As String) As T
        ' Find searches nested containers too; Single throws on a missing or repeated name and
        ' CType on another control type, so a renamed control fails at once.
        Return CType(dlg.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Sub ChooseForm(dlg As Form, form As String)
        Dim combo = Ctl(Of ComboBox)(dlg, "ComboType")
        ' No matching item gives -1, which clears the selection instead of throwing, so a missing
        ' form only shows up in the later asserts.
        combo.SelectedIndex = combo.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = form)
    End Sub

    Private Function Groove() As Element
        ' "Groove".Equals copes with an empty slot, and Single also proves that no second groove
        ' was added.
        Return Part.Children.Single(Function(c) "Groove".Equals(c.Components(34).Item(1).Variable(2, 1).Value))
    End Function

    Private Shared Function Slot(shape As Element, index As Integer) As Object
        ' As the tests read them, index 2 holds the form (1 for E, 2 for F), 3 the bore's SystemID
        ' and 10 the diameter.
        Return shape.Components(34).Item(1).Variable(1, index).Value
    End Function

    Private Function CutFormE() As Element
        Dim dlg = Drop()
        Assert.Equal("DIN 509", Ctl(Of ComboBox)(dlg, "ComboNormative").Text)
        ChooseForm(dlg, "E")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Return Groove()
    End Function

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        Using c As New ModalCloser()
            ' The public entry checks the licence first: exactly one message, no groove added, no
            ' dialog left open.
            Call New LanteVo.Grooves().OnDragDropCreateGroove(FaceHook())
            Assert.Single(c.Texts)
        End Using
        Assert.Equal({Bore}, Part.Children.ToArray())
        Assert.Empty(Application.OpenForms.OfType(Of LanteVo.dlgGroove)())
    End Sub

    <Fact>
    Public Sub DropOnBoreFaceCutsFormEWithTheTableDimensions()
        Dim g = CutFormE()
        Assert.Empty(Application.OpenForms.OfType(Of LanteVo.dlgGroove)())
        ' Concatenating a Double follows the current culture, so the expected name built the same
        ' way matches under a comma decimal separator too.
        Assert.Equal("Groove DIN 509 E " & 0.6 & "x" & 0.3, g.Name)
        ' For diameter 25, form E stores 0.6, 0.3 and 2.5 in slots 11 to 13; the first two also
        ' end the name.
        Assert.Equal({1.0, 25.0, 0.6, 0.3, 2.5}, {Slot(g, 2), Slot(g, 10), Slot(g, 11), Slot(g, 12), Slot(g, 13)}.Select(Function(v) CDbl(v)))
        Assert.Equal(Bore.SystemID, CInt(Slot(g, 3)))                       ' the associated bore
        Assert.Equal({0.0, 0.0, -10.0}, {1, 2, 3}.Select(Function(i) CDbl(g.Components(4).Item(1).Variable(i).Value)))  ' at the bore's bottom, in the housing
        Dim path As Node = g.Components(15).Item(1).Profile.Components(3).Item(1)
        ' 12.5 + 0.3 is not exact in binary floating point, hence the tolerance instead of
        ' equality.
        Assert.Contains(path.Points, Function(p) Math.Abs(p(0) - 12.8) < 0.000001 AndAlso p(1) = 0)   ' D/2 + t (inner groove)
        Assert.Contains(String.Format("Fillet({0},{1})", 2, 0.6), path.Segments)
        Assert.Equal("{3AB9A016-0B16-43c2-863C-B45E756743D7}", g.Components(43).Item(1).Variable(1).Value)
        Assert.Empty(Part.Children.Where(Function(c) c.Name = "TMP_Cylinder"))
    End Sub

    <Fact>
    Public Sub DropOnTheStartsCylinderCutsAGrooveInIt()
        ' Radius 10 and height 40, so the groove must store diameter 20 although the shaft is
        ' moved away from the origin.
        Dim shaft = HostDrops.AddCylinder(App.ActiveScene, "Cylinder2", 10, 40)   ' the start's "Add cylinder", moved
        shaft.Shift(250, -120, 60)
        Dim dlg = Drop(HostDrops.CylinderFace(shaft))
        ChooseForm(dlg, "E")
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Dim g = shaft.Children.Single(Function(c) "Groove".Equals(c.Components(34).Item(1).Variable(2, 1).Value))
        Assert.Equal(20.0, CDbl(Slot(g, 10)))
    End Sub

    <Fact>
    Public Sub DoubleClickEditsTheGrooveIntoFormF()
        Dim g = CutFormE()
        Assert.IsType(Of LanteVo.Grooves)(HostDrops.DblClick(g))
        Dim dlg = Application.OpenForms.OfType(Of LanteVo.dlgGroove)().Single()
        Assert.Equal("E", Ctl(Of ComboBox)(dlg, "ComboType").Text)
        ChooseForm(dlg, "F")
        Assert.Equal("0.500", Ctl(Of TextBox)(dlg, "txtC").Text.Replace(",", "."))
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        ' The edit changes the existing groove in place rather than replacing it.
        Assert.Same(g, Groove())
        Assert.Equal(2, CInt(Slot(g, 2)))
        Assert.Equal("Groove DIN 509 F" & 0.6 & "x" & 0.3, g.Name)
    End Sub

    <Fact>
    Public Sub UpdateFollowsTheBoreDiameter()
        Dim g = CutFormE()
        Bore.Components(1).Item(1).Variable(2).Value = 100.0
        ' A fresh Grooves is enough; the diameter 100 yields the larger values 1.0, 0.4 and 4.0.
        Call New LanteVo.Grooves().Update(g)
        Assert.Equal({100.0, 1.0, 0.4, 4.0}, {Slot(g, 10), Slot(g, 11), Slot(g, 12), Slot(g, 13)}.Select(Function(v) CDbl(v)))
    End Sub

    <Fact>
    Public Sub ProjectionAnswersFromTheStoredGroove()
        Dim g = CutFormE()
        ' A fresh instance again, so every answer comes from what g stores; the callout is the
        ' name without its leading "Groove ".
        Dim p As ICAOCommon.IC2DProjectedThreads = New LanteVo.Grooves()
        Dim inner, outer, taper, length, offset, x, y, z As Double, isHole, taperProj As Boolean
        Assert.True(p.GetProjectedThreadInformation(g, inner, outer, taper, length, offset, x, y, z, isHole, taperProj))
        Assert.Equal("DIN 509 E " & 0.6 & "x" & 0.3, p.Callout)
        Assert.Equal(2, p.ProjectionFlags)
        Assert.Equal({0.0, 0.0, 1.0}, {x, y, z})
        Assert.False(isHole)
    End Sub

    <Fact>
    Public Sub DiameterOutsideTheTableDisablesApply()
        ' Only the box shrinks, to diameter 2, while the stored value stays 25, so the refusal
        ' follows the face the drop measures.
        Bore.Box = {-1, -1, -10, 1, 1, 40}
        Dim dlg = Drop()
        ChooseForm(dlg, "E")
        Assert.True(Ctl(Of Panel)(dlg, "PanelNotValidParam").Visible)
        Assert.False(Ctl(Of Button)(dlg, "btnOk").Enabled)
        Assert.False(Ctl(Of Button)(dlg, "btnApply").Enabled)
    End Sub

End Class
