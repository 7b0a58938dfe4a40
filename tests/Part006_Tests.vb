Imports Xunit
Imports IronCADStandIn
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinListView

''' <summary>006 IPROInsert: library files (data/UserLibrary) are inserted, snapped to matching connectors, replaced
''' by double-click and offered as catalogue entries.</summary>
Public Class Part006_Tests
    Implements IDisposable

    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()
    Private Shared ReadOnly Pipes As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "data", "UserLibrary", "Pipes"))

    Public Sub New()
        For Each path In {"Software\Prirevo\IronPROXT", "Software\\Prirevo\\IronPROXT\\"}
            Using k = Registry.CurrentUser.CreateSubKey(path)
                k.SetValue("IPROUserLibraryDir", IO.Path.GetDirectoryName(Pipes)) : k.Flush()
            End Using
        Next
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "Linked", "0")
        SaveSetting("ElmeRa-IPROInsert", "Dialog", "SelectedFile", "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Calls the private entry behind a licence check on a new IPROInsert; returns it and its open dialog.</summary>
    Private Function Behind(name As String, ParamArray args As Object()) As IPROInsert.dlgInsert
        Dim ins As New IPROInsert.IPROInsert()
        GetType(IPROInsert.IPROInsert).GetField("m_cIZBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(ins, App)
        GetType(IPROInsert.IPROInsert).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ins, args)
        Return Application.OpenForms.OfType(Of IPROInsert.dlgInsert)().Single()
    End Function

    Private Shared Function Ctl(dlg As Form, name As String) As Object
        Return dlg.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
    End Function

    ''' <summary>As the user does: drops the folder tree down, picks the file's folder, drops the models list down and
    ''' activates the file.</summary>
    Private Shared Sub Pick(dlg As Form, file As String)
        CType(Ctl(dlg, "DropBtnFolders"), Infragistics.Win.Misc.UltraDropDownButton).DropDown()
        CType(Ctl(dlg, "TreeFolders"), UltraTree).GetNodeByKey(Pipes).Selected = True
        CType(Ctl(dlg, "dropBtnModels"), Infragistics.Win.Misc.UltraDropDownButton).DropDown()
        CType(Ctl(dlg, "UltraListViewModels"), UltraListView).Items(IO.Path.Combine(Pipes, file)).Activate()
    End Sub

    Private Shared Sub Press(dlg As Form, button As String)
        CType(Ctl(dlg, button), Button).PerformClick()
    End Sub

    ''' <summary>Global position of an element's connector.</summary>
    Private Shared Function ConnectorAt(e As Element, index As Integer) As Double()
        Dim m = CType(e.GetConnectorTransformByIndex(index), MathMatrix)
        m.MultiplyBy(e.GetTransformToGlobal())
        Return {Math.Round(m.M(12), 6), Math.Round(m.M(13), 6), Math.Round(m.M(14), 6)}
    End Function

    ''' <summary>In an assembly moved to (-300,150,40) and turned 90 degrees about X: Pipe dropped on the top of a duct
    ''' at (30,20,10) (no connectors), then Valve dropped onto the pipe's top: OK snaps the valve's Pipe_F onto the
    ''' pipe's Pipe_M and constrains it there. Returns pipe, valve, assembly.</summary>
    Private Function PipeWithValve() As Element()
        Dim asm = Doc.AddAssembly("Frame"), duct = HostDrops.AddCylinder(Doc, "Duct", 20, 90)
        asm.AddChild(duct) : duct.Shift(30, 20, 10)
        asm.Rotate(1, Math.PI / 2) : asm.Shift(-300, 150, 40)
        Dim dlg = Behind("InsertAtDrop", HostDrops.BlockTopFace(duct))
        Pick(dlg, "Pipe.ics")
        Press(dlg, "btnOk")
        Dim pipe = asm.Children.Single(Function(c) c.Name = "Pipe")
        dlg = Behind("InsertAtDrop", New DragDropHook(App, New HitElement With {.Shape = pipe, .PointZ = 90, .PickPointZ = 90}, 3))
        Pick(dlg, "Valve.ics")
        Press(dlg, "btnOk")
        Return {pipe, asm.Children.Single(Function(c) c.Name = "Valve"), asm}
    End Function

    <Fact>
    Public Sub TwoFilesInsertedInTurnMeetAtTheirMatchingConnectors()
        Dim parts = PipeWithValve()
        Dim pipe = parts(0), valve = parts(1)
        Assert.Equal("Pipe_M", pipe.GetConnectorNameByIndex(1))
        Assert.Equal({-270.0, 50.0, 60.0}, ConnectorAt(pipe, 0))     ' unattached, on the duct's end
        Assert.Equal(ConnectorAt(pipe, 1), ConnectorAt(valve, 0))     ' the valve's Pipe_F
        Assert.Same(pipe, valve.AttachedTo)
        Assert.Equal(2, valve.AttachedConnectorId)
        Assert.Equal(IO.Path.Combine(Pipes, "Valve.ics"), valve.Components(34).Item(1).Variable(2, 2).Value)
        Assert.Equal(New Object() {pipe.Id, 1, 0}, {3, 4, 5}.Select(Function(i) valve.Components(34).Item(1).Variable(1, i).Value).ToArray())
        Assert.Equal("{BEE030EB-1C35-4778-831C-62D5E864DAD4}", valve.Components(43).Item(1).Variable(1).Value)
        Assert.False(App.SilentMode)                                  ' the host asks again after the inserts
    End Sub

    ''' <summary>Pipe dropped on an edge (hit type 2) or a vertex (1) of the start's block, moved (where 0), also turned
    ''' (1) or in a moved and turned assembly (2); the block holds a Pipe_M at the hit point and one that sits, in its
    ''' parent, at the hit point's own-frame values: the nearest in the parent is the master and the pipe sits on it.</summary>
    <Theory>
    <InlineData(0, 2, 50, 0, 20)>
    <InlineData(0, 1, 100, 60, 20)>
    <InlineData(1, 2, 50, 0, 20)>
    <InlineData(1, 1, 100, 60, 20)>
    <InlineData(2, 2, 50, 0, 20)>
    <InlineData(2, 1, 100, 60, 20)>
    Public Sub DroppedOnABlockEdgeOrVertexSnapsToTheNearestConnector(where As Integer, hitType As Integer, x As Double, y As Double, z As Double)
        Dim block = ShaftTargets.Block(App, where), at As New MathMatrix(), back = block.GetTransformToParent()
        at.M(12) = x : at.M(13) = y : at.M(14) = z
        Dim decoy = at.Copy() : back.Invert() : decoy.MultiplyBy(back)
        block.CreateConnector(Nothing, "Pipe_M", decoy)
        block.CreateConnector(Nothing, "Pipe_M", at)
        Dim hook = HostDrops.BlockTopFace(block)
        hook.HitElementType = hitType : hook.HitPoint = {x, y, z}
        Dim dlg = Behind("InsertAtDrop", hook)
        Pick(dlg, "Pipe.ics")
        Press(dlg, "btnOk")
        Assert.Equal(1, ShaftTargets.PlacedAt(block, x, y, z).Components(34).Item(1).Variable(1, 4).Value)
    End Sub

    <Fact>
    Public Sub ApplyOffersTheConnectorsAndAnotherMasterMovesThePart()
        Dim pipe = Doc.AddPart("Pipe")
        pipe.CreateConnector(Nothing, "Pipe_F", New MathMatrix())
        Dim top As New MathMatrix() : top.M(14) = 100
        pipe.CreateConnector(Nothing, "Pipe_M", top)
        Dim dlg = Behind("InsertAtDrop", New DragDropHook(App, New HitElement With {.Shape = pipe, .PickPointZ = 95}, 3))
        Pick(dlg, "Valve.ics")
        Press(dlg, "btnApply")
        Dim master = CType(Ctl(dlg, "ComboMasterAttachments"), Infragistics.Win.UltraWinEditors.UltraComboEditor)
        Assert.Equal({"(1)  Pipe_M", "(0)  Pipe_F"}, master.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
        master.SelectedIndex = 1
        Dim valve = Doc.Root.Children.Single(Function(c) c.Name = "Valve")
        Assert.Equal({0.0, 0.0, 0.0}, ConnectorAt(valve, 0))
        Assert.Equal(0, valve.Components(34).Item(1).Variable(1, 4).Value)
        Press(dlg, "btnCancel")
        Assert.Same(pipe, valve.AttachedTo)
        Assert.Equal(1, valve.AttachedConnectorId)
    End Sub

    <Fact>
    Public Sub DoubleClickReplacesThePartAtTheSameConnector()
        Dim parts = PipeWithValve()
        Dim dlg = Behind("EditElement", parts(1))
        Pick(dlg, "Pipe.ics")
        Press(dlg, "btnOk")
        Assert.DoesNotContain(parts(1), parts(2).Children)
        Dim second = parts(2).Children.Single(Function(c) c.Name = "Pipe" AndAlso c IsNot parts(0))
        Assert.Equal(ConnectorAt(parts(0), 1), ConnectorAt(second, 0))
        Assert.Equal(parts(0).Id, second.Components(34).Item(1).Variable(1, 3).Value)
    End Sub

    <Fact>
    Public Sub DoubleClickWithoutLicenceOpensNoDialog()
        Dim valve = PipeWithValve()(1)
        Assert.NotNull(HostDrops.DblClick(valve))      ' the class its add-on component names was called
        Assert.Empty(Application.OpenForms.OfType(Of IPROInsert.dlgInsert)())
    End Sub

    <Fact>
    Public Sub CatalogueEntryHoldsThePlaceholderAndItsDropStartsTheInsert()
        Dim dlg = Behind("ShowCatalogEntryDialog", HostDrops.EmptySpace(App, 0, 0, 0))
        Pick(dlg, "Valve.ics")
        Press(dlg, "btnOk")
        Dim entry = App.Catalog.Entries.Single()
        Assert.Equal("Pipes", entry.Name)
        Assert.Empty(Doc.Root.Children)                  ' the placeholder left the scene
        Assert.Equal(IO.Path.Combine(Pipes, "Valve.ics"), entry.Shape.Components(34).Item(1).Variable(2, 2).Value)
        Using c As New ModalCloser()
            HostDrops.DropEntry(App, entry, HostDrops.EmptySpace(App, 0, 0, 0))
            Assert.NotEmpty(c.Texts)                     ' the insert drop asked for its licence
        End Using
        Assert.Empty(Doc.Root.Children)                  ' and the placeholder was taken out again
    End Sub

    <Fact>
    Public Sub LinkedInsertKeepsTheLinkToTheLibraryFile()
        Dim dlg = Behind("InsertAtDrop", HostDrops.EmptySpace(App, 0, 0, 0))
        CType(Ctl(dlg, "ToggleLinkStatus"), CheckBox).Checked = True
        Pick(dlg, "Pipe.ics")
        Press(dlg, "btnOk")
        Assert.Equal(IO.Path.Combine(Pipes, "Pipe.ics"), Doc.Root.Children.Single().ExternalLink)
    End Sub

End Class
