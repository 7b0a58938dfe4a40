' Stand-in for the CAD host SDK's helper library (ICAOCommon): a 4x4 transform for row vectors
' (p' = p * M, translation in row 3), as the host's matrix data is laid out. Angles are in degrees
' except SetRotationFromPointAxisAndAngle, whose caller passes radians.
Namespace ICAOCommon
    Public Class ICMatrix4d
        Private m(3, 3) As Double

        Public Sub New()
            For i As Integer = 0 To 3 : m(i, i) = 1 : Next
        End Sub

        Default Public Property Value(ByVal row As Integer, ByVal col As Integer) As Double
            Get
                Return m(row, col)
            End Get
            Set(ByVal v As Double)
                m(row, col) = v
            End Set
        End Property

        Public Sub SetMatrix(ByVal values As Double(,))
            For i As Integer = 0 To 3 : For j As Integer = 0 To 3 : m(i, j) = values(i, j) : Next : Next
        End Sub

        Public Sub Copy(ByVal src As ICMatrix4d)
            SetMatrix(src.m)
        End Sub

        Public Sub Zero()
            m = New Double(3, 3) {}
        End Sub

        Public Function IsMatrixEqual(ByVal other As ICMatrix4d) As Boolean
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    If Math.Abs(m(i, j) - other.m(i, j)) > 0.000001 Then Return False
                Next
            Next
            Return True
        End Function

        ''' <summary>Returns Me * other (Me applied first).</summary>
        Public Function MultiplyByMatrix(ByVal other As ICMatrix4d) As ICMatrix4d
            Dim r As New ICMatrix4d
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    r.m(i, j) = m(i, 0) * other.m(0, j) + m(i, 1) * other.m(1, j) + m(i, 2) * other.m(2, j) + m(i, 3) * other.m(3, j)
                Next
            Next
            Return r
        End Function

        Public Sub MultiplySelfByMatrix(ByVal other As ICMatrix4d)
            Copy(MultiplyByMatrix(other))
        End Sub

        ''' <summary>Transforms a point (rotation and translation).</summary>
        Public Function MultiplyByPoint(ByVal p As ICVector4d) As ICVector4d
            Dim r As ICVector4d = MultiplyByVector(p)
            r.SetPosition(r.X + m(3, 0), r.Y + m(3, 1), r.Z + m(3, 2))
            Return r
        End Function

        ''' <summary>Transforms a direction (rotation only).</summary>
        Public Function MultiplyByVector(ByVal v As ICVector4d) As ICVector4d
            Dim r As New ICVector4d
            r.SetPosition(v.X * m(0, 0) + v.Y * m(1, 0) + v.Z * m(2, 0),
                          v.X * m(0, 1) + v.Y * m(1, 1) + v.Z * m(2, 1),
                          v.X * m(0, 2) + v.Y * m(1, 2) + v.Z * m(2, 2))
            Return r
        End Function

        Public Function Determinant() As Double
            Dim d As Double = 0
            For c As Integer = 0 To 3
                d += If(c Mod 2 = 0, 1, -1) * m(0, c) * Minor3(0, c)
            Next
            Return d
        End Function

        Private Function Minor3(ByVal row As Integer, ByVal col As Integer) As Double
            Dim a(2, 2) As Double, r As Integer = 0
            For i As Integer = 0 To 3
                If i = row Then Continue For
                Dim c As Integer = 0
                For j As Integer = 0 To 3
                    If j = col Then Continue For
                    a(r, c) = m(i, j) : c += 1
                Next
                r += 1
            Next
            Return a(0, 0) * (a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)) - a(0, 1) * (a(1, 0) * a(2, 2) - a(1, 2) * a(2, 0)) + a(0, 2) * (a(1, 0) * a(2, 1) - a(1, 1) * a(2, 0))
        End Function

        ''' <summary>Inverts in place (adjugate / determinant); a singular matrix is left as it is.</summary>
        Public Sub Invert()
            Dim d As Double = Determinant()
            If d = 0 Then Return
            Dim r(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    r(j, i) = If((i + j) Mod 2 = 0, 1, -1) * Minor3(i, j) / d
                Next
            Next
            m = r
        End Sub

        ''' <summary>Rotation part for a unit axis and an angle in radians, row-vector form.</summary>
        Private Shared Function RotationMatrix(ByVal ax As Double, ByVal ay As Double, ByVal az As Double, ByVal dRad As Double) As ICMatrix4d
            Dim r As New ICMatrix4d
            Dim l As Double = Math.Sqrt(ax * ax + ay * ay + az * az)
            If l = 0 Then Return r
            ax /= l : ay /= l : az /= l
            Dim c As Double = Math.Cos(dRad), s As Double = Math.Sin(dRad), t As Double = 1 - c
            r.m(0, 0) = t * ax * ax + c : r.m(0, 1) = t * ax * ay + s * az : r.m(0, 2) = t * ax * az - s * ay
            r.m(1, 0) = t * ax * ay - s * az : r.m(1, 1) = t * ay * ay + c : r.m(1, 2) = t * ay * az + s * ax
            r.m(2, 0) = t * ax * az + s * ay : r.m(2, 1) = t * ay * az - s * ax : r.m(2, 2) = t * az * az + c
            Return r
        End Function

        ''' <summary>bMultiply: compose with the current matrix; else replace the rotation part, keeping the translation.</summary>
        Private Sub ApplyRotation(ByVal r As ICMatrix4d, ByVal bMultiply As Boolean)
            If bMultiply Then
                MultiplySelfByMatrix(r)
            Else
                For i As Integer = 0 To 2 : For j As Integer = 0 To 2 : m(i, j) = r.m(i, j) : Next : Next
            End If
        End Sub

        ''' <summary>Rotation about the X (1), Y (2) or Z (3) axis, angle in degrees.</summary>
        Public Sub SetRotation(ByVal iAxis As Integer, ByVal dAngle As Double, ByVal bMultiply As Boolean)
            ApplyRotation(RotationMatrix(If(iAxis = 1, 1, 0), If(iAxis = 2, 1, 0), If(iAxis = 3, 1, 0), dAngle * Math.PI / 180.0), bMultiply)
        End Sub

        Public Sub SetRotationAboutArbitraryAxis(ByVal vAxis As ICVector4d, ByVal dAngle As Double, ByVal bMultiply As Boolean)
            ApplyRotation(RotationMatrix(vAxis.X, vAxis.Y, vAxis.Z, dAngle * Math.PI / 180.0), bMultiply)
        End Sub

        ''' <summary>Rotation about an axis through vPoint, angle in radians.</summary>
        Public Sub SetRotationFromPointAxisAndAngle(ByVal vPoint As ICVector4d, ByVal vAxis As ICVector4d, ByVal dRadians As Double)
            Dim t As New ICMatrix4d
            t.SetTranslation(-vPoint.X, -vPoint.Y, -vPoint.Z, False)
            t.MultiplySelfByMatrix(RotationMatrix(vAxis.X, vAxis.Y, vAxis.Z, dRadians))
            t.m(3, 0) += vPoint.X : t.m(3, 1) += vPoint.Y : t.m(3, 2) += vPoint.Z
            Copy(t)
        End Sub

        ''' <summary>The transform taking point p1 to p2 and turning direction v1 onto v2.</summary>
        Public Sub SetRotationFromPtAndVecToPtAndVec(ByVal p1 As ICVector4d, ByVal v1 As ICVector4d, ByVal p2 As ICVector4d, ByVal v2 As ICVector4d)
            Dim a As New ICVector4d, b As New ICVector4d
            a.Copy(v1) : a.Normalize() : b.Copy(v2) : b.Normalize()
            Dim ax As Double = a.Y * b.Z - a.Z * b.Y, ay As Double = a.Z * b.X - a.X * b.Z, az As Double = a.X * b.Y - a.Y * b.X
            Dim dAng As Double = Math.Atan2(Math.Sqrt(ax * ax + ay * ay + az * az), a.Dot(b))
            If ax = 0 AndAlso ay = 0 AndAlso az = 0 AndAlso dAng > 0 Then
                ' Opposite directions: any axis perpendicular to v1.
                If Math.Abs(a.X) < 0.9 Then ax = 0 : ay = -a.Z : az = a.Y Else ax = a.Z : ay = 0 : az = -a.X
            End If
            Dim t As New ICMatrix4d
            t.SetTranslation(-p1.X, -p1.Y, -p1.Z, False)
            t.MultiplySelfByMatrix(RotationMatrix(ax, ay, az, dAng))
            t.m(3, 0) += p2.X : t.m(3, 1) += p2.Y : t.m(3, 2) += p2.Z
            Copy(t)
        End Sub

        ''' <summary>bMultiply: append the translation; else replace the translation row.</summary>
        Public Sub SetTranslation(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, Optional ByVal bMultiply As Boolean = False)
            If bMultiply Then
                m(3, 0) += dX : m(3, 1) += dY : m(3, 2) += dZ
            Else
                m(3, 0) = dX : m(3, 1) = dY : m(3, 2) = dZ
            End If
        End Sub

        Public Sub GetTranslation(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
            dX = m(3, 0) : dY = m(3, 1) : dZ = m(3, 2)
        End Sub

        ''' <summary>Rotation axis (unit) and angle in degrees; no rotation gives axis Z and angle 0.</summary>
        Public Sub GetAxisAndAngle(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double, ByRef dAngle As Double)
            Dim c As Double = Math.Max(-1.0, Math.Min(1.0, (m(0, 0) + m(1, 1) + m(2, 2) - 1) / 2))
            Dim a As Double = Math.Acos(c)
            If a < 0.000000001 Then
                dX = 0 : dY = 0 : dZ = 1 : dAngle = 0 : Return
            End If
            Dim x As Double = m(1, 2) - m(2, 1), y As Double = m(2, 0) - m(0, 2), z As Double = m(0, 1) - m(1, 0)
            Dim l As Double = Math.Sqrt(x * x + y * y + z * z)
            If l < 0.000001 Then
                ' 180 degrees: the axis comes from the diagonal.
                x = Math.Sqrt(Math.Max(0, (m(0, 0) + 1) / 2)) : y = Math.Sqrt(Math.Max(0, (m(1, 1) + 1) / 2)) : z = Math.Sqrt(Math.Max(0, (m(2, 2) + 1) / 2))
                If x > 0.000001 Then
                    If m(0, 1) < 0 Then y = -y
                    If m(0, 2) < 0 Then z = -z
                ElseIf m(1, 2) < 0 Then
                    z = -z
                End If
                l = Math.Sqrt(x * x + y * y + z * z)
            End If
            dX = x / l : dY = y / l : dZ = z / l : dAngle = a * 180.0 / Math.PI
        End Sub

        Public Sub GetVectorAxisAndAngle(ByRef vAxis As ICVector4d, ByRef dAngle As Double)
            Dim x, y, z As Double
            GetAxisAndAngle(x, y, z, dAngle)
            vAxis = New ICVector4d
            vAxis.SetPosition(x, y, z)
        End Sub
    End Class
End Namespace
