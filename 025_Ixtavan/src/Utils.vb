Imports DordaTra

''' <summary>
''' Shape helpers the ring builders call: the size box and the position and anchor of a shape
''' (the same helpers 017 and 019 hold for their builders).
''' </summary>
Module Utils

    ''' <summary>Writes length, width and height into the shape's first size-box component.</summary>
    Public Sub InitializeSizebox(shape As Object, lung As Double, Width As Double, alt As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        comp.Variable(EyeSizeboxComponentVariables.triLength).Value = lung
        comp.Variable(EyeSizeboxComponentVariables.triWidth).Value = Width
        comp.Variable(EyeSizeboxComponentVariables.triHeight).Value = alt
    End Sub

    ''' <summary>Writes X, Y, Z into the shape's position component.</summary>
    Public Sub SetShapePosition(shape As Object, X As Double, y As Double, z As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

    ''' <summary>Writes X, Y, Z into the shape's anchor component.</summary>
    Public Sub SetShapeAnchorPosition(shape As Object, X As Double, y As Double, z As Double)
        Dim comp As Object = shape.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        comp.Variable(EyePositionAndAnchorComponentVariables.triX).Value = X
        comp.Variable(EyePositionAndAnchorComponentVariables.triY).Value = y
        comp.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = z
    End Sub

End Module
