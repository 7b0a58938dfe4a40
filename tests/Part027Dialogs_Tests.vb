Imports Xunit
Imports IronCADStandIn
Imports interop.ICApiIronCAD

''' <summary>027 LorraRia: copies along a wire and the position, variables, parameters and profile variables dialogs,
''' each run just behind its drop's licence check.</summary>
Public Class Part027Dialogs_Tests
    Implements IDisposable
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()

    ''' <summary>
    ''' xUnit calls this after each test. Dialogs here are shown modeless and never closed by the
    ''' tests, so leftovers would be found by later OpenForms lookups.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The open forms are copied to a list first, because closing a form removes it from
        ' OpenForms while the loop is still running.
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(LorraRia.ShapeUtils).Assembly Then f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Unlike the helper in the config tests, T is constrained to Control, so the found control
    ''' casts directly.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub ParametricalPosition_ApplyWritesValuesFormulasAndLocksIntoThePositionComponent()
        Dim block = Doc.AddShape(Doc.Root, 5, "Block")
        ' The first item of component 4 is the position the dialog edits: variables 1 to 3 come
        ' from the X, Y and Z fields, and variable 7 comes from the rotation angle.
        Dim pos = block.Components(4).Item(1)
        pos.Variable(1).Value = 5.0 : pos.Variable(2).Expression = "W/2"
        Dim dlg As New LorraRia.dlgParametricalPosition() With {.Shape = block}   ' what the drop shows for the selected shape
        dlg.Show()
        Assert.Equal("5", Ctl(Of TextBox)(dlg, "txtPosX").Text)
        Assert.Equal("W/2", Ctl(Of TextBox)(dlg, "txtParPosY").Text)
        ' The comma is typed as the decimal separator, and 12.5 is expected back in the component.
        Ctl(Of TextBox)(dlg, "txtPosX").Text = "12,5"
        Ctl(Of TextBox)(dlg, "txtParPosZ").Text = "H+1"
        Ctl(Of CheckBox)(dlg, "ToggleLockPosX").Checked = True
        Ctl(Of TextBox)(dlg, "txtRotAngle").Text = "90"
        Ctl(Of Button)(dlg, "btnApply").PerformClick()
        Assert.Equal(12.5, CDbl(pos.Variable(1).Value))
        Assert.True(pos.Variable(1).Lock)
        ' The Y formula was never edited and must survive Apply unchanged beside the new Z
        ' formula.
        Assert.Equal({"W/2", "H+1"}, {pos.Variable(2).Expression, pos.Variable(3).Expression})
        Assert.Equal(90.0, CDbl(pos.Variable(7).Value))
    End Sub

    <Fact>
    Public Sub ShapeAlongWire_OkPlacesEquallySpacedCopiesOnTheWire()
        Dim bolt = Doc.AddPart("Bolt")
        Dim wirePart = Doc.AddPart("WirePart") : wirePart.Shift(200, -100, 40)
        ' The wire starts at the part shift plus its own shift: (200+50, -100-20, 40+20) =
        ' (250,-120,60).
        Dim wire = Doc.AddElement(wirePart, eZElementType.Z_ELEMENT_WIRE, "Wire") : wire.Shift(50, -20, 20)   ' starts at (250,-120,60)
        ' The legs are 60 along x and then 200 along y, a path 260 long.
        wire.Points.AddRange({New Double() {0, 0, 0}, New Double() {60, 0, 0}, New Double() {60, 200, 0}})
        Dim tool As New LorraRia.GARSAVIKPlaceShapeAlongWire()
        tool.StartShapeAlongWireCmd(App, New ItemList({bolt, wire}))           ' what the drop passes: the application and the selection
        Dim dlg = Application.OpenForms.OfType(Of LorraRia.dlgShapeAlongWire)().Single()
        ' Three copies over 260 are spaced 130 apart. The first sits at the start, the second 60
        ' along x plus 70 along y at (310,-50,60), and the third at the end (310,80,60).
        Ctl(Of TextBox)(dlg, "txtNumber").Text = "3"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Dim copies = Doc.Root.Children.Where(Function(c) c.Name = "Bolt" AndAlso c IsNot bolt).ToList()
        ' Each copy's position is read from variables 1 to 3 of its position component. Rounding
        ' to 6 places absorbs floating error, so the values can be compared as text.
        Dim at = copies.Select(Function(c) String.Join(";", Enumerable.Range(1, 3).Select(Function(i) Math.Round(CDbl(c.Components(4).Item(1).Variable(i).Value), 6)))).ToArray()
        Assert.Equal({"250;-120;60", "310;-50;60", "310;80;60"}, at)
        Assert.DoesNotContain(Doc.Root.Children, Function(c) c.Kind = eZElementType.Z_ELEMENT_ASSEMBLY)   ' "keep in an assembly" was off
    End Sub

    <Fact>
    Public Sub ShapeAlongWire_WithOnlyAWireSelected_OpensNoDialog()
        Dim wire = Doc.AddElement(Doc.AddPart("WirePart"), eZElementType.Z_ELEMENT_WIRE, "Wire")
        wire.Points.AddRange({New Double() {0, 0, 0}, New Double() {60, 0, 0}})
        Using New ModalCloser()
            ' The selection holds no shape to copy, only the wire, so the command is expected to
            ' stop before its dialog opens.
            Call New LorraRia.GARSAVIKPlaceShapeAlongWire().StartShapeAlongWireCmd(App, New ItemList({wire}))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of LorraRia.dlgShapeAlongWire)())
    End Sub

    <Fact>
    Public Sub Variables_OkWritesTheGridIntoTheShapesVariableComponent()
        Dim block = Doc.AddShape(Doc.Root, 5, "Block")
        Dim vars = block.Components(34).Add()
        ' Variable(2, row) appears in grid column 1 and Variable(1, row) in column 2. Row 1 starts
        ' with the name "Gone" so that clearing it can be checked.
        vars.Variable(2, 0).Value = "Old" : vars.Variable(1, 0).Value = 7.0 : vars.Variable(2, 1).Value = "Gone"
        Dim dlg As New LorraRia.dlgVariables() With {.Shape = block}   ' what OnDragDropSetVariables shows for the selected shape
        dlg.Show()
        Dim g = Ctl(Of DataGridView)(dlg, "GridData")
        Assert.Equal({"Old", "7"}, {CStr(g.Rows(0).Cells(1).Value), CStr(g.Rows(0).Cells(2).Value)})
        ' Row 0's value becomes "2,5" (read back as 2.5). Row 1's name is cleared, and row 3,
        ' previously empty, is given the name "L".
        g.Rows(0).Cells(2).Value = "2,5" : g.Rows(1).Cells(1).Value = Nothing : g.Rows(3).Cells(1).Value = "L"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        ' A cleared cell is written back as an empty string rather than left at its old value.
        Assert.Equal({"Old", "2.5", "", "L"}, {CStr(vars.Variable(2, 0).Value), CStr(vars.Variable(1, 0).Value), CStr(vars.Variable(2, 1).Value), CStr(vars.Variable(2, 3).Value)})
    End Sub

    <Fact>
    Public Sub Parameters_GetListsTheSelectedShapesParametersAndSetWritesThemBack()
        Dim part = Doc.AddShape(Doc.Root, 3, "Part")
        ' The component is held as Object so that CreateNewParameter is called late-bound.
        Dim prm As Object = part.Components(73).Add()
        prm.CreateNewParameter(1, "Length", 40.0)
        ' Get reads the parameters of the page's selected shape, so the part must be selected
        ' before the button is pressed.
        Doc.Page.SelectItem(part)
        Dim dlg As New LorraRia.dlgParams() With {.ICPage = Doc.Page}   ' what OnDragDropSetParameters shows for the page
        dlg.Show()
        Ctl(Of Button)(dlg, "btnGetParams").PerformClick()
        Dim g = Ctl(Of DataGridView)(dlg, "GridParams")
        Assert.Equal({"Length", "40"}, {CStr(g.Rows(0).Cells(0).Value), CStr(g.Rows(0).Cells(1).Value)})
        g.Rows(0).Cells(1).Value = "55"
        Ctl(Of Button)(dlg, "btnSetParams").PerformClick()
        Assert.Equal(55.0, part.Parameters.Single().Value)
    End Sub

    <Fact>
    Public Sub ProfileVariables_OkWritesFilledRowsAndKeepsTheOthers()
        Dim profile = Doc.AddShape(Doc.Root, 9, "Profile")
        Dim vars = profile.Components(34).Add()
        vars.Variable(2, 1).Value = "Kept"
        Dim dlg As New LorraRia.dlgProfileVariables() With {.Shape = profile}   ' what OnDragDropSetProfileVariables shows for the selected shape
        dlg.Show()
        Dim g = Ctl(Of DataGridView)(dlg, "GridData")
        ' The grid is expected to be a fixed 101 rows, whatever the component already holds.
        Assert.Equal(101, g.RowCount)
        g.Rows(0).Cells(1).Value = "W" : g.Rows(0).Cells(2).Value = "12,5"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        ' Only the filled row is written. Row 1 was left blank in the grid, and its "Kept" name
        ' must survive OK.
        Assert.Equal({"W", "12.5", "Kept"}, {CStr(vars.Variable(2, 0).Value), CStr(vars.Variable(1, 0).Value), CStr(vars.Variable(2, 1).Value)})
    End Sub
End Class
