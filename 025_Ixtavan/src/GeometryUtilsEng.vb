' Builds flat extruded ring-segment solids inside a parent object's first history component, using
' the DordaTra shape API. Each of the three routines follows the same sequence. It adds an extrude
' shape named "Body", sizes and positions it, and sets the sweep's upward extrude distance to the
' thickness. It then draws closed 2D paths into the body's profile and finally calls Update and
' ResetSizeBox. The routines differ only in the outline they compute from the inside and outside
' diameters. Every outline is drawn as mirrored pairs of points, where the first coordinate is
' negated for the second half.
Imports DordaTra

Module GeometryUtilsEng

    ''' <summary>
    ''' Draws a segment bounded by the inside and outside diameters, with a short band extending
    ''' past the inner arc, plus two round holes of dblHoleRadius placed symmetrically.
    ''' </summary>
    Sub CreateExternal(ByVal objParent As Object, ByVal dblInsideDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblThickness As Double, ByVal dblHoleRadius As Double, ByVal iDirection As Integer)
        Diagnostics.Debug.Print("Rings.CreateExternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim dblSmallR As Double
        Dim dblBigR As Double

        Dim dblSx As Double
        Dim dblSy As Double

        Dim dblC1x As Double
        Dim dblC1y As Double
        Dim dblC1r As Double

        Dim dblC2x As Double
        Dim dblC2y As Double
        Dim dblC2r As Double

        Dim dblDatumCircleY As Double

        Dim dblOffsetZ As Double

        Dim objSceneComponent As Object
        Dim objLinePart As Object
        Dim objRadiusPart As Object
        Dim objBody As Object

        Dim objProfilePlane As Object
        Dim objProfile As Object


        ' Any iDirection other than 1 shifts the body down by its thickness, so the upward
        ' extrusion ends at z = 0 instead of starting there.
        If iDirection = 1 Then
            dblOffsetZ = 0
        Else
            dblOffsetZ = -dblThickness
        End If


        ' Only Item(1) of the history components is used; the parent must already have one.
        objSceneComponent = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objBody = objSceneComponent.Shapes(EyeShapeTypes.triExtrudeShape).Add
        objBody.Name = "Body"

        InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)
        SetShapePosition(objBody, 0, 0, dblOffsetZ)
        SetShapeAnchorPosition(objBody, 0, 0, 0)

        ' The sweep and profile components are reused when the shape already has one and added
        ' otherwise, so index 1 is always the one edited.
        If objBody.Components(EyeShapeComponentTypes.triSweep).Count = 0 Then
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Add
        Else
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Item(1)
        End If
        objRadiusPart.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dblThickness

        If objBody.Components(EyeShapeComponentTypes.triProfile).Count = 0 Then
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Add
        Else
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Item(1)
        End If

        objProfile = objProfilePlane.Profile

        ' Example with inside 20 and outside 40: dblSmallR = 5, dblC1y = -2.5, dblBigR = 20,
        ' dblC1x = -sqrt(100 - 1.5625) ≈ -9.92, dblDatumCircleY ≈ -29.92.
        dblSmallR = (dblOutsideDiameter - dblInsideDiameter) / 4
        dblC1y = -(dblSmallR / 2)

        dblBigR = dblOutsideDiameter - dblInsideDiameter

        ' The square roots need inside/2 ≥ |dblC1y|/2 here and outside/2 ≥ |dblC1x| below;
        ' otherwise ^ 0.5 of a negative Double gives NaN.
        dblC1x = -((((dblInsideDiameter / 2) ^ 2) - ((dblC1y / 2) ^ 2)) ^ 0.5)

        dblDatumCircleY = dblC1x - dblBigR

        dblSx = -((((dblOutsideDiameter / 2) ^ 2) - (dblC1x ^ 2)) ^ 0.5)
        dblSy = dblC1x

        ' Hole centres lie midway between dblC1x and dblDatumCircleY; for 20/40 they are (±11.25,
        ' -19.92).
        dblC2x = (dblC1y - (dblOutsideDiameter - dblInsideDiameter)) / 2

        dblC2y = (dblC1x + dblDatumCircleY) / 2

        ' These values are the third argument of the closing and outer AddArcTo calls; for 20/40,
        ' dblC1r = 19.92 / -5 ≈ -3.98 and dblSx ≈ -17.37, giving dblC2r ≈ 29.92 / -34.73 ≈ -0.86.
        ' Outside must exceed inside so that dblC1y and dblSx are nonzero divisors.
        dblC1r = ((dblInsideDiameter / 2) + Math.Abs(dblC1x)) / (2 * dblC1y)
        dblC2r = ((dblOutsideDiameter / 2) + Math.Abs(dblSy)) / (2 * dblSx)


        '--- Line Part ---

        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        ' The outline runs down the left side to the datum level and out by dblBigR. It then arcs
        ' through (dblSx, dblSy) and across to the mirrored point, comes back in and up the right
        ' side, and closes with an arc to the start point.
        objLinePart.SetStartPoint(dblC1y, dblC1x)
        objLinePart.AddLineTo(dblC1y, dblDatumCircleY)
        objLinePart.AddLineTo(dblC1y - dblBigR, dblDatumCircleY)
        ' The fixed -0.18 values shape the two shoulder arcs and do not scale with the diameters.
        objLinePart.AddArcTo(dblSx, dblSy, -0.18)
        objLinePart.AddArcTo(-dblSx, dblSy, -dblC2r)
        objLinePart.AddArcTo(-dblC1y + dblBigR, dblDatumCircleY, -0.18)
        objLinePart.AddLineTo(-dblC1y, dblDatumCircleY)
        objLinePart.AddLineTo(-dblC1y, dblC1x)

        objLinePart.AddArcTo(dblC1y, dblC1x, dblC1r)

        ' ---Hole Profile ---
        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        ' Each hole is a separate path in the same profile, one on each side of the mirror axis.
        objLinePart.SetStartPoint(dblC2x, dblC2y)
        objLinePart.AddEllipse(dblC2x, dblC2y, dblHoleRadius)

        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        objLinePart.SetStartPoint(-dblC2x, dblC2y)
        objLinePart.AddEllipse(-dblC2x, dblC2y, dblHoleRadius)

        ' Update runs only after every path is in the profile, so the body is rebuilt once from
        ' the finished outline.
        objBody.Update()
        objBody.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Draws a wedge of the ring spanning 40 degrees, with four filleted corners and two holes
    ''' placed just inside the inner diameter.
    ''' </summary>
    Sub CreateInternal(ByVal objParent As Object, ByVal dblInsideDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblThickness As Double, ByVal dblHoleRadius As Double, ByVal iDirection As Integer)
        Diagnostics.Debug.Print("Rings.CreateInternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim dblSz As Double

        Dim dblC1x As Double
        Dim dblC1r As Double

        Dim dbC1s As Double
        Dim dbC1e As Double
        Dim dblC1ax As Double
        Dim dblC1ay As Double
        Dim dblC1adx As Double
        Dim dblC1ady As Double

        Dim dblC2x As Double
        Dim dblC2y As Double
        Dim dblC2r As Double

        Dim dblC3x As Double
        Dim dblC3y As Double

        Dim dblOffsetZ As Double

        Dim objSceneComponent As Object
        Dim objLinePart As Object
        Dim objRadiusPart As Object
        Dim objBody As Object

        Dim objProfilePlane As Object
        Dim objProfile As Object


        If iDirection = 1 Then
            dblOffsetZ = 0
        Else
            dblOffsetZ = -dblThickness
        End If


        objSceneComponent = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objBody = objSceneComponent.Shapes(EyeShapeTypes.triExtrudeShape).Add
        objBody.Name = "Body"

        InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)
        SetShapePosition(objBody, 0, 0, dblOffsetZ)
        SetShapeAnchorPosition(objBody, 0, 0, 0)

        If objBody.Components(EyeShapeComponentTypes.triSweep).Count = 0 Then
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Add
        Else
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Item(1)
        End If
        objRadiusPart.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dblThickness

        If objBody.Components(EyeShapeComponentTypes.triProfile).Count = 0 Then
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Add
        Else
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Item(1)
        End If

        objProfile = objProfilePlane.Profile

        ' The angles are stored in degrees and then converted to radians for Math.Sin and
        ' Math.Cos. dbC1s is the full wedge angle, so each edge sits at half of it (20°) from the
        ' axis. dbC1e adds a further 20° for the inner points.
        dbC1s = 40
        dbC1e = 20
        dbC1s = dbC1s * (Math.PI / 180)
        dbC1e = dbC1e * (Math.PI / 180)


        ' dblC1r = dblSz / 2.5 is used only as the fillet radius.
        dblSz = dblOutsideDiameter - dblInsideDiameter

        dblC1r = dblSz / 2.5

        ' The start point lies at radius outside/2 - 1.75*dblSz. When 1.75*dblSz exceeds
        ' outside/2, this radius turns negative and the point lands on the opposite side of the
        ' origin.
        dblC1adx = -((dblOutsideDiameter / 2) - (dblSz * 1.75)) * Math.Sin(dbC1s / 2)
        dblC1ady = -((dblOutsideDiameter / 2) - (dblSz * 1.75)) * Math.Cos(dbC1s / 2)

        dblC1ax = -(dblOutsideDiameter / 2) * Math.Sin(dbC1s / 2)
        dblC1ay = -(dblOutsideDiameter / 2) * Math.Cos(dbC1s / 2)

        ' Example with inside 80 and outside 100: dblSz = 20, the start point is at radius 15 →
        ' (-5.13, -14.10), the outer point is (-17.10, -46.98), and dblC1x ≈ 96.98 / -34.20 ≈
        ' -2.84. The inner points sit at 40° → (∓25.71, -30.64), giving dblC2r ≈ 70.64 / -51.42 ≈
        ' -1.37.
        dblC1x = ((dblOutsideDiameter / 2) + Math.Abs(dblC1ay)) / (2 * dblC1ax)

        dblC2x = -(dblInsideDiameter / 2) * Math.Sin((dbC1s / 2) + dbC1e)
        dblC2y = -(dblInsideDiameter / 2) * Math.Cos((dbC1s / 2) + dbC1e)

        dblC2r = ((dblInsideDiameter / 2) + Math.Abs(dblC2y)) / (2 * dblC2x)


        ' Hole centres are inset by the hole radius from the inner diameter, at 20° + 20°/2.5 =
        ' 28° from the axis.
        dblC3x = -(dblInsideDiameter / 2 - dblHoleRadius) * Math.Sin((dbC1s / 2) + (dbC1e / 2.5))
        dblC3y = -(dblInsideDiameter / 2 - dblHoleRadius) * Math.Cos((dbC1s / 2) + (dbC1e / 2.5))

        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        ' The path is closed by returning to its start with a straight line rather than an arc.
        objLinePart.SetStartPoint(dblC1adx, dblC1ady)
        objLinePart.AddLineTo(dblC1ax, dblC1ay)
        objLinePart.AddArcTo(-dblC1ax, dblC1ay, -dblC1x)
        objLinePart.AddLineTo(-dblC1adx, dblC1ady)
        objLinePart.AddLineTo(-dblC2x, dblC2y)
        objLinePart.AddArcTo(dblC2x, dblC2y, dblC2r)
        objLinePart.AddLineTo(dblC1adx, dblC1ady)

        ' The fillet indices refer to the positions in the path just built. Adding or removing a
        ' segment above would shift which corners they hit.
        objLinePart.AddFilletAt(1, dblC1r)
        objLinePart.AddFilletAt(5, dblC1r)
        objLinePart.AddFilletAt(7, dblC1r)
        objLinePart.AddFilletAt(9, dblC1r)

        ' ---Hole Profile ---
        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        objLinePart.SetStartPoint(dblC3x, dblC3y)
        objLinePart.AddEllipse(dblC3x, dblC3y, dblHoleRadius)
        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        objLinePart.SetStartPoint(-dblC3x, dblC3y)
        objLinePart.AddEllipse(-dblC3x, dblC3y, dblHoleRadius)

        objBody.Update()
        objBody.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' A variant of CreateExternal without separate hole paths. Instead, each side band gets an
    ''' arced step whose depth comes from the hole size. None of the ByRef arguments is assigned
    ''' here, so callers' variables are left unchanged.
    ''' </summary>
    Sub CreateLugExternal(ByRef objParent As Object, ByRef dblInsideDiameter As Double, ByRef dblOutsideDiameter As Double, ByRef dblThickness As Double, ByRef dblHoleRadius As Double, ByVal iDirection As Integer)
        Diagnostics.Debug.Print("Rings.CreateLugExternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim dblBigR As Double

        Dim dblSx As Double
        Dim dblSy As Double

        Dim dblC1x As Double
        Dim dblC1y As Double
        Dim dblC1r As Double

        Dim dblC2x As Double
        Dim dblC2y As Double

        Dim dblDatumCircleY As Double

        Dim dblOffsetZ As Double

        Dim dblHoleOffset As Double

        Dim objSceneComponent As Object
        Dim objLinePart As Object
        Dim objRadiusPart As Object
        Dim objBody As Object

        Dim objProfilePlane As Object
        Dim objProfile As Object


        If iDirection = 1 Then
            dblOffsetZ = 0
        Else
            dblOffsetZ = -dblThickness
        End If


        objSceneComponent = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objBody = objSceneComponent.Shapes(EyeShapeTypes.triExtrudeShape).Add
        objBody.Name = "Body"

        InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)
        SetShapePosition(objBody, 0, 0, dblOffsetZ)
        SetShapeAnchorPosition(objBody, 0, 0, 0)

        If objBody.Components(EyeShapeComponentTypes.triSweep).Count = 0 Then
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Add
        Else
            objRadiusPart = objBody.Components(EyeShapeComponentTypes.triSweep).Item(1)
        End If
        objRadiusPart.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dblThickness

        If objBody.Components(EyeShapeComponentTypes.triProfile).Count = 0 Then
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Add
        Else
            objProfilePlane = objBody.Components(EyeShapeComponentTypes.triProfile).Item(1)
        End If

        objProfile = objProfilePlane.Profile

        dblC1r = (dblOutsideDiameter - dblInsideDiameter) / 4
        dblC1y = -(dblC1r / 2)

        dblBigR = dblOutsideDiameter - dblInsideDiameter

        ' dblHoleOffset is half of what remains of the band width after one hole diameter. For
        ' inside 20, outside 40 and hole radius 3, it is (20 - 6) / 2 = 7; a hole diameter wider
        ' than the band makes it negative.
        dblHoleOffset = (dblBigR - (dblHoleRadius * 2)) / 2

        dblC1x = -((((dblInsideDiameter / 2) ^ 2) - ((dblC1y / 2) ^ 2)) ^ 0.5)

        dblDatumCircleY = dblC1x - dblBigR

        ' The outer arc points use (outside + dblHoleOffset)/2 rather than outside/2. For the
        ' example above this gives sqrt(23.5² - 98.44) ≈ 21.30, so dblSx ≈ -21.30.
        dblSx = -((((((dblOutsideDiameter + dblHoleOffset) / 2) ^ 2) - (dblC1x ^ 2)) ^ 0.5))
        dblSy = dblC1x

        ' Despite their names, these are the arc arguments for the closing and outer arcs, not
        ' hole centres, because this routine draws no hole profiles.
        dblC2x = ((dblInsideDiameter / 2) + Math.Abs(dblC1x)) / (2 * dblC1y)
        dblC2y = ((dblOutsideDiameter / 2) + Math.Abs(dblSy)) / (2 * dblSx)


        objLinePart = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        ' On each side, the edge steps in by dblHoleOffset, arcs with a fixed -0.5, and then
        ' continues to the datum level. For the example these steps fall at -16.92 and -22.92
        ' between -9.92 and -29.92. The lateral reach here is dblBigR/2 instead of dblBigR.
        objLinePart.SetStartPoint(dblC1y, dblC1x)
        objLinePart.AddLineTo(dblC1y, dblC1x - dblHoleOffset)
        objLinePart.AddArcTo(dblC1y, dblDatumCircleY + dblHoleOffset, -0.5)
        objLinePart.AddLineTo(dblC1y, dblDatumCircleY)
        objLinePart.AddLineTo(dblC1y - (dblBigR / 2), dblDatumCircleY)
        objLinePart.AddArcTo(dblSx, dblSy, -0.05)
        objLinePart.AddArcTo(-dblSx, dblSy, -dblC2y)
        objLinePart.AddArcTo(-dblC1y + (dblBigR / 2), dblDatumCircleY, -0.05)
        objLinePart.AddLineTo(-dblC1y, dblDatumCircleY)
        objLinePart.AddLineTo(-dblC1y, dblDatumCircleY + dblHoleOffset)
        objLinePart.AddArcTo(-dblC1y, dblC1x - dblHoleOffset, -0.5)
        objLinePart.AddLineTo(-dblC1y, dblC1x)

        ' Closing the path with this arc back to the start point makes the outline a single closed
        ' loop for the extrusion.
        objLinePart.AddArcTo(dblC1y, dblC1x, dblC2x)

        objBody.Update()
        objBody.ResetSizeBox()

    End Sub

End Module
