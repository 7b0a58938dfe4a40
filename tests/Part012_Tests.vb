Imports Microsoft.Win32
Imports Xunit
Imports IronCADStandIn

''' <summary>012 BossThread: threaded bosses dropped on a circular edge, edited by double-click, projected in drawings,
''' and their presets.</summary>
Public Class Part012_Tests
    Implements IDisposable

    ' Spelled as 012's Utils spells it: Mono's registry keeps one cache per spelling of a key path.
    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"
    ''' <summary>
    ''' Each test instance gets its own prefs folder under the temp path, named by a fresh GUID.
    ''' Presets saved in one test, in BossThreadSettings.dat, are then never read by another, and
    ''' Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly m_Prefs As String = IO.Path.Combine(IO.Path.GetTempPath(), "p012_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Cyl As Element

    Public Sub New()
        IO.Directory.CreateDirectory(m_Prefs)
        ' The keys are written and flushed before any drop, so the entry points find NormeDir,
        ' which is the data folder one level above the output folder, and PrefsDir, which is the
        ' per-test folder, when they read the registry.
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            k.SetValue("NormeDir", IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data")))
            k.SetValue("PrefsDir", m_Prefs)
            k.Flush()
        End Using
        ' The shaft has radius 5 and is 40 high. It is then turned 90 degrees about Y and moved,
        ' so the boss's expected position (0, 0, 40) only holds in the shaft's own frame, on its
        ' top edge.
        Cyl = HostDrops.AddCylinder(App.NewScene(), "Shaft", 5, 40)
        Cyl.Rotate(2, Math.PI / 2) : Cyl.Shift(250, -120, 60)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies OpenForms first, because closing a form removes it from the collection
        ' being walked. Only forms from the BossThread assembly are closed.
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(BossThread.PShape).Assembly Then f.Close()
        Next
        ' The recursive delete also removes any settings file written by the presets test.
        IO.Directory.Delete(m_Prefs, True)
    End Sub

    ''' <summary>The dialog the entry opened; the licence is always refused here, so the test starts behind that check.</summary>
    Private Shared Function Dialog(Of T As BossThread.dlgBossThread)() As T
        ' Last picks the newest dialog of type T. Dialogs from earlier drops stay in OpenForms
        ' once OK hides them.
        Dim dlg = Application.OpenForms.OfType(Of T)().Last()
        ' Every dialog opens with LicenseExpired set. Clearing it lets OK go on. The last test
        ' leaves it set and checks that nothing is created.
        Assert.True(dlg.LicenseExpired)
        dlg.LicenseExpired = False
        Return dlg
    End Function

    Private Function DropBoss(length As String, Optional runOut As Boolean = False) As Element
        HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThread", HostDrops.CylinderEdge(Cyl))
        Dim dlg = Dialog(Of BossThread.dlgBossThread)()
        ' The drop on a radius-5 edge preselects diameter 10 and pitch 1.5 before the length is
        ' typed in.
        Assert.Equal("10", dlg.txtDiameter.Text)
        Assert.Equal("1.5", dlg.ComboPitch.Text)
        dlg.ComboLength.Text = length
        dlg.ToggleCallout.Checked = True
        dlg.ToggleRunOut.Checked = runOut
        dlg.btnOK.PerformClick()
        ' OK hides the dialog instead of leaving it on screen, which is why later lookups must
        ' skip hidden dialogs.
        Assert.False(dlg.Visible)
        Return Boss()
    End Function

    Private Function Boss() As Element
        ' Single fails if the drop made no boss or more than one.
        Return Cyl.Children.Single(Function(c) c.Name.StartsWith("BossThread"))
    End Function

    Private Shared Function Data(shape As Element, kind As Integer, slot As Integer) As Object
        Return shape.Components(34).Item(1).Variable(kind, slot).Value
    End Function

    <Fact>
    Public Sub DropOnACircularEdgeCreatesTheBossOfTheChosenSize()
        Dim b = DropBoss("20")
        Assert.Equal("BossThread M10", b.Name)
        ' Diameter, pitch and length are stored in slots 10, 12 and 26 of kind 1. The length 20
        ' comes from the ComboLength text.
        Assert.Equal({10.0, 1.5, 20.0}, {CDbl(Data(b, 1, 10)), CDbl(Data(b, 1, 12)), CDbl(Data(b, 1, 26))})
        Assert.Equal(20.0, CDbl(b.Components(1).Item(1).Variable(3).Value))
        ' Z 40 is the top of the 40-high shaft, in the shaft's own coordinates.
        Assert.Equal({0.0, 0.0, 40.0}, {1, 2, 3}.Select(Function(i) CDbl(b.Components(4).Item(1).Variable(i).Value)))  ' on the edge, in the shaft
        Assert.Equal("{DE33A837-FD95-11D4-85CB-00E08110F9CF}", b.Components(43).Item(1).Variable(1).Value)
    End Sub

    <Fact>
    Public Sub ProjectionAnswersCalloutDiametersLengthAndAxis()
        Dim b = DropBoss("20")
        Dim p As ICAOCommon.IC2DProjectedThreads = New BossThread.PShape()
        Dim inner, outer, taper, len, offset, x, y, z As Double, isHole, taperProj As Boolean
        Assert.True(p.GetProjectedThreadInformation(b, inner, outer, taper, len, offset, x, y, z, isHole, taperProj))
        ' For M10 x 1.5, the inner diameter 8.5 is the outer 10 less the 1.5 pitch. The projected
        ' length equals the boss length 20 with no offset, and the axis is the local Z.
        Assert.Equal({8.5, 10.0, 20.0, 0.0, 1.0}, {inner, outer, len, offset, z})
        Assert.False(isHole)
        Assert.Equal("M10 x 1.5", p.Callout)
        Assert.Equal(3, p.ProjectionFlags)
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheBossOrItsRunOutEditsTheBoss()
        Dim b = DropBoss("20", runOut:=True)
        Dim runOut = Cyl.Children.Single(Function(c) c.Name = "RunOut")
        ' Slot 20 of the run-out holds the boss's SystemID. This link is how a double-click on the
        ' run-out opens the boss's dialog below.
        Assert.Equal({7.7, 5.2, CDbl(b.SystemID)}, {CDbl(Data(runOut, 1, 10)), CDbl(Data(runOut, 1, 11)), CDbl(Data(runOut, 1, 20))})

        HostDrops.DblClick(runOut)
        Dim dlg = Dialog(Of BossThread.dlgBossThread)()
        Assert.True(dlg.ToggleRunOut.Checked)
        Assert.Equal("20", dlg.ComboLength.Text)
        ' Unchecking run-out while editing removes the RunOut child from the shaft.
        dlg.ToggleRunOut.Checked = False
        dlg.btnOK.PerformClick()
        Assert.DoesNotContain(Cyl.Children, Function(c) c.Name = "RunOut")

        HostDrops.DblClick(b)
        dlg = Dialog(Of BossThread.dlgBossThread)()
        dlg.ComboLength.Text = "30"
        dlg.btnOK.PerformClick()
        ' Editing changes the existing boss element in place, so the same object now has height
        ' 30.
        Assert.Same(b, Boss())
        Assert.Equal(30.0, CDbl(b.Components(1).Item(1).Variable(3).Value))
    End Sub

    <Fact>
    Public Sub Type1DropMakesCylinderRunOutAndThreadInOneProfileAndDoubleClickEditsIt()
        HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThreadType1", HostDrops.CylinderEdge(Cyl))
        Dim dlg = Dialog(Of BossThread.dlgBossThread1)()
        ' The type-1 dialog's defaults for this edge are cylinder 10, run-out diameter 7.7 and
        ' run-out length 5.2.
        Assert.Equal({"10", "7.7", "5.2"}, {dlg.ComboCylDiam.Text, dlg.ComboRunOutDiam.Text, dlg.ComboRunOutLength.Text})
        dlg.ComboCylLength.Text = "15"
        dlg.ComboLength.Text = "20"
        dlg.btnOK.PerformClick()
        Dim b = Boss()
        Assert.Equal(1, CInt(Data(b, 1, 21)))
        Dim path As Object = b.Components(15).Item(1).Profile.Components(3).Item(1)
        ' The profile ends at 40.2, which is cylinder 15 + run-out 5.2 + thread 20.
        Assert.Equal({0.0, 40.2}, CType(path.Points, List(Of Double())).Last())

        HostDrops.DblClick(b)
        dlg = Dialog(Of BossThread.dlgBossThread1)()
        Assert.Equal("15", dlg.ComboCylLength.Text)
        dlg.ComboLength.Text = "25"
        dlg.btnOK.PerformClick()
        ' The path read before the edit now ends at 45.2, which is 15 + 5.2 + the new thread
        ' length 25.
        Assert.Equal(45.2, CDbl(path.Variable(2, 10).Value), 6)
        Assert.Equal(25.0, CDbl(Data(b, 1, 26)))
    End Sub

    <Fact>
    Public Sub ABossWhoseSizeBoxWidthIsParametricIsNotEditedAndOneWithOnlyAParametricLengthIs()
        Dim b = DropBoss("20")
        Dim box As Object = b.Components(1).Item(1)
        ' While only variable 1 of the size box is driven by an expression, a double-click still
        ' opens the dialog. It is closed at once.
        box.Variable(1).Expression = "Shaft_L"
        HostDrops.DblClick(b)
        Dialog(Of BossThread.dlgBossThread)().Close()

        box.Variable(1).Expression = ""
        ' Once variable 2 is driven instead, the double-click opens no visible dialog.
        box.Variable(2).Expression = "Shaft_D"
        HostDrops.DblClick(b)
        ' Only visible forms count, because the dialog hidden by the first OK is still in
        ' OpenForms.
        Assert.DoesNotContain(Application.OpenForms.OfType(Of BossThread.dlgBossThread)(), Function(f) f.Visible)
    End Sub

    <Fact>
    Public Sub BaseChamferFillsTheStepToTheEdgeAndBothChamfersShortenTheProjectedThread()
        HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThread", HostDrops.CylinderEdge(Cyl))
        Dim dlg = Dialog(Of BossThread.dlgBossThread)()
        dlg.txtDiameter.Text = "8"
        dlg.ComboPitch.Text = "1.25"
        dlg.ComboLength.Text = "20"
        dlg.ComboChamfer.SelectedIndex = 2
        dlg.btnOK.PerformClick()
        Dim sweep As Object = Boss().Components(14).Item(1)
        ' Variables 23 to 26 of the sweep are checked for the chamfer choice at index 2: the first
        ' two stay 0.
        Assert.Equal({0.0, 0.0, -0.5, -1.0}, {23, 24, 25, 26}.Select(Function(i) CDbl(sweep.Variable(i).Value)))

        HostDrops.DblClick(Boss())
        dlg = Dialog(Of BossThread.dlgBossThread)()
        dlg.ComboChamfer.SelectedIndex = 3
        dlg.btnOK.PerformClick()
        sweep = Boss().Components(14).Item(1)
        ' Index 3 sets variables 23 and 24 to 0.625, half the 1.25 pitch.
        Assert.Equal({0.625, 0.625, -0.5, -1.0}, {23, 24, 25, 26}.Select(Function(i) CDbl(sweep.Variable(i).Value)))
        Dim p As ICAOCommon.IC2DProjectedThreads = New BossThread.PShape()
        Dim inner, outer, taper, len, offset, x, y, z As Double, isHole, taperProj As Boolean
        Assert.True(p.GetProjectedThreadInformation(Boss(), inner, outer, taper, len, offset, x, y, z, isHole, taperProj))
        ' The projected thread is 20 - 0.625 = 19.375 long.
        Assert.Equal(19.375, len)
    End Sub

    <Fact>
    Public Sub PresetsAreSavedLoadedAndDeleted()
        HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThread", HostDrops.CylinderEdge(Cyl))
        Dim dlg = Dialog(Of BossThread.dlgBossThread)()
        dlg.ComboNormative.SelectedIndex = 3
        ' FindStringExact selects the "1/2" size by its exact text.
        dlg.ComboThreadDim.SelectedIndex = dlg.ComboThreadDim.FindStringExact("1/2")
        dlg.ComboLength.Text = "16"
        dlg.ComboSettings.Text = "Pipe 1/2"
        dlg.btnSaveSetting.PerformClick()
        ' Saving under the name typed into ComboSettings adds exactly one preset.
        Assert.Equal("Pipe 1/2", dlg.ComboSettings.Items.Cast(Of Object).Single().ToString())

        dlg.ComboNormative.SelectedIndex = 0
        dlg.ComboLength.Text = "40"
        ' The normative and length are changed first, so selecting the preset visibly restores
        ' size 1/2, length 16 and pitch 1.814.
        dlg.ComboSettings.SelectedIndex = 0
        Assert.Equal({"1/2", "16", "1.814"}, {dlg.ComboThreadDim.Text, dlg.ComboLength.Text, dlg.ComboPitch.Text})
        dlg.btnApply.PerformClick()
        Dim p As ICAOCommon.IC2DProjectedThreads = New BossThread.PShape()
        ' A fresh PShape reads the callout from the boss after Initialize.
        p.Initialize(Boss())
        Assert.Equal("G1/2 x 1.814", p.Callout)

        dlg.btnDeleteSetting.PerformClick()
        Assert.Empty(dlg.ComboSettings.Items)
        ' Deleting the preset also removes its name from the settings file in the per-test folder.
        Assert.DoesNotContain("Pipe", IO.File.ReadAllText(IO.Path.Combine(m_Prefs, "BossThreadSettings.dat")))
    End Sub

    <Fact>
    Public Sub DropOffACircularEdgeShowsBadSelectionAndAnExpiredLicenceCreatesNothing()
        ' The texts of the messages shown during the block are read back through c.Texts.
        Using c As New ModalCloser()
            ' The block-top-face target is not a circular edge, so the drop stops with a
            ' bad-selection message.
            HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThread", HostDrops.BlockTopFace(Cyl))
            Assert.Equal("Bad selection: ", c.Texts.Single())

            HostDrops.Drop(App, "BossThread.PShape", "OnDragDropCreateBossThread", HostDrops.CylinderEdge(Cyl))
            ' Dialog is not used here, so LicenseExpired stays set when OK is pressed.
            Dim dlg = Application.OpenForms.OfType(Of BossThread.dlgBossThread)().Single()
            dlg.btnOK.PerformClick()
            Assert.Contains("licence has expired", c.Texts.Last())
            Assert.True(dlg.Visible)
        End Using
        ' Only the shaft's own "Cylinder" child remains, so neither drop created anything.
        Assert.Equal({"Cylinder"}, Cyl.Children.Select(Function(c) c.Name))
    End Sub

End Class
