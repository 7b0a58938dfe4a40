' CAD host stand-in: a shape's sizebox reset (the sizebox fitted to the shape's box) and an assembly's mass properties.
Imports interop.ICApiIronCAD

Namespace IronCADStandIn
    Partial Public Class Element
        Implements IZSizeBox, IZAssemblyProperty

        ''' <summary>Fits the sizebox component (type 1) to the shape's box (a part's covers its shapes): length, width, height (1, 2, 3).</summary>
        Public Sub Reset(flag As Boolean) Implements IZSizeBox.Reset
            Dim sb = Components(1).Item(1), b = LocalBox()
            For i = 0 To 2
                sb.Variable(i + 1).Value = b(i + 3) - b(i)
            Next
        End Sub

        ''' <summary>An assembly's mass properties from its global extents (a full box of MassDensity), centre at their centre.</summary>
        Public Sub GetAssemblyMassProperties(density As Double, useLocal As Boolean, accuracy As Double, ByRef volume As Double, ByRef area As Double, ByRef mass As Double, ByRef center As Object) Implements IZAssemblyProperty.GetMassProperties
            Dim b = Extents()
            volume = (b(3) - b(0)) * (b(4) - b(1)) * (b(5) - b(2))
            area = 2 * ((b(3) - b(0)) * (b(4) - b(1)) + (b(4) - b(1)) * (b(5) - b(2)) + (b(3) - b(0)) * (b(5) - b(2)))
            mass = volume * MassDensity
            center = New Double() {(b(0) + b(3)) / 2, (b(1) + b(4)) / 2, (b(2) + b(5)) / 2}
        End Sub
    End Class
End Namespace
