Imports ICAOCommon.ICAOLib
Imports DordaTra
Imports GARSAVIKMain.Utils
''' <summary>
''' Ring profiles are drawn in a plane where X is a radius (every diameter is halved) and Y runs
''' from 0 to dblThickness. Each path ends on its start point so the spin shape is closed. Where an
''' arc ratio is built inline, it is groove depth over chord length.
''' </summary>
Module BearingsBall
#Region "Create Ball bearings family"
    ''' <summary>
    ''' Generate Ball bearings with 1 row of balls and outer sealing (suffix CC)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    Public Sub CreateBC(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer,
                         ByVal iBallNumber As Integer)

        ' geometric data for sketch profile
        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        ' The pitch diameter just computed lies midway between the two ring faces: 30 and 40 give
        ' 35. It sets both the ball count and where the ball centres go.
        Dim dblBottomOffset As Double = GetBallBearingBottomOffset(dblBallDiameter, dblBearingDiameter,
                                                                     dblInsideRingOuterDiameter, dblThickness, False)

        Dim dblObr As Double = GetBallBearingIntersection(dblBallDiameter, dblBearingDiameter,
                                                           dblInsideRingOuterDiameter)

        'Ball number
        Dim nN As Long
        Dim objPath, objInsideSpinShape, objOutsideSpinShape As Object

        'create the spin shape
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)

        'add the profile names
        tSpinData.cPart.Shape.Name = "Inside Ring"
        ' Despite its name, objOutsideSpinShape here holds the path of the inside ring. The same
        ' variable is reused for every profile in this module.
        objOutsideSpinShape = tSpinData.objPath
        objInsideSpinShape = tSpinData.cPart.Shape

        ' add profile
        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness - dblBottomOffset)
        ' The groove arc spans from dblThickness - dblBottomOffset down to dblBottomOffset, a
        ' chord of dblThickness - 2 * dblBottomOffset. With thickness 10 and offset 2 the chord is
        ' 6, so a depth of 1.5 gives 0.25. The negative sign bends it opposite to the outer ring's
        ' arc, which runs the same direction with a positive ratio.
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblBottomOffset, -(dblObr / (dblThickness - (dblBottomOffset * 2))))
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        ' Fillet indices count the path's vertices in the order they were added. Inserting or
        ' removing a segment above moves the rounding to other corners.
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(3, dblBlendRadius)

        ' This must run before tSpinData is replaced by the next AddSpinShape call.
        UpdateSpinShape(tSpinData)

        'create the spin shape
        tSpinData = AddSpinShape(Parent)
        tSpinData.cPart.Shape.Name = "Outside Ring"
        objOutsideSpinShape = tSpinData.objPath
        objPath = tSpinData.cPart.Shape

        ' add profile
        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness - dblBottomOffset)
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, dblBottomOffset, (dblObr / (dblThickness - (dblBottomOffset * 2))))
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(2, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(4, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        'create the balls
        If bisFullDetailed = True Then
            ' Any value below 4, including zero or a negative, falls back to the computed count.
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            CreateBallBearings(Parent, nN, dblBallDiameter, dblBearingDiameter, dblThickness, iParentType, False)
        End If


        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub

    ''' <summary>
    ''' Generate Ball bearings with one row of balls and one plastic or rubber sealing (suffix RS)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="dblBlendRadius2">Special angular cut fillet radius</param>
    ''' <param name="dblAngularDimension">Angular contact</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    Public Sub CreateBA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal dblBlendRadius2 As Double, ByVal dblAngularDimension As Double, ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        ' geometric data for sketch profile
        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        Dim dblBottomOffset As Double = GetBallBearingBottomOffset(dblBallDiameter, dblBearingDiameter,
                                                                     dblInsideRingOuterDiameter, dblThickness, False)

        Dim dblObr As Double = GetBallBearingIntersection(dblBallDiameter, dblBearingDiameter,
                                                           dblInsideRingOuterDiameter)
        ' The groove here is a quarter arc from the ring edge at dblBottomOffset to the groove
        ' bottom at half the thickness. Its rise is therefore dblThickness / 2 - dblBottomOffset
        ' rather than a full chord.
        Dim dblArcRatio As Double = GetEllipticalRatio(dblObr, dblThickness / 2 - dblBottomOffset)

        Dim nN As Long
        Dim objOutsideSpinShape As Object

        'create the spin shape
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath


        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblBottomOffset)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2 - dblObr, dblThickness / 2,
                                     dblArcRatio)
        ' Above mid-thickness the inner ring stays cut back to the groove bottom, leaving a
        ' shoulder on the lower half only.
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2 - dblObr, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(7, dblBlendRadius)
        UpdateSpinShape(tSpinData)
        'create the spin shapes
        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath
        ' The outer ring is the mirror: relieved to the groove bottom below mid-thickness and
        ' shouldered above, so the two rings hold the balls from opposite sides. This start point
        ' equals the end of the path, which closes it.
        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2 + dblObr, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness - dblBottomOffset)
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2 + dblObr, dblThickness / 2,
                                     dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2 + dblObr, 0)
        ' Only this one corner uses the second fillet radius.
        objOutsideSpinShape.AddFilletAt(2, dblBlendRadius2)
        objOutsideSpinShape.AddFilletAt(4, dblBlendRadius)

        UpdateSpinShape(tSpinData)

        If bisFullDetailed Then
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            CreateBallBearings(Parent, nN, dblBallDiameter, dblBearingDiameter, dblThickness, iParentType, False)
        End If


        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub

    ''' <summary>
    ''' Generate Ball bearings with one row of balls and one metal sealing (suffix ZZ)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="dblAngularDimension">Angular contact</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    Public Sub CreateBZ(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal dblAngularDimension As Double, ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        ' geometric data for sketch profile
        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        Dim dblBottomOffset As Double = GetBallBearingBottomOffset(dblBallDiameter, dblBearingDiameter,
                                                                     dblInsideRingOuterDiameter, dblThickness, False)

        Dim dblObr As Double = GetBallBearingIntersection(dblBallDiameter, dblBearingDiameter,
                                                           dblInsideRingOuterDiameter)
        Dim dblArcRatio As Double = GetEllipticalRatio(dblObr, dblThickness / 2 - dblBottomOffset)
        Dim Base As ICAOCommon.ICPosition
        Dim nN As Long
        Dim objOutsideSpinShape As Object

        'create the spin shape
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath


        ' The inner ring is built as two solids split at half the thickness. This lower half ends
        ' in a flat face at dblThickness / 2, where the next path starts.
        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblBottomOffset)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2 - dblObr, dblThickness / 2, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness / 2)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(6, dblBlendRadius / 2)
        UpdateSpinShape(tSpinData)

        'create the spin shapes

        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        ' This is the upper half of the inner ring, mirroring the lower one about dblThickness / 2
        ' with the same quarter-arc ratio.
        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, dblThickness / 2)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2 - dblObr, dblThickness / 2)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblThickness - dblBottomOffset, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness / 2)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius / 2)
        objOutsideSpinShape.AddFilletAt(6, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        'create the spin shapes
        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness - dblBottomOffset)
        ' The outer ring keeps one symmetric groove spanning both halves. Its ratio therefore uses
        ' the full chord dblThickness - 2 * dblBottomOffset instead of dblArcRatio.
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, dblBottomOffset,
                                     dblObr / (dblThickness - (2 * dblBottomOffset)))
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(2, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(4, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        'create the balls
        If bisFullDetailed = True Then
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            CreateBallBearings(Parent, nN, dblBallDiameter, dblBearingDiameter, dblThickness, iParentType, False)
        End If
        Base = Nothing

        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub


    ''' <summary>
    ''' Generate Ball bearings with two rows of balls and two metal sealing (suffix 2Z)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    Public Sub CreateBK(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        ' geometric data for sketch profile
        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        Dim dblBottomOffset As Double = GetBallBearingBottomOffset(dblBallDiameter, dblBearingDiameter,
                                                                     dblInsideRingOuterDiameter, dblThickness, True)

        Dim dblObr As Double = GetBallBearingIntersection(dblBallDiameter, dblBearingDiameter,
                                                           dblInsideRingOuterDiameter)
        ' Each of the two grooves runs from dblBottomOffset to dblThickness / 2 - dblBottomOffset
        ' / 2, a chord of dblThickness / 2 - 1.5 * dblBottomOffset. Lands of dblBottomOffset at
        ' both ends and between the grooves make the heights add up: 3 * offset + 2 * chord =
        ' dblThickness. With thickness 20 and offset 2 the chord is 7.
        Dim dblArcRatio As Double = dblObr / ((dblThickness / 2) - (1.5 * dblBottomOffset))

        Dim nN As Long
        Dim objOutsideSpinShape As Object

        'create the spin shape
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblBottomOffset)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblThickness / 2 - (dblBottomOffset / 2),
                                     dblArcRatio)
        ' A straight land of width dblBottomOffset, centred on dblThickness / 2, separates the two
        ' grooves.
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness / 2 + (dblBottomOffset / 2))
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblThickness - dblBottomOffset, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(9, dblBlendRadius)
        UpdateSpinShape(tSpinData)


        'create the spin shapes
        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness - dblBottomOffset)
        ' The outer ring is traced top to bottom while the inner ring goes bottom to top. That is
        ' why the same positive ratio curves the two grooves to opposite sides.
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, dblThickness / 2 + (dblBottomOffset / 2),
                                     dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness / 2 - (dblBottomOffset / 2))
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, dblBottomOffset, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(2, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(4, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        'create the balls
        If bisFullDetailed = True Then
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            ' The offset leaves three equal gaps below, between and above the two rows: thickness
            ' 20 and balls of 6 give (20 - 12) / 3 ≈ 2.667. The rows are not staggered.
            CreateBallBearings(Parent, nN, dblBallDiameter, dblBearingDiameter, dblThickness, iParentType, True,
                               (dblThickness - (dblBallDiameter * 2)) / 3, False)
        End If

        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub
    ''' <summary>
    ''' Generate Ball bearings with each outer ring with one flange and one row of balls for each ring
    ''' when it's all center supported for internal and external part (suffix ZC and ZI)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="dblAngularDimension">Angular contact</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    ''' <remarks>
    ''' Each row of balls is independently supported by its ring
    ''' </remarks>
    Public Sub CreateBG(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal dblAngularDimension As Double,
                         ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        ' geometric data for sketch profile
        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2

        ' dblOutsideRingInnerDiameter / 2 - dblBallDiameter is the inner edge of a ball touching
        ' the outer ring, and dblObr is how far the inner ring reaches past it. Inner ring 32,
        ' outer ring 42 and ball 6 give 16 - 15 = 1.
        Dim dblObr As Double = dblInsideRingOuterDiameter / 2 - (dblOutsideRingInnerDiameter / 2 - dblBallDiameter)
        ' This is the half-width of the opening that a circle of the ball's radius leaves at depth
        ' dblObr: ball 6 and depth 1 give sqrt(9 - 4) ≈ 2.236. It needs 0 <= dblObr <=
        ' dblBallDiameter; outside that range the root of a negative number returns NaN.
        Dim dblBottomRadius As Double = Math.Pow((dblBallDiameter / 2) ^ 2 - (dblBallDiameter / 2 - dblObr) ^ 2, 0.5)
        ' Three equal lands plus two grooves of width 2 * dblBottomRadius fill the thickness. A
        ' thickness of 20 with radius 2.236 leaves (20 - 8.944) / 3 ≈ 3.685 per land.
        Dim dblBottomDiameter As Double = (dblThickness - (dblBottomRadius * 4)) / 3

        Dim nN As Long

        Dim objOutsideSpinShape As Object


        'create the spin shape
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath


        Dim dblArcRatio As Double = GetEllipticalRatio(dblObr, dblBottomRadius)

        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblBottomDiameter)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2 - dblObr, dblBottomDiameter + dblBottomRadius, dblArcRatio)
        ' Between its end lands the inner ring is stepped down to dblInsideRingOuterDiameter / 2 -
        ' dblObr, which equals the inner edge of the balls.
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2 - dblObr, dblThickness - (dblBottomDiameter + dblBottomRadius))
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblThickness - dblBottomDiameter, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(9, dblBlendRadius)
        UpdateSpinShape(tSpinData)


        'create the spin shapes
        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        ' The outer ring carries a central rib dblBottomDiameter high that reaches in by dblObr,
        ' with a half-groove above and below it.
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness / 2 + dblBottomDiameter / 2 + dblBottomRadius)
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2 - dblObr, dblThickness / 2 + dblBottomDiameter / 2, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2 - dblObr, dblThickness / 2 - dblBottomDiameter / 2)
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, dblThickness / 2 - dblBottomDiameter / 2 - dblBottomRadius, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, 0)

        UpdateSpinShape(tSpinData)

        'create the balls
        If bisFullDetailed = True Then
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            ' Here the ball circle is dblOutsideRingInnerDiameter - dblBallDiameter, which puts
            ' the balls against the outer ring bore: 42 and 6 give 36. dblBearingDiameter only
            ' feeds the count.
            CreateBallBearings(Parent, nN, dblBallDiameter, dblOutsideRingInnerDiameter - dblBallDiameter, dblThickness,
                               iParentType, True, (dblThickness - (dblBallDiameter * 2)) / 3, False)
        End If

        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub


    ''' <summary>
    ''' Generate Ball bearings with each inner ring with one flange and one row of balls for each ring
    ''' when it's all center supported for internal and external part (suffix ZG and ZE)
    ''' </summary>
    ''' <param name="Parent">Father shape</param>
    ''' <param name="dblBoreDiameter">Internal diameter</param>
    ''' <param name="dblOutsideDiameter">Outside diameter</param>
    ''' <param name="dblThickness">Thickness</param>
    ''' <param name="dblInsideRingOuterDiameter">Ball inner ring outside diameter</param>
    ''' <param name="dblOutsideRingInnerDiameter">Ball outer ring inside diameter</param>
    ''' <param name="dblBlendRadius">Fillet radius</param>
    ''' <param name="dblBallDiameter">Ball diameter</param>
    ''' <param name="bisFullDetailed">Full Detailed or simplified shape</param>
    ''' <param name="iParentType">0 Shape is a core</param>
    ''' <param name="iBallNumber">Ball number (computed when lower than 4)</param>
    ''' <remarks>
    ''' Rings interact each other with one tilted row of balls for two rings
    ''' </remarks>
    Public Sub CreateBS(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double,
                         ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double,
                         ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double,
                         ByVal dblBallDiameter As Double, ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer,
                         ByVal iBallNumber As Integer)

        Dim dblBearingDiameter As Double = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2

        ' This is half the height over which a ball centred on the pitch circle crosses the inner
        ' ring's outer cylinder. Pitch 35 and inner ring 30 put that cylinder 2.5 from the centre,
        ' so a ball of 6 gives sqrt(9 - 6.25) ≈ 1.658.
        Dim dblArcOffset As Double = Math.Pow(((dblBallDiameter / 2) ^ 2) -
                                              ((dblBearingDiameter / 2 - dblInsideRingOuterDiameter / 2) ^ 2),
                                              0.5)
        ' The rows are placed with no offset, so the lower ball centre sits at about half a ball
        ' diameter. Its crossing therefore starts at dblBallDiameter / 2 - dblArcOffset (here 3 -
        ' 1.658 = 1.342), which is where the groove begins.
        Dim dblFlangeThickness As Double = (dblBallDiameter / 2) - dblArcOffset
        Dim dblBordoEsternoAnelloEsterno As Double
        Dim dblObr As Double = GetBallBearingIntersection(dblBallDiameter, dblBearingDiameter,
                                                           dblInsideRingOuterDiameter)
        Dim nN As Long

        Dim objOutsideSpinShape As Object

        'create the spin shape versus the inside ring
        Dim tSpinData As tSpinShapeData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        Dim dblArcRatio As Double = dblObr / (2 * dblArcOffset)

        objOutsideSpinShape.SetStartPoint(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblFlangeThickness)
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblFlangeThickness + 2 * dblArcOffset, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness - (dblFlangeThickness + 2 * dblArcOffset))
        objOutsideSpinShape.AddArcTo(dblInsideRingOuterDiameter / 2, dblThickness - dblFlangeThickness, dblArcRatio)
        objOutsideSpinShape.AddLineTo(dblInsideRingOuterDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblBoreDiameter / 2, 0)
        objOutsideSpinShape.AddFilletAt(1, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(9, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        'create the spin shape versus the outside ring
        tSpinData = AddSpinShape(Parent)
        objOutsideSpinShape = tSpinData.objPath

        ' dblArcOffset is reused here, so the inner ring path must be complete before this line
        ' overwrites it. The new value is how far the hypotenuse of the outer ring's inner radius
        ' and half the thickness exceeds that radius. Radius 20 and thickness 10 give sqrt(400 +
        ' 25) - 20 ≈ 0.616, and over the full-height chord the ratio is 0.0616.
        dblBordoEsternoAnelloEsterno = Math.Pow((dblOutsideRingInnerDiameter / 2) ^ 2 + (dblThickness / 2) ^ 2, 0.5)
        dblArcOffset = dblBordoEsternoAnelloEsterno - dblOutsideRingInnerDiameter / 2
        dblArcRatio = dblArcOffset / dblThickness

        objOutsideSpinShape.SetStartPoint(dblOutsideRingInnerDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, 0)
        objOutsideSpinShape.AddLineTo(dblOutsideDiameter / 2, dblThickness)
        objOutsideSpinShape.AddLineTo(dblOutsideRingInnerDiameter / 2, dblThickness)
        ' One arc across the whole height closes the outer ring back to its start point.
        objOutsideSpinShape.AddArcTo(dblOutsideRingInnerDiameter / 2, 0, dblArcRatio)
        objOutsideSpinShape.AddFilletAt(2, dblBlendRadius)
        objOutsideSpinShape.AddFilletAt(4, dblBlendRadius)
        UpdateSpinShape(tSpinData)

        If bisFullDetailed = True Then
            If iBallNumber < 4 Then
                nN = GetBallBearingCount(dblBallDiameter, dblBearingDiameter)
            Else
                nN = iBallNumber
            End If
            ' No offset is passed, so the lower row sits on the bottom face and the upper row at
            ' dblThickness minus a ball diameter.
            CreateBallBearings(Parent, nN, dblBallDiameter, dblBearingDiameter, dblThickness, iParentType, True)
        End If


        ' clean up object references
        DestructSpinShapeData(tSpinData)

    End Sub
#End Region

#Region "Ball Bearings Related Utilities"
    ''' <summary>
    ''' Create a family of balls spaced between an internal and an external radius
    ''' </summary>
    ''' <param name="Parent">Father shape or component where the balls should be added</param>
    ''' <param name="Number">Number of balls to be created on the spacing diameter</param>
    ''' <param name="BallDiameter">Diameter for all the balls</param>
    ''' <param name="BearingDiameter">Diameter of the circle through the ball centers</param>
    ''' <param name="Thickness">Overall Thickness</param>
    ''' <param name="iParentType">Flag if a shape (0) or component (1) is passed</param>
    Private Sub CreateBallBearings(ByVal Parent As Object, ByVal Number As Long, ByVal BallDiameter As Double,
                                   ByVal BearingDiameter As Double, ByVal Thickness As Double, ByVal iParentType As Integer,
                                   Optional ByVal bDoubleRow As Boolean = False, Optional ByVal dblOffset As Double = 0,
                                   Optional ByVal bShiftAngle As Boolean = False)

        ' This factor is applied once below to BallDiameter, so every position in this routine
        ' uses the shrunk value (6 becomes 5.994). The offsets callers pass in are computed from
        ' the unshrunk diameter.
        Const ReductionFactor As Double = 0.999
        Dim ShapeHistory As Object
        Dim BallHistory As Object
        Dim Ball As ICAOCommon.ICShape
        Dim BallSection As ICAOCommon.ICShape
        Dim BallCopy As ICAOCommon.ICShape
        Dim ShapeRoot As ICAOCommon.ICPosition
        Dim PosBallCopy As ICAOCommon.ICPosition
        Dim BallInstances() As Object = Nothing
        Dim BearingPart As Object
        Dim BallLayer As Object
        Dim BallSketch As Object
        Dim BallProfile As Object
        Dim iBaseBall As Long
        Dim StepAngle As Double
        Dim TotalAngle As Double
        Dim StepOffsetX As Double
        Dim StepOffsetY As Double

        'Reduce the Ball Diameter to avoid intersections
        BallDiameter = BallDiameter * ReductionFactor
        ShapeHistory = GetShapeHistory(Parent)

        'Create the bearing assembly as a subcomponent
        If iParentType = 0 Then
            ' A parent of type 0 gets a part for the ball set; any other value gets a component.
            BearingPart = ShapeHistory.Shapes.Add(EyeShapeTypes.triCompoundShape)
        Else
            BearingPart = ShapeHistory.Shapes.Add(EyeShapeTypes.triGroupShape)
        End If
        ShapeRoot = New ICAOCommon.ICPosition
        ShapeRoot.Shape = BearingPart
        ShapeRoot.Zero(1 + 2)
        ShapeRoot.SetShapePosition()
        TurnOffSizeboxHandles(BearingPart)
        BearingPart.Name = "Balls"

        'Create a base Ball as a part or component in the new assembly
        ShapeHistory = GetShapeHistory(BearingPart)
        Ball = New ICAOCommon.ICShape
        Ball.Shape = ShapeHistory.Shapes.Add(EyeShapeTypes.triCompoundShape)

        Ball.Shape.Name = "Balls"
        ShapeRoot = Ball.Position
        ShapeRoot.Zero(1 + 2)

        'Position the Ball in the Corner of the disk
        If bDoubleRow = True Then
            ShapeRoot.PosZ = dblOffset
        Else
            ' The ball profile spans BallDiameter along its axis starting at zero, so subtracting
            ' half of it centres a single row on half the thickness. Thickness 10 and ball 5.994
            ' give 2.003.
            ShapeRoot.PosZ = Thickness / 2 - BallDiameter / 2
        End If
        ShapeRoot.SetShapePosition()

        'Create the Ball Cross Section (Sphere Profile)
        BallSection = New ICAOCommon.ICShape
        BallHistory = Ball.History
        BallSection.Shape = BallHistory.Shapes.Add(EyeShapeTypes.triTurnShape)
        ShapeRoot = BallSection.Position
        ShapeRoot.Zero(1 + 2)
        ShapeRoot.SetShapePosition()

        BallSketch = BallSection.Component(EyeShapeComponentTypes.triProfile, True)
        BallProfile = BallSketch.Profile
        BallLayer = BallProfile.Components.Add(EyeShapeComponentTypes.triPath)
        BallLayer.SetStartPoint(0, 0)
        BallLayer.AddLineTo(0, BallDiameter)
        ' A ratio of 0.5 on a chord equal to BallDiameter makes a half circle, closing the profile
        ' for a sphere of that diameter.
        BallLayer.AddArcTo(0, 0, 0.5)

        'Update the Ball Profile
        BallSection.Shape.Update()
        BallSection.Shape.ResetSizeBox()
        ' BallInstances is filled from index 1 to Number, and index 0 stays unused. Index 1 holds
        ' the base ball; each copy goes to iBaseBall + 1.
        If bDoubleRow Then
            ReDim BallInstances(Number)
            BallInstances(1) = Ball.Shape
        End If
        ' For example, 12 balls give steps of pi / 6 (30 degrees). The base ball takes angle 0,
        ' and the loop copies the remaining Number - 1.
        StepAngle = (2 * Math.PI) / Number
        For iBaseBall = 1 To Number - 1
            Debug.Print("Single Row " & iBaseBall & " of " & Number)
            'Step Angle
            'Calculate the Position for the New Ball
            TotalAngle = iBaseBall * StepAngle
            StepOffsetX = Math.Cos(TotalAngle) * (BearingDiameter / 2)
            StepOffsetY = Math.Sin(TotalAngle) * (BearingDiameter / 2)

            'Move the Profile to the new location
            BallCopy = New ICAOCommon.ICShape
            BallCopy.Shape = Ball.Shape.Copy(True)
            PosBallCopy = New ICAOCommon.ICPosition
            PosBallCopy = BallCopy.Position
            ' The step is added to the copy's current position, which relies on the base ball
            ' still sitting at X = 0, Y = 0. That is why the base ball is moved out to the pitch
            ' circle only after this loop; moving it first would shift every copy by the radius.
            PosBallCopy.PosX = PosBallCopy.PosX + StepOffsetX
            PosBallCopy.PosY = PosBallCopy.PosY + StepOffsetY
            PosBallCopy.SetShapePosition()
            If bDoubleRow Then BallInstances(iBaseBall + 1) = BallCopy.Shape

        Next


        ShapeRoot = Ball.Position
        ShapeRoot.PosX = ShapeRoot.PosX + BearingDiameter / 2
        ShapeRoot.SetShapePosition()

        If bDoubleRow Then
            For iBaseBall = 1 To Number
                ' ShapeRoot is rebound to each new copy. Its X and Y are then set outright, not
                ' added, so the position the copy starts from is overwritten.
                ShapeRoot.Shape = BallInstances(iBaseBall).Copy(True)
                ' This mirrors the first row about mid-thickness: the first row spans dblOffset to
                ' dblOffset + BallDiameter, and this one ends dblOffset below the top face.
                ShapeRoot.PosZ = Thickness - (dblOffset + BallDiameter)
                If bShiftAngle Then
                    TotalAngle = (iBaseBall - 1) * StepAngle + StepAngle / 2
                Else
                    ' Without the shift, angles run from one step to a full turn, the same set as
                    ' the first row, so the rows line up axially. With the shift, the second row
                    ' sits half a step between them. All callers in this module leave the shift
                    ' off.
                    TotalAngle = iBaseBall * StepAngle
                End If

                StepOffsetX = Math.Cos(TotalAngle) * (BearingDiameter / 2)
                StepOffsetY = Math.Sin(TotalAngle) * (BearingDiameter / 2)
                ShapeRoot.PosX = StepOffsetX
                ShapeRoot.PosY = StepOffsetY

                ShapeRoot.SetShapePosition()
                Debug.Print("Double Row " & iBaseBall & " of " & Number)
            Next
        End If

        ' clean up
        Ball = Nothing
        BallSection = Nothing
        ShapeRoot = Nothing
        BallCopy = Nothing
        PosBallCopy = Nothing

    End Sub
#End Region

End Module
