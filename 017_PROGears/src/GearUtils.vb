''' <summary>
''' Traces a gear outline onto a late-bound path object: either a toothed spur profile between the
''' root and tip diameters or, in fast mode, a plain circle.
''' </summary>
Module GearUtils
    Public Sub CreateSpurProfile(objPathGear As Object, bFastMode As Boolean, iDenti As Integer, dDiamPiede As Double, dDiamTesta As Double)

        Dim Ang As Double
        Dim Ang1 As Double, Xb As Double, Yb As Double, xc As Double, yc As Double

        If Not bFastMode Then
            xc = dDiamPiede / 2
            yc = 0
            objPathGear.SetStartPoint(xc, yc)


            ' Angular pitch per tooth in radians; with 20 teeth it is 18 degrees, about 0.314.
            Ang = (360 / iDenti) * (Math.PI / 180)
            For i = 0 To iDenti - 1
                Ang1 = Ang * i
                ' Each tooth rises to the tip at 0.28 of the pitch, runs along the tip for
                ' pitch/6.5, then falls to the root, which it follows to the next pitch.
                Xb = dDiamTesta / 2 * Math.Cos(Ang1 + (Ang * 0.28))
                Yb = dDiamTesta / 2 * Math.Sin(Ang1 + (Ang * 0.28))
                objPathGear.AddArcTo(Xb, Yb, -0.035)
                Xb = dDiamTesta / 2 * Math.Cos(Ang1 + (Ang * 0.28) + (Ang / 6.5))
                Yb = dDiamTesta / 2 * Math.Sin(Ang1 + (Ang * 0.28) + (Ang / 6.5))
                objPathGear.AddLineTo(Xb, Yb)
                Xb = dDiamPiede / 2 * Math.Cos(Ang1 + (Ang * 0.56) + (Ang / 6.5))
                Yb = dDiamPiede / 2 * Math.Sin(Ang1 + (Ang * 0.56) + (Ang / 6.5))
                objPathGear.AddArcTo(Xb, Yb, -0.035)
                Xb = dDiamPiede / 2 * Math.Cos(Ang1 + Ang)
                Yb = dDiamPiede / 2 * Math.Sin(Ang1 + Ang)
                objPathGear.AddLineTo(Xb, Yb)
            Next i
            ' Returns to the starting root point to close the outline.
            objPathGear.AddLineTo(xc, yc)
        Else
            ' Fast mode skips the teeth and draws only a circle at the tip radius.
            objPathGear.SetStartPoint(0, 0)
            objPathGear.AddEllipse(0, 0, dDiamTesta / 2)
        End If

    End Sub


End Module
