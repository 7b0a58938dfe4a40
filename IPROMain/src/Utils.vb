''' <summary>Shared helpers the parts call as IPROMain.Utils.</summary>
Public Module Utils

    ''' <summary>A new GUID in upper case, 36 characters.</summary>
    Public Function GenerateUniqueString() As String
        Return System.Guid.NewGuid.ToString().ToUpper()
    End Function

    ''' <summary>Distance between two points that have X and Y (System.Drawing.Point, WW.Math.Point2D).</summary>
    Public Function GetPointDistance(ByVal cP0 As Object, ByVal cP1 As Object) As Double
        Dim dblDelta_X As Double = CDbl(cP0.X) - CDbl(cP1.X)
        Dim dblDelta_Y As Double = CDbl(cP0.Y) - CDbl(cP1.Y)
        Return System.Math.Sqrt((dblDelta_X ^ 2) + (dblDelta_Y ^ 2))
    End Function

    ''' <summary>
    ''' Angle in degrees in [0, 360) of the direction from cP0 to cP1 (points with X and Y),
    ''' counterclockwise from +X.
    ''' Coincident points give 90.
    ''' </summary>
    Public Function GetAngleBetweenTwoPoints(ByVal cP0 As Object, ByVal cP1 As Object) As Double
        Dim dx As Double = CDbl(cP1.X) - CDbl(cP0.X)
        Dim dy As Double = CDbl(cP1.Y) - CDbl(cP0.Y)
        ' A dy of 0 is replaced by a tiny positive value so that Sign(-dy) is never 0.
        If dy = 0 Then dy = 0.0000000000001
        Dim ADegree As Double = CSng((System.Math.Atan(System.Math.Abs(dx) / System.Math.Abs(dy)) * System.Math.Sign(dx) - System.Math.PI / 2) * System.Math.Sign(-dy))
        ADegree = ADegree * (360 / (2 * System.Math.PI))
        If ADegree < 0 Then ADegree = 360 - System.Math.Abs(ADegree)
        If ADegree = 360 Then ADegree = 0
        Return ADegree
    End Function

End Module
