Imports DordaTra

Partial Public Class ShapeUtils

    ''' <summary>
    ''' Makes the destination shape match the source by assigning, one variable at a time, the
    ''' values of two components: first the position component, then the anchor component. Both
    ''' arguments are late-bound Objects, so members are looked up at run time, and a shape lacking
    ''' either component fails there rather than at compile time.
    ''' </summary>
    Private Sub SetEqualPosition(ByVal objSrcShape As Object, ByVal objDestShape As Object)
        Dim objSrcAnchor, objDestAnchor As Object

        ' On both shapes, only the first component of each type (index 1) is read or written; any
        ' further components of the same type are left as they are.
        objSrcAnchor = objSrcShape.Components(EyeShapeComponentTypes.triPosition).Item(1)
        objDestAnchor = objDestShape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        ' The assignments run in sequence, so if one throws, the variables already assigned on the
        ' destination keep their new values.
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triX).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triY).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
        ' The mirror variable is carried over for the position component only; the anchor block
        ' below stops after Z.
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triMirror).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triMirror).Value

        ' The same two locals are reused, now pointing at each shape's first anchor component.
        objSrcAnchor = objSrcShape.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        objDestAnchor = objDestShape.Components(EyeShapeComponentTypes.triAnchor).Item(1)

        ' These are the same rotation and coordinate variables as above, in the same order.
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotX).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotY).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triX).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triX).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triY).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triY).Value
        objDestAnchor.Variable(EyePositionAndAnchorComponentVariables.triZ).Value = objSrcAnchor.Variable(EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub
End Class
