Imports Xunit
Imports IronCADStandIn

''' <summary>027 LorraRia: the suppression and configuration drop tools, from the dialog each drop opens behind its licence check.</summary>
Public Class Part027Config_Tests
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()

    ''' <summary>
    ''' Searches nested containers too, and Single throws when no control or more than one has the
    ''' name, so a renamed or duplicated control fails the test here rather than at a later step.
    ''' </summary>
    Private Shared Function Ctl(Of T)(f As Form, name As String) As T
        Return CType(CObj(f.Controls.Find(name, True).Single()), T)
    End Function

    ''' <summary>What each drop does behind its licence check: the dialog shown owned by the window its hook names.</summary>
    Private Sub ShowAsTheDropDoes(dlg As Form)
        ' The hook for a drop on empty space at the origin supplies the window handle that the
        ' wrapper below passes to Show as the owner.
        Dim hook = HostDrops.EmptySpace(App, 0, 0, 0)
        dlg.Show(New LorraRia.Win32HWNDWrapper(New IntPtr(hook.hwnd)))
        ' The dialog is shown modeless, and it passes only if the owner resolved from the hook's
        ' handle is the application's main window.
        Assert.Same(App.MainWindow, dlg.Owner)                                  ' the host window
    End Sub

    <Fact>
    Public Sub ManageSuppressedParts_UnsuppressesAndDeletesThePickedParts()
        Dim asm = Doc.AddAssembly("Asm"), p1 = Doc.AddPart("P1", asm), p2 = Doc.AddPart("P2", asm)
        ' Both parts start suppressed, so both should be listed under the tree's first root node.
        p1.Suppressed = True : p2.Suppressed = True
        Using dlg As New LorraRia.dlgMgrSuppressed With {.ICApplication = App}
            ShowAsTheDropDoes(dlg)
            Dim tree = Ctl(Of Infragistics.Win.UltraWinTree.UltraTree)(dlg, "TreeSuppressed")
            ' Nodes are keyed by the part's Id as text, which is how the test finds each part's
            ' row.
            Dim n1 = tree.Nodes(0).Nodes(p1.Id.ToString()), n2 = tree.Nodes(0).Nodes(p2.Id.ToString())
            n1.Selected = True
            Ctl(Of Button)(dlg, "btnUnSuppress").PerformClick()
            ' P1 is deselected first; otherwise Delete would act on both selected parts and P1
            ' would be deleted too.
            n1.Selected = False : n2.Selected = True
            Ctl(Of Button)(dlg, "btnDelete").PerformClick()
        End Using
        Assert.False(p1.Suppressed)
        Assert.Equal({p1}, asm.Children.ToArray())
    End Sub

    <Fact>
    Public Sub ConfigUsingCustomData_OkMakesAConfigurationOfThePartsThatMatch()
        Dim asm = Doc.AddAssembly("Asm"), p1 = Doc.AddPart("P1", asm), p2 = Doc.AddPart("P2", asm)
        p1.CustomProps.AddCustomProp("Material", "Steel S235", True)
        p2.CustomProps.AddCustomProp("Material", "Wood", True)
        ' This is not in a Using block, because OK is expected to dispose the dialog itself, as
        ' checked below.
        Dim dlg As New LorraRia.dlgConfigUsingCustoms With {.ICSceneDoc = Doc, .LorraRia = New LorraRia.ShapeUtils()}
        ShowAsTheDropDoes(dlg)
        Dim grid = Ctl(Of DataGridView)(dlg, "GridSearch")
        ' Lower-case fragments of a property name and value. The expected result suppresses only
        ' P2, so "mat"/"steel" must match P1's "Material"/"Steel S235" and not "Wood".
        grid.Rows(0).Cells(1).Value = "mat" : grid.Rows(0).Cells(2).Value = "steel"
        Ctl(Of TextBox)(dlg, "txtConfigName").Text = "Steel parts"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Assert.True(dlg.IsDisposed)
        ' The configuration records the parts it suppresses, so the non-matching P2 is the only Id
        ' stored.
        Assert.Equal({p2.Id}, Doc.Configurations.Single(Function(c) c.Name = "Steel parts").SuppressedIds.ToArray())
    End Sub
End Class
