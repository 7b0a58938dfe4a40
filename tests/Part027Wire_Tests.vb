Imports Xunit
Imports IronCADStandIn
Imports interop.ICApiIronCAD

''' <summary>027 LorraRia: copies along a wire and the parametric position dialog, each run just behind its drop's licence check.</summary>
Public Class Part027Wire_Tests
    Implements IDisposable
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Assembly Is GetType(LorraRia.ShapeUtils).Assembly Then f.Close()
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub ParametricalPosition_ApplyWritesValuesFormulasAndLocksIntoThePositionComponent()
        Dim block = Doc.AddShape(Doc.Root, 5, "Block")
        Dim pos = block.Components(4).Item(1)
        pos.Variable(1).Value = 5.0 : pos.Variable(2).Expression = "W/2"
        Dim dlg As New LorraRia.dlgParametricalPosition() With {.Shape = block}   ' what the drop shows for the selected shape
        dlg.Show()
        Assert.Equal("5", Ctl(Of TextBox)(dlg, "txtPosX").Text)
        Assert.Equal("W/2", Ctl(Of TextBox)(dlg, "txtParPosY").Text)
        Ctl(Of TextBox)(dlg, "txtPosX").Text = "12,5"
        Ctl(Of TextBox)(dlg, "txtParPosZ").Text = "H+1"
        Ctl(Of CheckBox)(dlg, "ToggleLockPosX").Checked = True
        Ctl(Of TextBox)(dlg, "txtRotAngle").Text = "90"
        Ctl(Of Button)(dlg, "btnApply").PerformClick()
        Assert.Equal(12.5, CDbl(pos.Variable(1).Value))
        Assert.True(pos.Variable(1).Lock)
        Assert.Equal({"W/2", "H+1"}, {pos.Variable(2).Expression, pos.Variable(3).Expression})
        Assert.Equal(90.0, CDbl(pos.Variable(7).Value))
    End Sub

    <Fact>
    Public Sub ShapeAlongWire_OkPlacesEquallySpacedCopiesOnTheWire()
        Dim bolt = Doc.AddPart("Bolt")
        Dim wire = Doc.AddElement(Nothing, eZElementType.Z_ELEMENT_WIRE, "Wire")
        wire.Points.AddRange({New Double() {0, 0, 0}, New Double() {100, 0, 0}, New Double() {100, 50, 0}})
        Dim tool As New LorraRia.GARSAVIKPlaceShapeAlongWire()
        tool.StartShapeAlongWireCmd(App, New ItemList({bolt, wire}))           ' what the drop passes: the application and the selection
        Dim dlg = Application.OpenForms.OfType(Of LorraRia.dlgShapeAlongWire)().Single()
        Ctl(Of TextBox)(dlg, "txtNumber").Text = "4"
        Ctl(Of Button)(dlg, "btnOk").PerformClick()
        Dim copies = Doc.Root.Children.Where(Function(c) c.Name = "Bolt" AndAlso c IsNot bolt).ToList()
        Dim at = copies.Select(Function(c) String.Join(";", Enumerable.Range(1, 3).Select(Function(i) Math.Round(CDbl(c.Components(4).Item(1).Variable(i).Value), 6)))).ToArray()
        Assert.Equal({"0;0;0", "50;0;0", "100;0;0", "100;50;0"}, at)
        Assert.DoesNotContain(Doc.Root.Children, Function(c) c.Kind = eZElementType.Z_ELEMENT_ASSEMBLY)   ' "keep in an assembly" was off
    End Sub
End Class
