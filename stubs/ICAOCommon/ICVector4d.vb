' Stand-in for the CAD host SDK's helper library (ICAOCommon): a 3D point/direction with the
' vector arithmetic the add-ins call. Angles are in degrees.
Namespace ICAOCommon
    Public Class ICVector4d
        Public Enum ICColinearStatus
            icNotColinear = 0
            icColinearSameDirection = 1
            icColinearOppositeDirection = 2
        End Enum

        Public X As Double, Y As Double, Z As Double

        Public Sub SetPosition(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
            X = dX : Y = dY : Z = dZ
        End Sub

        Public Sub GetPosition(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
            dX = X : dY = Y : dZ = Z
        End Sub

        ''' <summary>Sets the vector from point 1 to point 2 (arguments interleaved per axis).</summary>
        Public Sub SetPositionFromPoints(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal z1 As Double, ByVal z2 As Double)
            SetPosition(x2 - x1, y2 - y1, z2 - z1)
        End Sub

        Public Sub Copy(ByVal v As ICVector4d)
            SetPosition(v.X, v.Y, v.Z)
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public Sub Normalize()
            Dim l As Double = Length
            If l > 0 Then SetPosition(X / l, Y / l, Z / l)
        End Sub

        Public Function Dot(ByVal v As ICVector4d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function

        ''' <summary>Angle to v in degrees (0 to 180).</summary>
        Public Function AngleBetween(ByVal v As ICVector4d) As Double
            Dim l As Double = Length * v.Length
            If l = 0 Then Return 0
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, Dot(v) / l))) * 180.0 / Math.PI
        End Function

        Public Function GetColinearStatus(ByVal v As ICVector4d) As ICColinearStatus
            Dim l As Double = Length * v.Length
            If l = 0 Then Return ICColinearStatus.icNotColinear
            Dim c As Double = Dot(v) / l
            If c > 1 - 0.000001 Then Return ICColinearStatus.icColinearSameDirection
            If c < -1 + 0.000001 Then Return ICColinearStatus.icColinearOppositeDirection
            Return ICColinearStatus.icNotColinear
        End Function

        ''' <summary>Moves the point by dDistance along the direction of vDir.</summary>
        Public Sub MoveAlongVector(ByVal vDir As ICVector4d, ByVal dDistance As Double)
            Dim l As Double = vDir.Length
            If l = 0 Then Return
            SetPosition(X + vDir.X / l * dDistance, Y + vDir.Y / l * dDistance, Z + vDir.Z / l * dDistance)
        End Sub

        ''' <summary>Rotates the point about an axis through the origin, angle in degrees.</summary>
        Public Sub RotateAboutArbitraryAxis(ByVal vAxis As ICVector4d, ByVal dAngle As Double)
            Dim m As New ICMatrix4d
            m.SetRotationAboutArbitraryAxis(vAxis, dAngle, False)
            Copy(m.MultiplyByVector(Me))
        End Sub

        ''' <summary>Rotates about the X (1), Y (2) or Z (3) axis, angle in degrees.</summary>
        Public Sub Rotate(ByVal iAxis As Integer, ByVal dAngle As Double)
            Dim m As New ICMatrix4d
            m.SetRotation(iAxis, dAngle, False)
            Copy(m.MultiplyByVector(Me))
        End Sub
    End Class
End Namespace
