' CAD host stand-in: a wire (element kind Z_ELEMENT_WIRE), a polyline through its Points (x, y, z in mm, in its own
' frame). Its body's edges are the straight segments, listed from the wire's end back to its start, as the callers walk them.
Imports interop.ICApiIronCAD

Namespace IronCADStandIn

    Partial Public Class Element
        Implements IZWire
        Private Function WireBody(flag As Boolean) As IZBody Implements IZWire.GetBody
            Return New Body(Me)
        End Function
        ''' <summary>The wire's length in metres.</summary>
        Private Sub WireLength(ByRef length As Double) Implements IZWire.GetLength
            length = WireEdges().Sum(Function(e) CType(e, WireEdge).Length)
        End Sub
        ''' <summary>A wire's segments as edge curves, the last segment first (none for other elements).</summary>
        Friend Function WireEdges() As List(Of Object)
            Dim r As New List(Of Object)
            If Kind <> eZElementType.Z_ELEMENT_WIRE Then Return r
            For i = Points.Count - 1 To 1 Step -1
                r.Add(New WireEdge(Points(i - 1), Points(i)))
            Next
            Return r
        End Function
    End Class

    ''' <summary>A straight edge from point a to point b (mm): parameter 0 to 1, points, derivatives and lengths in metres.</summary>
    Public Class WireEdge
        Implements IZEdgeCurve
        Private ReadOnly m_a As Double(), m_d As Double()
        Public Sub New(a As Double(), b As Double())
            m_a = {a(0) / 1000, a(1) / 1000, a(2) / 1000}
            m_d = {(b(0) - a(0)) / 1000, (b(1) - a(1)) / 1000, (b(2) - a(2)) / 1000}
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(m_d(0) * m_d(0) + m_d(1) * m_d(1) + m_d(2) * m_d(2))
            End Get
        End Property
        Public Sub Evaluate(t As Double, ByRef point As Object, ByRef firstD As Object, ByRef secondD As Object) Implements IZEdgeCurve.Evaluate
            point = New MathPoint(m_a(0) + t * m_d(0), m_a(1) + t * m_d(1), m_a(2) + t * m_d(2))
            firstD = New MathVector(m_d(0), m_d(1), m_d(2))
            secondD = New MathVector()
        End Sub
        Public Sub GetLength(t0 As Double, t1 As Double, ByRef length As Double) Implements IZEdgeCurve.GetLength
            length = Math.Abs(t1 - t0) * Me.Length
        End Sub
        Public Sub GetParameterRange(ByRef t0 As Double, ByRef t1 As Double) Implements IZEdgeCurve.GetParameterRange
            t0 = 0 : t1 = 1
        End Sub
    End Class

End Namespace
