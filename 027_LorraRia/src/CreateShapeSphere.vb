Imports DordaTra

Partial Public Class ShapeUtils

    ''' <summary>Adds a sphere of radius dRadius (system units), centred on the origin of objParent, to objParent's
    ''' history: a half-disc profile turned about the axis. Returns the sphere shape.</summary>
    Private Function CreateShapeSphere(ByVal objParent As Object, ByVal dRadius As Double) As Object
        Dim objHistory As Object = New ICAOCommon.SceneUtils().GetShapeHistory(objParent)
        If objHistory Is Nothing Then objHistory = objParent.Components(EyeShapeComponentTypes.triHistory).Add()
        Dim objSphere As Object = objHistory.Shapes(EyeShapeTypes.triTurnShape).Add()
        objSphere.Name = "Sphere"
        Dim objPath As Object = objSphere.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile.Components.Add(EyeShapeComponentTypes.triPath)
        objPath.SetStartPoint(0, -dRadius)
        objPath.AddArcTo(dRadius, 0)
        objPath.AddArcTo(0, dRadius)
        objPath.AddLineTo(0, -dRadius)
        objSphere.Update()
        Return objSphere
    End Function
End Class
