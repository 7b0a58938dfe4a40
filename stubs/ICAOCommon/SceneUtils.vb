' Stand-in for the CAD host SDK's helper library (ICAOCommon): scene helpers over the host's shapes
' (late bound): a shape's history (component type 23, which holds its child Shapes), its parent, and
' deleting a shape from its parent's history.
Namespace ICAOCommon
    Public Class SceneUtils
        Public Function GetShapeHistory(ByVal objShape As Object) As Object
            Dim comps As Object = objShape.Components(23)
            If comps.Count = 0 Then Return Nothing
            Return comps.Item(1)
        End Function

        Public Function GetShapeParent(ByVal objShape As Object) As Object
            Return objShape.Parent
        End Function

        Public Sub DeleteShape(ByVal objShape As Object)
            Dim objParent As Object = GetShapeParent(objShape)
            If objParent Is Nothing Then Return
            Dim shapes As Object = GetShapeHistory(objParent).Shapes
            For i As Integer = shapes.Count To 1 Step -1
                If shapes.Item(i) Is objShape Then shapes.Remove(i) : Return
            Next
        End Sub
    End Class

    ''' <summary>The parts create one but call none of its members.</summary>
    Public Class AppUtils
    End Class
End Namespace
