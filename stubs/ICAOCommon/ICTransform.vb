' Stand-in for the CAD host SDK's helper library (ICAOCommon): a position plus an axis/angle
' rotation (degrees) that can be shifted along its own axes.
Namespace ICAOCommon
    Public Class ICTransform
        Private ReadOnly m As New ICMatrix4d

        Public Sub SetPosition(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
            m.SetTranslation(dX, dY, dZ, False)
        End Sub

        Public Sub GetPosition(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
            m.GetTranslation(dX, dY, dZ)
        End Sub

        Public Sub SetRotation(ByVal dAxisX As Double, ByVal dAxisY As Double, ByVal dAxisZ As Double, ByVal dAngle As Double)
            Dim v As New ICVector4d
            v.SetPosition(dAxisX, dAxisY, dAxisZ)
            m.SetRotationAboutArbitraryAxis(v, dAngle, False)
        End Sub

        ''' <summary>Moves the position by (dX, dY, dZ) given along the transform's own rotated axes.</summary>
        Public Sub ShiftLocal(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
            Dim v As New ICVector4d
            v.SetPosition(dX, dY, dZ)
            v = m.MultiplyByVector(v)
            m.SetTranslation(v.X, v.Y, v.Z, True)
        End Sub

        Public Sub InheritTransform(ByVal source As ICTransform)
            m.Copy(source.m)
        End Sub
    End Class
End Namespace
