' CAD host stand-in: math points, vectors and 4x4 matrices (row vectors: p' = p * M, translation in Data(12..14)).
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Public Class MathPoint
        Implements ZMathPoint
        Public Property X As Double Implements IZMathPoint.X
        Public Property Y As Double Implements IZMathPoint.Y
        Public Property Z As Double Implements IZMathPoint.Z
        Public Sub New(Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub SetPosition(dX As Double, dY As Double, dZ As Double) Implements IZMathPoint.SetPosition
            X = dX : Y = dY : Z = dZ
        End Sub
        Public Sub TransformBy(m As IZMathMatrix) Implements IZMathPoint.TransformBy
            Dim r = MathMatrix.Apply(m, X, Y, Z, 1) : X = r(0) : Y = r(1) : Z = r(2)
        End Sub
    End Class

    Public Class MathVector
        Implements ZMathVector
        Public Property X As Double Implements IZMathVector.X
        Public Property Y As Double Implements IZMathVector.Y
        Public Property Z As Double Implements IZMathVector.Z
        Public Sub New(Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public ReadOnly Property Length As Double Implements IZMathVector.Length
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function Dot(v As IZMathVector) As Double Implements IZMathVector.Dot
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Sub TransformBy(m As IZMathMatrix) Implements IZMathVector.TransformBy
            Dim r = MathMatrix.Apply(m, X, Y, Z, 0) : X = r(0) : Y = r(1) : Z = r(2)
        End Sub
    End Class

    Public Class MathMatrix
        Implements ZMathMatrix
        Public M(15) As Double
        Public Sub New()
            M(0) = 1 : M(5) = 1 : M(10) = 1 : M(15) = 1
        End Sub
        Public Sub New(values As Object)
            Me.New()
            If values IsNot Nothing Then
                Dim i = 0
                For Each v In CType(values, Array)
                    If i > 15 Then Exit For
                    M(i) = CDbl(v) : i += 1
                Next
            End If
        End Sub
        Public Property Data As Object Implements IZMathMatrix.Data
            Get
                Return M.Clone()
            End Get
            Set(value As Object)
                Dim n As New MathMatrix(value) : M = n.M
            End Set
        End Property
        Friend Shared Function Apply(mm As IZMathMatrix, x As Double, y As Double, z As Double, w As Double) As Double()
            Dim a = CType(mm.Data, Double())
            Dim r(2) As Double
            For c = 0 To 2
                r(c) = x * a(c) + y * a(4 + c) + z * a(8 + c) + w * a(12 + c)
            Next
            Return r
        End Function
        Friend Shared Function Mul(a As Double(), b As Double()) As Double()
            Dim r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    For k = 0 To 3
                        r(i * 4 + j) += a(i * 4 + k) * b(k * 4 + j)
                    Next
                Next
            Next
            Return r
        End Function
        Public ReadOnly Property Mirrored As Boolean Implements IZMathMatrix.Mirrored
            Get
                Dim d = M(0) * (M(5) * M(10) - M(6) * M(9)) - M(1) * (M(4) * M(10) - M(6) * M(8)) + M(2) * (M(4) * M(9) - M(5) * M(8))
                Return d < 0
            End Get
        End Property
        Public Function Copy() As ZMathMatrix Implements IZMathMatrix.Copy
            Return New MathMatrix(M)
        End Function
        Public Sub GetTranslation(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double) Implements IZMathMatrix.GetTranslation
            dX = M(12) : dY = M(13) : dZ = M(14)
        End Sub
        Public Sub Invert() Implements IZMathMatrix.Invert
            Dim a(3, 7) As Double
            For i = 0 To 3
                For j = 0 To 3
                    a(i, j) = M(i * 4 + j)
                Next
                a(i, 4 + i) = 1
            Next
            For c = 0 To 3
                Dim p = c
                For r = c + 1 To 3
                    If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
                Next
                If Math.Abs(a(p, c)) < 1.0E-300 Then Return
                For j = 0 To 7
                    Dim t = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                Next
                Dim d = a(c, c)
                For j = 0 To 7
                    a(c, j) /= d
                Next
                For r = 0 To 3
                    If r <> c Then
                        Dim f = a(r, c)
                        For j = 0 To 7
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            For i = 0 To 3
                For j = 0 To 3
                    M(i * 4 + j) = a(i, 4 + j)
                Next
            Next
        End Sub
        Public Sub MirrorAboutXYPlane() Implements IZMathMatrix.MirrorAboutXYPlane
            Dim mir As New MathMatrix() : mir.M(10) = -1
            M = Mul(M, mir.M)
        End Sub
        Public Sub MultiplyBy(other As IZMathMatrix) Implements IZMathMatrix.MultiplyBy
            M = Mul(M, CType(other.Data, Double()))
        End Sub
        Public Function MultiplyByPoint(p As IZMathPoint) As ZMathPoint Implements IZMathMatrix.MultiplyByPoint
            Dim r = Apply(Me, p.X, p.Y, p.Z, 1)
            Return New MathPoint(r(0), r(1), r(2))
        End Function
    End Class

    Public Class RayTestContext
        Implements ZRayTestContext
        Public Property MaxHitNumber As Integer Implements ZRayTestContext.MaxHitNumber
        Public Property RayDirection As IZMathVector Implements ZRayTestContext.RayDirection
        Public Property RayPoint As IZMathPoint Implements ZRayTestContext.RayPoint
        Public Property RayRadius As Double Implements ZRayTestContext.RayRadius
        Public Property RayTestRequestTypes As Integer Implements ZRayTestContext.RayTestRequestTypes
        Public Property SortResults As Boolean Implements ZRayTestContext.SortResults
    End Class

    ''' <summary>The host's math service (the application is also its IZMathUtility).</summary>
    Friend Module MathService
        Function Arr(v As Object) As Double()
            Dim r(2) As Double, i = 0
            For Each x In CType(v, Array)
                If i > 2 Then Exit For
                r(i) = CDbl(x) : i += 1
            Next
            Return r
        End Function
        Function FrameOf(o As IZMathPoint, x As IZMathVector, z As IZMathVector) As Double()
            Dim xl = x.Length, zl = z.Length
            Dim ax = {x.X / xl, x.Y / xl, x.Z / xl}, az = {z.X / zl, z.Y / zl, z.Z / zl}
            Dim ay = {az(1) * ax(2) - az(2) * ax(1), az(2) * ax(0) - az(0) * ax(2), az(0) * ax(1) - az(1) * ax(0)}
            Return {ax(0), ax(1), ax(2), 0, ay(0), ay(1), ay(2), 0, az(0), az(1), az(2), 0, o.X, o.Y, o.Z, 1}
        End Function
        Function Rotation(angle As Double, p As IZMathPoint, axis As IZMathVector) As MathMatrix
            Dim l = axis.Length, ux = axis.X / l, uy = axis.Y / l, uz = axis.Z / l
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            ' column-vector rotation R; row-vector form stores its transpose
            Dim R = {t * ux * ux + c, t * ux * uy - s * uz, t * ux * uz + s * uy,
                     t * ux * uy + s * uz, t * uy * uy + c, t * uy * uz - s * ux,
                     t * ux * uz - s * uy, t * uy * uz + s * ux, t * uz * uz + c}
            Dim m As New MathMatrix()
            For i = 0 To 2
                For j = 0 To 2
                    m.M(i * 4 + j) = R(j * 3 + i)
                Next
            Next
            Dim px = p.X, py = p.Y, pz = p.Z
            Dim rp = MathMatrix.Apply(m, px, py, pz, 0)
            m.M(12) = px - rp(0) : m.M(13) = py - rp(1) : m.M(14) = pz - rp(2)
            Return m
        End Function
    End Module

End Namespace
