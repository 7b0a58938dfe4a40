Imports DordaTra

Partial Public Class ShapeUtils

    ''' <summary>
    ''' Copies anchor values from the source shape to the target shape and only reads the source.
    ''' Both arguments are late-bound, so a shape lacking these members fails only when the call
    ''' runs.
    ''' </summary>
    Private Sub SetEqualPosition(ByVal objSrcShape As Object, ByVal objDestShape As Object)
        Dim objSrcAnchor, objDestAnchor As Object

        ' Only the first component (Item(1), one-based) of type 4 is used; other components of
        ' that type are left unchanged.
        objSrcAnchor = objSrcShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)
        objDestAnchor = objDestShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)

        ' Values are written one by one with no rollback, so an error partway leaves the target
        ' partly updated.
        objDestAnchor.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value
        ' Variable 9 is copied only here; the target's type 5 component keeps its own variable 9.
        objDestAnchor.Variable(CType(9, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(9, EyePositionAndAnchorComponentVariables)).Value

        objSrcAnchor = objSrcShape.Components(CType(5, EyeShapeComponentTypes)).Item(1)
        objDestAnchor = objDestShape.Components(CType(5, EyeShapeComponentTypes)).Item(1)

        objDestAnchor.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value
        objDestAnchor.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value = objSrcAnchor.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value
    End Sub
End Class
