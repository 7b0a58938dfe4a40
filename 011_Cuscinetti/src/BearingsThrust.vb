' Builds solid models of thrust bearings from revolved ring profiles and, when full detail is
' requested, a circle of balls or rollers. Each of the four Create routines works in the
' radius–height plane. It draws each ring as a closed path on a new spin shape, rounds corners
' with fillets and updates the shape. It then picks an element count and passes the pitch diameter
' and height offset to CreateThrustBearings. That routine draws one element profile, copies it
' around the pitch circle and calls PositionRoller to turn each roller. Heights run from 0 at the
' bottom face up to the overall height.
Imports ICAOCommon
Imports DordaTra

Module BearingsThrust
    ''' <summary>
    ''' CreateTA and CreateTDA use this. Half of it (0.25) times a ring's radial width gives the
    ''' half-chord of the ball groove at the ring face.
    ''' </summary>
    Private Const SURFACE_INTERSECTION As Double = 0.5

#Region "Shape Routines"

    ''' <summary>
    ''' Single-direction ball thrust bearing: two rings, each with an arc groove cut into its
    ''' ball-side face, and balls centred at half the height.
    ''' </summary>
    Public Sub CreateTA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, ByVal dblTopRingOutsideDiameter As Double, ByVal dblBottomRingInsideDiameter As Double, ByVal dblRadius1 As Double, ByVal dblBallDiameter As Double, ByVal bIsFullDetailed As Boolean, ByVal iShapeType As Integer, ByVal iBallNumber As Integer)

        Dim tSSD As tSpinShapeData
        Dim objPath As Object
        Dim intCount As Long
        Dim dblMeanRadius As Double
        Dim dblRingThickness, dblArcRatio, dblLineLength, dblRingHeight As Double

        ' The radius halfway across the bottom ring; callers pass twice it as a diameter.
        ' Example: inside 20, outside 60 gives 10 + 10 = 20.
        dblMeanRadius = dblBottomRingInsideDiameter / 2 + (dblOutsideDiameter - dblBottomRingInsideDiameter) / 4
        ' Half-chord of each groove at the ring face. With inside 20 and outside 60 it is 40/2 ×
        ' 0.25 = 5. It must not exceed the ball radius, or the square root on the next line yields
        ' NaN.
        dblRingThickness = (dblOutsideDiameter - dblBottomRingInsideDiameter) / 2 * (SURFACE_INTERSECTION / 2)
        ' Groove edges sit where the ball circle, centred at half the height, crosses a chord of
        ' this half-length. Height 20 and ball 16 give 10 − √(64 − 25) ≈ 10 − 6.245 = 3.755.
        dblRingHeight = dblHeight / 2 - ((((dblBallDiameter / 2) ^ 2) - (dblRingThickness ^ 2)) ^ 0.5)

        ' Groove depth below the ring face: 8 − 6.245 ≈ 1.755 in the same example.
        dblLineLength = dblBallDiameter / 2 - (dblHeight / 2 - dblRingHeight)
        ' Depth divided by chord is the ratio handed to AddArcTo: 1.755 / 10 ≈ 0.176. The ball
        ' profile later uses 0.5 for a half circle, which fits this reading.
        dblArcRatio = dblLineLength / (dblRingThickness * 2)

        ' Each AddSpinShape call yields a fresh shape whose path is closed back to its start
        ' before UpdateSpinShape builds it.
        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "BottomRing"
        objPath = tSSD.objPath

        objPath.SetStartPoint((dblBottomRingInsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblRingHeight)
        objPath.AddLineTo(dblMeanRadius + dblRingThickness, dblRingHeight)
        ' The arc runs right to left between the groove edges and dips dblLineLength below the
        ' ring face.
        objPath.AddArcTo(dblMeanRadius - dblRingThickness, dblRingHeight, dblArcRatio)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), dblRingHeight)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), 0)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "TopRing"
        objPath = tSSD.objPath

        ' The top ring mirrors the bottom groove about half the height and spans from the bore to
        ' the top ring's outside diameter.
        objPath.SetStartPoint((dblBoreDiameter / 2), (dblHeight - dblRingHeight))
        objPath.AddLineTo((dblBoreDiameter / 2), dblHeight)
        objPath.AddLineTo((dblTopRingOutsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblTopRingOutsideDiameter / 2), dblHeight - dblRingHeight)
        objPath.AddLineTo(dblMeanRadius + dblRingThickness, dblHeight - dblRingHeight)
        ' With the same right-to-left travel, the negated ratio bends the arc upward into the top
        ' ring.
        objPath.AddArcTo(dblMeanRadius - dblRingThickness, dblHeight - dblRingHeight, -dblArcRatio)
        objPath.AddLineTo((dblBoreDiameter / 2), dblHeight - dblRingHeight)
        objPath.AddFilletAt(2, dblRadius1)
        objPath.AddFilletAt(4, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        If bIsFullDetailed = True Then
            ' A ball number of 4 or more is used as given. Anything smaller, including 0, lets
            ' Utils derive the count from the ball and pitch diameters.
            If (iBallNumber >= 4) Then
                intCount = iBallNumber
            Else
                intCount = Utils.GetBallBearingCount(dblBallDiameter, (dblMeanRadius * 2))
            End If
            ' The bottom offset is the balls' lowest point: 3.755 − 1.755 = 2, which equals half
            ' the height minus the ball radius.
            CreateThrustBearings(Parent, intCount, (dblRingHeight - dblLineLength), dblBallDiameter, (dblMeanRadius * 2), iShapeType)
        End If

        Utils.DestructSpinShapeData(tSSD)

    End Sub

    ''' <summary>
    ''' Spherical roller thrust bearing. The bottom raceway curves from the ring's outer top corner
    ''' to a centre point near the top. The top raceway and the roller dimensions come from chords
    ''' through that point.
    ''' </summary>
    Public Sub CreateTS(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, ByVal dblBottomRingInsideDiameter As Double, ByVal dblTopRingOutsideDiameter As Double, ByVal dblTopRingThickness As Double, ByVal dblBottomRingEdgeOffset As Double, ByVal dblBottomRingThickness As Double, ByVal dblRadius1 As Double, ByVal dblAngularDistance As Double, ByVal bIsFullDetailed As Boolean, ByVal iShapeType As Integer, ByVal iBallNumber As Integer)

        Dim tSSD As tSpinShapeData
        Dim objPath As Object
        Dim intCount As Long
        Dim dblDiameter, dblLength, dblArcRatio As Double
        Dim dblDiff, dblThickness As Double
        Dim dblLineLength As Double
        Dim tPointCenter, tPoint As tPoint
        Dim tPointMirror As tPoint
        Dim tSlopeEquation As tSlopeEquation, tTopLineSlopeEquation As tSlopeEquation, tBottomLineSlopeEquation As tSlopeEquation
        Dim tPointShortestDistance As tPoint

        ' Pythagoras on (edge offset + angular distance) and the bottom inner radius. The result
        ' serves as the diameter for turning the raceway chord into an arc ratio.
        dblDiameter = ((dblBottomRingEdgeOffset + dblAngularDistance) ^ 2 + (dblBottomRingInsideDiameter / 2) ^ 2) ^ 0.5

        tPoint.X = dblOutsideDiameter / 2
        tPoint.Y = dblBottomRingThickness
        tPointCenter.X = dblBottomRingInsideDiameter / 2
        tPointCenter.Y = dblHeight - dblBottomRingEdgeOffset
        ' Chord of the bottom raceway, from the outer top corner to the centre point (inner
        ' radius, height − edge offset).
        dblLength = Utils.GetPointDistance(tPoint, tPointCenter)
        dblArcRatio = Utils.GetEllipticalRatioFromSegmentLength(dblLength, dblDiameter)

        ' Second chord, from just outside the bore on the top ring's lower face to the same centre
        ' point. Its length dblDiff becomes the roller inside diameter.
        tPoint.X = dblBoreDiameter / 2 + dblRadius1
        tPoint.Y = dblHeight - dblTopRingThickness
        tPointCenter.X = dblBottomRingInsideDiameter / 2
        tPointCenter.Y = dblHeight - dblBottomRingEdgeOffset
        dblDiff = Utils.GetPointDistance(tPoint, tPointCenter)
        tTopLineSlopeEquation = Utils.GetLineEquationForTwoPoints(tPoint, tPointCenter)
        ' Point half of dblDiff along that chord. Its X is the pitch radius and its Y is the
        ' rollers' bottom offset.
        tPointShortestDistance = Utils.MovePointAlongLineByDistance(tPoint, tTopLineSlopeEquation, (dblDiff / 2))
        ' Line through that point, derived from the chord's equation. The mirror point and the
        ' roller tilt (π/2 − atan of its slope) both come from it.
        tSlopeEquation = Utils.InverseEquationAboutPoint(tPointShortestDistance, tTopLineSlopeEquation)

        tPoint.X = dblOutsideDiameter / 2 - dblRadius1
        tPoint.Y = dblBottomRingThickness
        ' Reflecting the bottom raceway's start point across that line gives the end of the top
        ' raceway arc. The gap between the two points becomes the roller's outside diameter.
        tPointMirror = Utils.MirrorPointAboutLine(tPoint, tSlopeEquation)
        dblLineLength = Utils.GetPointDistance(tPointMirror, tPoint)

        ' Line through the same start point with the second chord's slope. The top ring's outer
        ' lower corner is read off it.
        tBottomLineSlopeEquation = Utils.GetEquationFromPointAndSlope(tPoint, tTopLineSlopeEquation.M)
        ' The perpendicular distance from the start point to the second chord is used as the
        ' roller height.
        dblThickness = Utils.GetShortestDistanceToPointFromLine(tPoint, tTopLineSlopeEquation)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "BottomRing"
        objPath = tSSD.objPath

        objPath.SetStartPoint((dblBottomRingInsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblBottomRingThickness)
        objPath.AddLineTo((dblOutsideDiameter / 2) - dblRadius1, dblBottomRingThickness)
        objPath.AddArcTo((dblBottomRingInsideDiameter / 2), dblHeight - dblBottomRingEdgeOffset, dblArcRatio)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), 0)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)
        objPath.AddFilletAt(5, dblRadius1 * 0.85)

        Utils.UpdateSpinShape(tSSD)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "TopRing"
        objPath = tSSD.objPath

        objPath.SetStartPoint((dblBoreDiameter / 2), dblHeight - dblTopRingThickness)
        objPath.AddLineTo((dblBoreDiameter / 2) + dblRadius1, dblHeight - dblTopRingThickness)
        ' The top raceway uses the same depth-to-chord ratio as the bottom one.
        objPath.AddArcTo(tPointMirror.X, tPointMirror.Y, dblArcRatio)
        ' Y is the bottom line's M·x + b evaluated at the top ring's outside radius.
        objPath.AddLineTo((dblTopRingOutsideDiameter / 2), tBottomLineSlopeEquation.M * (dblTopRingOutsideDiameter / 2) + tBottomLineSlopeEquation.b)
        objPath.AddLineTo((dblTopRingOutsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblBoreDiameter / 2), dblHeight)
        objPath.AddLineTo((dblBoreDiameter / 2), dblHeight - dblTopRingThickness)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(5, dblRadius1 / 2)
        objPath.AddFilletAt(7, dblRadius1)
        objPath.AddFilletAt(9, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        If bIsFullDetailed = True Then
            If (iBallNumber >= 4) Then
                intCount = iBallNumber
            Else
                ' Without a usable ball number, the roller count comes from the roller inside
                ' diameter and the pitch radius.
                intCount = Utils.GetCylindricalThrustRollerCount(dblDiff, tPointShortestDistance.X)
            End If
            ' The named arguments select the spherical branch, so the ball diameter of 0 is never
            ' used.
            CreateThrustBearings(Parent, intCount, tPointShortestDistance.Y, 0, (tPointShortestDistance.X * 2), iShapeType, _
bIsSphericalRoller:=True, dblSphericalRollerInsideDiameter:=dblDiff, _
dblSphericalRollerOutsideDiameter:=dblLineLength, dblSphericalRollerHeight:=dblThickness, _
dblSphericalRollerEllipticalRatio:=dblArcRatio, dblSphericalRollerRotationAngle:=(Math.PI / 2) - Math.Atan(tSlopeEquation.M))
        End If

        Utils.DestructSpinShapeData(tSSD)

    End Sub

    ''' <summary>
    ''' Cylindrical roller thrust bearing: two flat washers of equal thickness, with rollers in the
    ''' gap between them.
    ''' </summary>
    Public Sub CreateTP(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, ByVal dblTopRingInsideDiameter As Double, ByVal dblBottomRingOutsideDiameter As Double, ByVal dblRingThickness As Double, ByVal dblRadius1 As Double, ByVal bIsFullDetailed As Boolean, ByVal iShapeType As Integer, ByVal iBallNumber As Integer)

        Dim tSSD As tSpinShapeData
        Dim objPath As Object
        Dim intCount As Long
        Dim dblDiameter, dblLength As Double

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "BottomRing"
        objPath = tSSD.objPath

        objPath.SetStartPoint((dblBoreDiameter / 2), 0)
        objPath.AddLineTo((dblBottomRingOutsideDiameter / 2), 0)
        objPath.AddLineTo((dblBottomRingOutsideDiameter / 2), dblRingThickness)
        objPath.AddLineTo((dblBoreDiameter / 2), dblRingThickness)
        objPath.AddLineTo((dblBoreDiameter / 2), 0)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "TopRing"
        objPath = tSSD.objPath

        ' The top washer spans from its own inside diameter to the overall outside diameter. The
        ' bottom washer spans from the bore to its outside diameter.
        objPath.SetStartPoint((dblTopRingInsideDiameter / 2), dblHeight - dblRingThickness)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblHeight - dblRingThickness)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblTopRingInsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblTopRingInsideDiameter / 2), dblHeight - dblRingThickness)
        objPath.AddFilletAt(3, dblRadius1)
        objPath.AddFilletAt(5, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        If bIsFullDetailed = True Then
            ' Roller length is 85% of the bottom washer's radial width. The rest is split equally,
            ' and dblDiameter is the radius where the inner margin ends. Bore 20 and washer
            ' outside 60 give width 20, length 17 and 10 + 1.5 = 11.5, which is doubled when
            ' passed as the pitch diameter.
            dblLength = (((dblBottomRingOutsideDiameter - dblBoreDiameter) / 2) * 0.85)
            dblDiameter = dblBoreDiameter / 2 + (((dblBottomRingOutsideDiameter - dblBoreDiameter) / 2 - dblLength) / 2)
            If (iBallNumber >= 4) Then
                intCount = iBallNumber
            Else
                intCount = Utils.GetCylindricalThrustRollerCount((dblHeight - (2 * dblRingThickness)), dblDiameter)
            End If
            ' The positional True selects the cylindrical branch, and the skipped slot leaves the
            ' spherical flag False. Roller diameter is the gap and roller height is the length.
            ' The offset t + gap/2 is mid-gap: thickness 3 and height 15 give 7.5.
            CreateThrustBearings(Parent, intCount, dblRingThickness + ((dblHeight - (2 * dblRingThickness)) / 2), 0, (dblDiameter * 2), iShapeType, True, , (dblHeight - (2 * dblRingThickness)), dblLength)
        End If

        Utils.DestructSpinShapeData(tSSD)

    End Sub

    ''' <summary>
    ''' Double-direction ball thrust bearing: grooved bottom and top rings, a middle ring grooved on
    ''' both faces, and two ball rows mirrored about half the height.
    ''' </summary>
    Public Sub CreateTDA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, ByVal dblBottomRingInsideDiameter As Double, ByVal dblMiddleRingThickness As Double, ByVal dblRadius1 As Double, ByVal dblRadius3 As Double, ByVal dblBallDiameter As Double, ByVal bIsFullDetailed As Boolean, ByVal iShapeType As Integer, ByVal iBallNumber As Integer)

        Dim tSSD As tSpinShapeData
        Dim objPath As Object
        Dim intCount As Long
        Dim dblPercentageHeight As Double
        Dim dblMeanHeight, dblMeanRingThickness, dblArcRatio, dblLineLength As Double
        Dim dblMeanRadius, dblMeanRingDiff, dblMeanDistance, dblMeanArcRatio As Double
        Dim dblBallOffset As Double

        ' Puts the lower ball centre at the ball radius plus a third of the height left over after
        ' two balls. Height 30 and ball 6 give (3 + 18/3)/30 = 0.3, so the centre sits at 9.
        dblPercentageHeight = (((dblBallDiameter / 2) + ((dblHeight - (dblBallDiameter * 2)) / 3)) / dblHeight)
        dblMeanRingThickness = (dblOutsideDiameter - dblBottomRingInsideDiameter) / 2 * (SURFACE_INTERSECTION / 2)
        ' Same groove rule as CreateTA. Outside 40 and inside 30 give a half-chord of 1.25 and 9 −
        ' √(9 − 1.5625) ≈ 6.273.
        dblMeanHeight = (dblHeight * dblPercentageHeight) - ((((dblBallDiameter / 2) ^ 2) - (dblMeanRingThickness ^ 2)) ^ 0.5)

        ' Groove depth is 3 − 2.727 ≈ 0.273, giving a ratio of 0.273 / 2.5 ≈ 0.109.
        dblLineLength = dblBallDiameter / 2 - ((dblHeight * dblPercentageHeight) - dblMeanHeight)
        dblArcRatio = dblLineLength / (dblMeanRingThickness * 2)

        ' Same value as CreateTA's dblMeanRadius, written as (outside + inside)/4.
        dblMeanRadius = (dblOutsideDiameter + dblBottomRingInsideDiameter) / 4

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "BottomRing"
        objPath = tSSD.objPath

        objPath.SetStartPoint((dblBottomRingInsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), 0)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblMeanHeight)
        objPath.AddLineTo(dblMeanRadius + dblMeanRingThickness, dblMeanHeight)
        objPath.AddArcTo(dblMeanRadius - dblMeanRingThickness, dblMeanHeight, dblArcRatio)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), dblMeanHeight)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), 0)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        ' The ball's lowest point plus its diameter gives the ball top. Subtracting the middle
        ' ring's lower face height gives how deep the ball sinks into that ring. Middle thickness
        ' 10 gives 6 + 6 − 10 = 2.
        dblMeanDistance = dblBallDiameter - dblLineLength + dblMeanHeight - ((dblHeight / 2) - (dblMiddleRingThickness / 2))
        ' Half-chord where the ball circle crosses that face: √(9 − 1) ≈ 2.828, giving a ratio of
        ' 2 / 5.657 ≈ 0.354.
        dblMeanRingDiff = (((dblBallDiameter / 2) ^ 2) - ((dblBallDiameter / 2 - dblMeanDistance) ^ 2)) ^ 0.5
        dblMeanArcRatio = dblMeanDistance / (dblMeanRingDiff * 2)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "MiddleRing"
        objPath = tSSD.objPath

        ' The lower face is drawn left to right and the upper face right to left with the same
        ' positive ratio, so each groove bends into the ring.
        objPath.SetStartPoint((dblBoreDiameter / 2), (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblMeanRadius - dblMeanRingDiff, (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddArcTo(dblMeanRadius + dblMeanRingDiff, (dblHeight / 2) - (dblMiddleRingThickness / 2), dblMeanArcRatio)
        objPath.AddLineTo((dblOutsideDiameter / 2), (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddLineTo((dblOutsideDiameter / 2), (dblHeight / 2) + (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblMeanRadius + dblMeanRingDiff, (dblHeight / 2) + (dblMiddleRingThickness / 2))
        objPath.AddArcTo(dblMeanRadius - dblMeanRingDiff, (dblHeight / 2) + (dblMiddleRingThickness / 2), dblMeanArcRatio)
        objPath.AddLineTo((dblBoreDiameter / 2), (dblHeight / 2) + (dblMiddleRingThickness / 2))
        objPath.AddLineTo((dblBoreDiameter / 2), (dblHeight / 2) - (dblMiddleRingThickness / 2))

        objPath.AddFilletAt(1, dblRadius3)
        objPath.AddFilletAt(9, dblRadius3)

        Utils.UpdateSpinShape(tSSD)

        tSSD = Utils.AddSpinShape(Parent)
        tSSD.cPart.Shape.Name = "TopRing"
        objPath = tSSD.objPath

        ' Drawn left to right with the positive ratio, this groove bends up into the top ring,
        ' mirroring the bottom ring.
        objPath.SetStartPoint((dblBottomRingInsideDiameter / 2), dblHeight - dblMeanHeight)
        objPath.AddLineTo(dblMeanRadius - dblMeanRingThickness, dblHeight - dblMeanHeight)
        objPath.AddArcTo(dblMeanRadius + dblMeanRingThickness, dblHeight - dblMeanHeight, dblArcRatio)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblHeight - dblMeanHeight)
        objPath.AddLineTo((dblOutsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), dblHeight)
        objPath.AddLineTo((dblBottomRingInsideDiameter / 2), dblHeight - dblMeanHeight)
        objPath.AddFilletAt(5, dblRadius1)
        objPath.AddFilletAt(7, dblRadius1)

        Utils.UpdateSpinShape(tSSD)

        If bIsFullDetailed = True Then
            dblBallOffset = dblMeanHeight - dblLineLength
            If (iBallNumber >= 4) Then
                intCount = iBallNumber
            Else
                intCount = Utils.GetBallBearingCount(dblBallDiameter, (dblMeanRadius * 2))
            End If
            CreateThrustBearings(Parent, intCount, dblBallOffset, dblBallDiameter, (dblMeanRadius * 2), iShapeType)
            ' The second row mirrors the first about half the height: 30 − 6 − 6 = 18, so these
            ' balls span 18–24 against 6–12 for the lower row.
            CreateThrustBearings(Parent, intCount, (dblHeight) - (dblBallOffset) - dblBallDiameter, dblBallDiameter, (dblMeanRadius * 2), iShapeType)
        End If

        Utils.DestructSpinShapeData(tSSD)

    End Sub

#End Region

    ''' <summary>
    ''' Builds the ring of rolling elements. A container named Rollers holds compound copies, each
    ''' lifted by dblBottomOffset and holding one revolved profile. The profile is a cylinder, a
    ''' spherical roller or a ball, checked in that order. dblBearingDiameter is the pitch diameter.
    ''' </summary>
    Public Sub CreateThrustBearings(ByVal objParent As Object, ByVal lngNumber As Long, ByVal dblBottomOffset As Double, ByVal dblBallDiameter As Double, ByVal dblBearingDiameter As Double, ByVal iShapeType As Integer, Optional ByVal bIsCylindricalRoller As Boolean = False, Optional ByVal bIsSphericalRoller As Boolean = False, Optional ByVal dblCylindricalRollerDiameter As Double = 0, Optional ByVal dblCylindricalRollerHeight As Double = 0, Optional ByVal dblSphericalRollerInsideDiameter As Double = 0, Optional ByVal dblSphericalRollerOutsideDiameter As Double = 0, Optional ByVal dblSphericalRollerHeight As Double = 0, Optional ByVal dblSphericalRollerEllipticalRatio As Double = 0, Optional ByVal dblSphericalRollerRotationAngle As Double = 0)

        Dim objProfile As Object
        Dim objShapeHistory As Object
        Dim icsBearing As ICAOCommon.ICShape
        Dim icsSingleBearing As ICAOCommon.ICShape
        Dim icsBearingOnRing As ICAOCommon.ICShape
        Dim icpBearing As ICAOCommon.ICPosition
        Dim dblRollerOffset As Double
        Dim dblRadians As Double
        Dim i As Long
        Dim dblX, dblY As Double
        Dim objBearing As Object
        Dim objComponent As Object

        ' Balls are drawn 5% under their nominal size; roller sizes are used as given.
        dblBallDiameter = dblBallDiameter * 0.95

        '----- Position the single bearing on its diameter circle
        objShapeHistory = Utils.GetShapeHistory(objParent)

        ' Shape type 0 makes the container a compound; any other value makes it a group.
        If iShapeType = 0 Then
            objBearing = objShapeHistory.Shapes.Add(EyeShapeTypes.triCompoundShape)
        Else
            objBearing = objShapeHistory.Shapes.Add(EyeShapeTypes.triGroupShape)
        End If

        icpBearing = New ICAOCommon.ICPosition
        icpBearing.Shape = objBearing
        icpBearing.Zero(3)
        icpBearing.SetShapePosition()
        Utils.TurnOffSizeboxHandles(objBearing)
        objBearing.Name = "Rollers"
        ' From here on, new shapes go inside the container rather than the parent.
        objShapeHistory = Utils.GetShapeHistory(objBearing)

        icsBearing = New ICAOCommon.ICShape
        icsBearing.Shape = objShapeHistory.Shapes.Add(EyeShapeTypes.triCompoundShape)

        icpBearing = icsBearing.Position
        icpBearing.Zero(3)
        ' The lift is set on the outer compound, so copies of it carry the height, while the
        ' turned profile inside stays at zero.
        icpBearing.PosZ = icpBearing.PosZ + dblBottomOffset
        icpBearing.SetShapePosition()
        icsSingleBearing = New ICAOCommon.ICShape
        objShapeHistory = icsBearing.History
        icsSingleBearing.Shape = objShapeHistory.Shapes.Add(EyeShapeTypes.triTurnShape)
        icpBearing = icsSingleBearing.Position
        icpBearing.Zero(3)
        icpBearing.SetShapePosition()

        objComponent = icsSingleBearing.Component(EyeShapeComponentTypes.triProfile, True)
        objProfile = objComponent.Profile
        objComponent = objProfile.Components.Add(EyeShapeComponentTypes.triPath)
        If bIsCylindricalRoller Then
            objComponent.SetStartPoint(0, 0)
            objComponent.AddLineTo(dblCylindricalRollerDiameter / 2, 0)
            objComponent.AddLineTo(dblCylindricalRollerDiameter / 2, dblCylindricalRollerHeight)
            objComponent.AddLineTo(0, dblCylindricalRollerHeight)
            objComponent.AddLineTo(0, 0)
        ElseIf bIsSphericalRoller Then
            ' The spherical roller runs from its inside diameter at the base, along a curved side,
            ' out to its outside diameter at the roller height.
            objComponent.SetStartPoint(0, 0)
            objComponent.AddLineTo(dblSphericalRollerInsideDiameter / 2, 0)
            objComponent.AddArcTo(dblSphericalRollerOutsideDiameter / 2, dblSphericalRollerHeight, -dblSphericalRollerEllipticalRatio)
            objComponent.AddLineTo(0, dblSphericalRollerHeight)
            objComponent.AddLineTo(0, 0)
        Else
            objComponent.SetStartPoint(0, 0)
            ' A ratio-0.5 arc from 0 to the ball diameter on the axis is a half circle, which
            ' revolves into a sphere resting on z = 0.
            objComponent.AddArcTo(0, dblBallDiameter, 0.5)
            objComponent.AddLineTo(0, 0)
        End If

        Call icsSingleBearing.Shape.Update()
        Call icsSingleBearing.Shape.ResetSizeBox()

        ' Angular step between elements: 8 elements give π/4. A count of 0 gives infinity here,
        ' and the loop then does not run.
        dblRollerOffset = ((2 * Math.PI) / lngNumber)

        ' Copies fill slots 1 to n − 1, each offset from the original's unmoved position. The
        ' original takes slot 0 after the loop.
        For i = 1 To lngNumber - 1
            Debug.Print("Single Row " & CStr(i) & " of " & CStr(lngNumber))
            dblRadians = i * dblRollerOffset
            dblX = Math.Cos(dblRadians) * (dblBearingDiameter / 2)
            ' With 8 elements, copy 2 lands at 90°: X = 0 and Y = the pitch radius.
            dblY = Math.Sin(dblRadians) * (dblBearingDiameter / 2)

            icsBearingOnRing = New ICAOCommon.ICShape()
            icsBearingOnRing.Shape = icsBearing.Shape.Copy(True)
            icpBearing = New ICAOCommon.ICPosition
            icpBearing = icsBearingOnRing.Position
            icpBearing.PosX = icpBearing.PosX + dblX
            icpBearing.PosY = icpBearing.PosY + dblY
            icpBearing.SetShapePosition()

            ' Balls need no turning; rollers are turned to match the angle of their slot.
            If bIsCylindricalRoller Then
                Call PositionRoller(icpBearing.Shape, dblRadians)
            ElseIf bIsSphericalRoller Then
                Call PositionRoller(icpBearing.Shape, dblRadians, True, dblSphericalRollerRotationAngle)
            End If
        Next

        icpBearing = New ICAOCommon.ICPosition
        icpBearing = icsBearing.Position
        ' The original moves last, onto the +X axis at angle 0.
        icpBearing.PosX = icpBearing.PosX + (dblBearingDiameter / 2)
        icpBearing.SetShapePosition()

        If bIsCylindricalRoller Then
            Call PositionRoller(icpBearing.Shape, 0)
        ElseIf bIsSphericalRoller Then
            Call PositionRoller(icpBearing.Shape, 0, True, dblSphericalRollerRotationAngle)
        End If

        icsBearing = Nothing
        icpBearing = Nothing
        icsSingleBearing = Nothing
        icsBearingOnRing = Nothing

    End Sub

    ''' <summary>
    ''' Turns a roller about Z to its slot angle, then about Y: a quarter turn for cylindrical
    ''' rollers, or the given tilt for spherical ones.
    ''' </summary>
    Private Sub PositionRoller(ByVal Shape As Object, ByVal RadianAngle As Double, Optional ByVal bAngleSpecified As Boolean = False, Optional ByVal dblRotationAngle As Double = 0)
        Shape.Rotate(EyePositionAndAnchorComponentVariables.triZ, RadianAngle)
        If bAngleSpecified Then
            Shape.Rotate(EyePositionAndAnchorComponentVariables.triY, dblRotationAngle)
        Else
            Shape.Rotate(EyePositionAndAnchorComponentVariables.triY, (Math.PI / 2))
        End If
    End Sub

End Module
