''' <summary>
''' Builds revolved 3D models of several roller bearing forms. Each Create routine draws the half
''' cross-section of the inner and outer rings as a closed path in a radial (X) / axial (Y) plane
''' and turns it into a spin shape under Parent. When full detail is requested, it then calls
''' CreateRollerBearings to add the rollers. The cylindrical-roller forms (CreateRU, CreateRN,
''' CreateRJ, CreateRT) pass roller size, height, bottom offset and pitch diameter as arguments.
''' CreateSL (spherical rollers) and CreateTS (tapered rollers) instead compute the roller geometry
''' into the module-level tRollerData, which CreateRollerBearings reads in its spherical or taper
''' mode, so that structure must be filled before those calls. In every routine a caller-supplied
''' roller count of four or more is used as is; otherwise GetRollerBearingCount decides.
''' </summary>
Module BearingsRoller

#Region "Properties and Constants"
	''' <summary>
	''' 15° in radians: the slope of the chamfers drawn on the plain ring faces.
	''' </summary>
	Private Const ROLLER_RING_CHAMFER_ANGLE As Double = 15 * (Math.PI / 180)

	''' <summary>
	''' Roller geometry handed from CreateSL and CreateTS to CreateRollerBearings, which reads it
	''' only in spherical or taper mode. Fields are never cleared, so a field a routine does not
	''' write (CreateTS leaves dblBearingThickness and dblEllipticalRatio alone) keeps the value
	''' from an earlier call.
	''' </summary>
	Public tRollerData As tSphericalRollerData

	''' <summary>
	''' A point in the profile plane: X is the radial distance from the bearing axis, Y the axial
	''' height above the bearing's bottom face.
	''' </summary>
	Public Structure tPoint
		Dim X As Double
		Dim Y As Double
	End Structure

	''' <summary>
	''' A straight line in slope-intercept form y = M·x + b, as the inner ring of CreateTS evaluates
	''' it; b is where the line crosses the axis (X = 0).
	''' </summary>
	Public Structure tSlopeEquation
		Dim M As Double
		Dim b As Double
	End Structure

	''' <summary>
	''' One roller for the spherical and tapered paths: dblXPos is the radius of the circle the
	''' rollers are placed on, dblYPos an axial offset, and dblAngle the tilt about Y. The width
	''' fields are full widths whose halves form the revolved profile, and dblHeight is the profile
	''' height. dblMaximumWidth is written but not read in this module.
	''' </summary>
	Public Structure tSphericalRollerData
		Dim dblBaseWidth As Double
		Dim dblTopWidth As Double
		Dim dblMaximumWidth As Double
		Dim dblHeight As Double
		Dim dblEllipticalRatio As Double
		Dim dblBearingThickness As Double
		Dim dblAngle As Double
		Dim dblXPos As Double
		Dim dblYPos As Double
	End Structure
#End Region


#Region "Create Bearings Functions"

#Region "Creation Sub NU - NJ"
	''' <summary>
	''' Cylindrical-roller bearing whose inner ring has a plain chamfered face of diameter
	''' dblFlatEdgeDiameter and whose outer ring has a groove that holds the rollers. The roller
	''' size is the radial gap between that face and the outer ring bore, plus a groove depth of a
	''' quarter of the outer ring's wall. The pitch diameter puts each roller's inner side on the
	''' inner ring face.
	''' </summary>
	Public Sub CreateRU(ByVal Parent As Object, _
						ByVal dblBoreDiameter As Double, _
						ByVal dblOutsideDiameter As Double, _
						ByVal dblThickness As Double, _
						ByVal dblRollerHeight As Double, _
						ByVal dblFlatEdgeDiameter As Double, _
						ByVal dblOutsideRingInnerDiam As Double, _
						ByVal dblRadius1 As Double, _
						ByVal dblRadius3 As Double, _
						ByVal bIsFullDetailed As Boolean, _
						ByVal iShapeType As Integer, _
						ByVal iBallNumber As Integer)

		Dim dblFlatEdgeThickness, dblRollerDiameter As Double
		Dim lngBallNumber As Long

		' Axial height left above and below rollers centred in the ring width; e.g. thickness 20
		' and roller height 12 give 4.
		dblFlatEdgeThickness = (dblThickness - dblRollerHeight) / 2

		' Radial inset of a chamfer that spans the whole flat edge height; 4 × tan 15° ≈ 1.07.
		Dim dblChamferMovement As Double = dblFlatEdgeThickness * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)

		Dim dblVerticalDistanceRolDia As Double
		' Groove depth in the outer ring: a quarter of its radial wall. Example: OD 100 and outer
		' ring bore 80 give (100 − 80)/2 × 0.25 = 2.5.
		Dim dblIngressLipDimension As Double = (dblOutsideDiameter - dblOutsideRingInnerDiam) / 2 * 0.25

		' Roller diameter: from the inner ring face out to the bottom of the outer ring groove.
		' With a flat edge diameter of 60: (80 − 60)/2 + 2.5 = 12.5.
		dblVerticalDistanceRolDia = (dblOutsideRingInnerDiam - dblFlatEdgeDiameter) / 2 + dblIngressLipDimension

		' Despite its name this is the pitch diameter passed as dblBearingDiameter. 60 + 12.5 =
		' 72.5 puts roller centres at radius 36.25, so each roller spans radius 30 to 42.5,
		' touching the inner face and the groove bottom.
		dblRollerDiameter = dblFlatEdgeDiameter + dblVerticalDistanceRolDia

		'---------------INNER RING----------------------------------------------------------
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		' The path starts at the bore on the bottom face, runs counter-clockwise round the section
		' and ends back at the start, so the profile is closed.
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		' Bottom chamfer: the face is inset by dblChamferMovement at Y = 0 and reaches full radius
		' at the flat edge height; the top mirrors it.
		objPath.AddLineTo(dblFlatEdgeDiameter / 2 - dblChamferMovement, 0)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblFlatEdgeThickness)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2 - dblChamferMovement, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius3)
		' Fillet positions count the path's points in the order they were added. In CreateSL the
		' four extra groove points move a fillet from position 4 to 8, so any edit to a path needs
		' these indices rechecked.
		objPath.AddFilletAt(7, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------OUTER RING----------------------------------------------------------
		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Outer ring section: a rectangle from its bore to the outside diameter, with a groove
		' dblIngressLipDimension deep cut into the bore between the two flat edge heights.
		objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)

		objPath.AddLineTo(dblOutsideDiameter / 2, 0)
		objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius1)
		objPath.AddFilletAt(4, dblRadius1)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		' The rings are always drawn; rollers only in full detail.
		If bIsFullDetailed Then
			'-----------------------------------

			' Rollers Generation
			If iBallNumber >= 4 Then
				' A count below 4 means "compute it": GetRollerBearingCount receives the roller
				' diameter and the pitch diameter.
				lngBallNumber = iBallNumber
			Else
				lngBallNumber = GetRollerBearingCount(dblVerticalDistanceRolDia, dblRollerDiameter)
			End If

			' Cylindrical mode: dblFlatEdgeThickness is the bottom offset, so the rollers start at
			' the top of the lower flat edge and rise dblRollerHeight, filling the space between
			' the lips.
			CreateRollerBearings(Parent, lngBallNumber, dblVerticalDistanceRolDia, dblRollerHeight, dblFlatEdgeThickness, dblRollerDiameter, iShapeType)

		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region


#Region "Creation Sub RN"
	''' <summary>
	''' Cylindrical-roller bearing arranged the other way round from CreateRU. The groove is cut
	''' into the inner ring's outer face, three quarters of the inner ring wall deep. The outer ring
	''' carries the plain chamfered face of diameter dblFlatEdgeDiameter, and the rollers are placed
	''' so their outer side touches it.
	''' </summary>
	Public Sub CreateRN(ByVal Parent As Object, _
						ByVal dblBoreDiameter As Double, _
						ByVal dblOutsideDiameter As Double, _
						ByVal dblThickness As Double, _
						ByVal dblRollerHeight As Double, _
						ByVal dblInsideRingOuterDiam As Double, _
						ByVal dblFlatEdgeDiameter As Double, _
						ByVal dblRadius3 As Double, _
						ByVal bIsFullDetailed As Boolean, _
						ByVal iShapeType As Integer, _
						ByVal iBallNumber As Integer)

		Dim dblFlatEdgeThickness, dblRollerDiameter As Double
		Dim lngBallNumber As Long

		dblFlatEdgeThickness = (dblThickness - dblRollerHeight) / 2

		Dim dblChamferMovement As Double = dblFlatEdgeThickness * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)

		Dim dblVerticalDistanceRolDia As Double
		' Example: bore 40 and inner ring outer diameter 60 give (60 − 40)/2 × 0.75 = 7.5.
		Dim dblIngressLipDimension As Double = (dblInsideRingOuterDiam - dblBoreDiameter) / 2 * 0.75

		' With a flat edge diameter of 80: (80 − 60)/2 + 7.5 = 17.5, the span from the inner
		' groove bottom to the outer ring face.
		dblVerticalDistanceRolDia = (dblFlatEdgeDiameter - dblInsideRingOuterDiam) / 2 + dblIngressLipDimension
		' Pitch diameter, subtracted here because the rollers are anchored at the outer face. 80 −
		' 17.5 = 62.5 puts centres at radius 31.25, so rollers span 22.5 to 40, and 22.5 = 30 −
		' 7.5 is the groove bottom.
		dblRollerDiameter = dblFlatEdgeDiameter - dblVerticalDistanceRolDia

		'---------------INNER RING----------------------------------------------------------
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		' Inner ring section: full-radius lips at the bottom and top, with the groove stepped in
		' by dblIngressLipDimension between the flat edge heights.
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblFlatEdgeThickness)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius3)
		objPath.AddFilletAt(9, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------OUTER RING----------------------------------------------------------
		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Outer ring section: starts at the bottom of the chamfer, dblChamferMovement outside the
		' plain face, so both ends of that face get the 15° chamfer.
		objPath.SetStartPoint(dblFlatEdgeDiameter / 2 + dblChamferMovement, 0)

		objPath.AddLineTo(dblOutsideDiameter / 2, 0)
		objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2 + dblChamferMovement, dblThickness)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblFlatEdgeDiameter / 2 + dblChamferMovement, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius3)
		objPath.AddFilletAt(4, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		If bIsFullDetailed Then
			'-----------------------------------

			' Rollers Generation
			If iBallNumber >= 4 Then
				lngBallNumber = iBallNumber
			Else
				lngBallNumber = GetRollerBearingCount(dblVerticalDistanceRolDia, dblRollerDiameter)
			End If

			' Same cylindrical call as CreateRU, with the pitch diameter anchored at the outer
			' face.
			CreateRollerBearings(Parent, lngBallNumber, dblVerticalDistanceRolDia, dblRollerHeight, dblFlatEdgeThickness, dblRollerDiameter, iShapeType)

		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region


#Region "Creation Sub NJ"
	''' <summary>
	''' Cylindrical-roller bearing whose rollers sit on the mean of the inner ring's outer diameter
	''' and the outer ring's bore. Both rings carry a groove of the same depth. The inner ring keeps
	''' a lip only at the top; below the rollers its face is chamfered at the groove-bottom radius.
	''' </summary>
	Public Sub CreateRJ(ByVal Parent As Object, _
						ByVal dblBoreDiameter As Double, _
						ByVal dblOutsideDiameter As Double, _
						ByVal dblThickness As Double, _
						ByVal dblRollerHeight As Double, _
						ByVal dblInsideRingOuterDiam As Double, _
						ByVal dblOutsideRingInnerDiam As Double, _
						ByVal dblRadius1 As Double, _
						ByVal bIsFullDetailed As Boolean, _
						ByVal iShapeType As Integer, _
						ByVal iBallNumber As Integer)

		Dim dblFlatEdgeThickness, dblRollerDiameter As Double
		Dim lngBallNumber As Long

		dblFlatEdgeThickness = (dblThickness - dblRollerHeight) / 2

		Dim dblChamferMovement As Double = dblFlatEdgeThickness * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)

		Dim dblVerticalDistanceRolDia As Double
		' The roller diameter comes from GetRollerDiameter using only the overall bore and outside
		' diameters, not the ring faces.
		dblVerticalDistanceRolDia = GetRollerDiameter(dblBoreDiameter, dblOutsideDiameter)

		' Pitch diameter: the midpoint between the two ring faces.
		dblRollerDiameter = (dblOutsideRingInnerDiam + dblInsideRingOuterDiam) / 2

		' Groove depth that puts the inner groove bottom exactly at the roller's inner side:
		' insideRingOuterDiam/2 − lip = (pitch − d)/2. Because the pitch is the midpoint, the same
		' depth on the outer ring lands at (pitch + d)/2. Example: faces 60 and 80 with d = 15
		' give pitch 70 and lip (60 − 55)/2 = 2.5, so the grooves bottom at 27.5 and 42.5.
		Dim dblIngressLipDimension As Double = (dblInsideRingOuterDiam - (dblRollerDiameter - dblVerticalDistanceRolDia)) / 2

		'---------------INNER RING----------------------------------------------------------
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		' No lower lip: the bottom is chamfered from the groove-bottom radius minus
		' dblChamferMovement up to the groove-bottom radius. The step out to full radius happens
		' only at the top flat edge.
		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - (dblChamferMovement + dblIngressLipDimension), 0)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius1)
		objPath.AddFilletAt(8, dblRadius1)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------OUTER RING----------------------------------------------------------
		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Same grooved outer section as CreateRU, using the lip depth computed above.
		objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)

		objPath.AddLineTo(dblOutsideDiameter / 2, 0)
		objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius1)
		objPath.AddFilletAt(4, dblRadius1)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		If bIsFullDetailed Then
			'-----------------------------------

			' Rollers Generation
			If iBallNumber >= 4 Then
				lngBallNumber = iBallNumber
			Else
				lngBallNumber = GetRollerBearingCount(dblVerticalDistanceRolDia, dblRollerDiameter)
			End If

			' dblFlatEdgeThickness as bottom offset centres rollers of height dblRollerHeight in
			' the ring width.
			CreateRollerBearings(Parent, lngBallNumber, dblVerticalDistanceRolDia, dblRollerHeight, dblFlatEdgeThickness, dblRollerDiameter, iShapeType)

		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region


#Region "Creation Sub NF - NP"
	''' <summary>
	''' Same roller sizing and outer ring as CreateRJ, but the inner ring is built as two spin
	''' shapes, both named InsideRing. One is a plain washer covering the bottom flat edge height;
	''' the other is the grooved part above it, with a lip at the top. No chamfer is drawn here.
	''' </summary>
	Public Sub CreateRT(ByVal Parent As Object, _
						ByVal dblBoreDiameter As Double, _
						ByVal dblOutsideDiameter As Double, _
						ByVal dblThickness As Double, _
						ByVal dblRollerHeight As Double, _
						ByVal dblInsideRingOuterDiam As Double, _
						ByVal dblOutsideRingInnerDiam As Double, _
						ByVal dblRadius3 As Double, _
						ByVal bIsFullDetailed As Boolean, _
						ByVal iShapeType As Integer, _
						ByVal iBallNumber As Integer)

		Dim dblFlatEdgeThickness, dblRollerDiameter As Double
		Dim lngBallNumber As Long

		dblFlatEdgeThickness = (dblThickness - dblRollerHeight) / 2

		Dim dblVerticalDistanceRolDia As Double
		' Same sizing as CreateRJ: roller diameter from GetRollerDiameter, pitch at the mean of
		' the ring faces, and a groove depth that puts the inner groove bottom at the roller's
		' inner side.
		dblVerticalDistanceRolDia = GetRollerDiameter(dblBoreDiameter, dblOutsideDiameter)

		dblRollerDiameter = (dblOutsideRingInnerDiam + dblInsideRingOuterDiam) / 2

		Dim dblIngressLipDimension As Double = (dblInsideRingOuterDiam - (dblRollerDiameter - dblVerticalDistanceRolDia)) / 2

		'---------------INNER RING----------------------------------------------------------
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		' First inner part: a rectangle from the bore to the inner ring's outer diameter,
		' dblFlatEdgeThickness high, sitting on the bottom face.
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblBoreDiameter / 2, dblFlatEdgeThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------INNER RING 2 (FLAT ONE)----------------------------------------------------------
		' Is easier to create a second object that shares only the reference lines / planes
		' Just for Profiling and back finishing
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring 2 Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		objPath = tInsRingData.objPath
		' The second inner part starts where the first ends (Y = dblFlatEdgeThickness), so the two
		' stack without overlapping.
		objPath.SetStartPoint(dblBoreDiameter / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2 - dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, dblFlatEdgeThickness)

		'Adding slot fillets...
		objPath.AddFilletAt(6, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------OUTER RING----------------------------------------------------------
		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Same grooved outer section as CreateRJ.
		objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)

		objPath.AddLineTo(dblOutsideDiameter / 2, 0)
		objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblThickness - dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2 + dblIngressLipDimension, dblFlatEdgeThickness)
		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblFlatEdgeThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius3)
		objPath.AddFilletAt(4, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		If bIsFullDetailed Then
			'-----------------------------------

			' Rollers Generation
			If iBallNumber >= 4 Then
				lngBallNumber = iBallNumber
			Else
				lngBallNumber = GetRollerBearingCount(dblVerticalDistanceRolDia, dblRollerDiameter)
			End If

			' Cylindrical call, rollers centred between the flat edges.
			CreateRollerBearings(Parent, lngBallNumber, dblVerticalDistanceRolDia, dblRollerHeight, dblFlatEdgeThickness, dblRollerDiameter, iShapeType)

		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region
#Region "Creation Sub SL"

	''' <summary>
	''' Spherical-roller bearing: the outer ring has a concave arc bore, the inner ring a convex
	''' face with a short straight middle. Two rows of barrel rollers are tilted by an angle derived
	''' from the section, and a groove with a recess can be cut into the outer ring's outside face.
	''' The roller geometry goes into tRollerData before CreateRollerBearings is called in spherical
	''' mode.
	''' </summary>
	Public Sub CreateSL(ByVal Parent As Object, _
							ByVal dblBoreDiameter As Double, _
							ByVal dblOutsideDiameter As Double, _
							ByVal dblThickness As Double, _
							ByVal dblInsideRingOuterDiam As Double, _
							ByVal dblOutsideRingInnerDiam As Double, _
							ByVal dblRadius1 As Double, _
							ByVal dblGrooveWidth As Double, _
							ByVal dblHoleDiameter As Double, _
							ByVal bIsFullDetailed As Boolean, _
							ByVal iShapeType As Integer, _
							ByVal iBallNumber As Integer)

		Dim dblFlatEdgeThickness, dblRollerDiameter, dblOuterLipDimension As Double
		Dim dblEllipticalRatio As Double
		Dim blnCreateHoles As Boolean
		Dim dblBottomOffset As Double

		Dim lngBallNumber As Long

		Dim dblVerticalDistanceRolDia As Double
		' Distance from the section origin (axis, bottom face) to the middle of the outer ring
		' bore, (Do/2, T/2). It is used as the arc radius for the inner ring bulge and later as
		' the roller size. E.g. Do 80 and T 30 give sqrt(40² + 15²) ≈ 42.72.
		dblVerticalDistanceRolDia = Math.Pow(((dblOutsideRingInnerDiam / 2) ^ 2) + ((dblThickness / 2) ^ 2), 0.5)

		' One thirteenth of the thickness: the height of the straight middle of the inner ring
		' face, since that face is straight between dblBottomOffset and T − dblBottomOffset. T 30
		' gives 2.31 and an offset of 13.85.
		dblFlatEdgeThickness = dblThickness * 0.07692307692307693
		dblBottomOffset = (dblThickness - dblFlatEdgeThickness) / 2

		' Sagitta of a circle of radius dblVerticalDistanceRolDia over a half-chord of
		' dblBottomOffset: how far the inner face bulges beyond the inner ring's outer diameter.
		' In the example, 42.72 − sqrt(42.72² − 13.85²) ≈ 42.72 − 40.41 = 2.31.
		Dim dblIngressLipDimension As Double = Math.Pow((dblVerticalDistanceRolDia ^ 2) - (dblBottomOffset ^ 2), 0.5)
		dblIngressLipDimension = dblVerticalDistanceRolDia - dblIngressLipDimension

		'---------------INNER RING----------------------------------------------------------
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		' The same ratio shapes the lower arc up to the bulge and the upper arc back to the top
		' face, so the face is symmetric about mid-height.
		dblEllipticalRatio = GetEllipticalRatio(dblIngressLipDimension, dblBottomOffset)
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)

		objPath.AddArcTo(dblInsideRingOuterDiam / 2 + dblIngressLipDimension, dblBottomOffset, dblEllipticalRatio)
		objPath.AddLineTo(dblInsideRingOuterDiam / 2 + dblIngressLipDimension, dblThickness - dblBottomOffset)

		objPath.AddArcTo(dblInsideRingOuterDiam / 2, dblThickness, dblEllipticalRatio)

		objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius1)
		objPath.AddFilletAt(7, dblRadius1)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'---------------OUTER RING----------------------------------------------------------
		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Arc ratio for the outer bore: the depth d − Do/2 over the full thickness, e.g. (42.72 −
		' 40)/30 ≈ 0.09.
		dblEllipticalRatio = (dblVerticalDistanceRolDia - dblOutsideRingInnerDiam / 2) / dblThickness

		' Recess depth in the outside face: one sixth of the outer ring wall.
		dblOuterLipDimension = (dblOutsideDiameter - dblOutsideRingInnerDiam) / 2 * (1 / 6)

		' The groove and recess are drawn only when both sizes are positive; otherwise the outside
		' face stays straight.
		blnCreateHoles = (dblGrooveWidth > 0) And (dblHoleDiameter > 0)

		objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)
		objPath.AddLineTo(dblOutsideDiameter / 2, 0)

		If blnCreateHoles Then
			' Groove sides run from the groove width at the surface to the hole diameter at the
			' recess bottom, both centred on mid-thickness.
			objPath.AddLineTo(dblOutsideDiameter / 2, (dblThickness - dblGrooveWidth) / 2)
			objPath.AddLineTo(dblOutsideDiameter / 2 - dblOuterLipDimension, (dblThickness - dblHoleDiameter) / 2)
			objPath.AddLineTo(dblOutsideDiameter / 2 - dblOuterLipDimension, (dblThickness + dblHoleDiameter) / 2)
			objPath.AddLineTo(dblOutsideDiameter / 2, (dblThickness + dblGrooveWidth) / 2)
		End If
		objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)

		objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)

		' The closing arc runs from the top of the bore back to the start point, forming the
		' concave seat for the rollers.
		objPath.AddArcTo(dblOutsideRingInnerDiam / 2, 0, dblEllipticalRatio)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius1)
		' The four groove points move the second fillet from position 4 to 8.
		If blnCreateHoles Then
			objPath.AddFilletAt(8, dblRadius1)
		Else
			objPath.AddFilletAt(4, dblRadius1)
		End If

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'-------------------------------------------------
		' Calculating Roller Distance to be Passed to the Query Function
		Dim dblSlope As Double
		Dim dblAngle As Double
		Dim dblDisFromLineToCenter As Double
		Dim dblShi_h As Double
		Dim dblXCenter As Double
		Dim dblRollHeightFromEdge As Double
		Dim dblShi_b As Double
		Dim dblMaxRollLength As Double

		Dim tLine1, tLine2 As tSlopeEquation
		Dim tPoint1, tPoint2, tPointIntersect, tPointCenter As tPoint

		' From here the roller size equals the circle radius d.
		dblRollerDiameter = dblVerticalDistanceRolDia

		tPoint1.X = 0
		tPoint1.Y = 0

		' The roller tilt is taken from the line through the origin and (Di/2 + d, T/2).
		tPoint2.X = dblInsideRingOuterDiam / 2 + dblRollerDiameter
		tPoint2.Y = dblThickness / 2

		dblSlope = (tPoint2.Y - tPoint1.Y) / (tPoint2.X - tPoint1.X)

		' Angle in radians, printed in degrees to the debug output; CreateRollerBearings applies
		' it as the tilt about Y.
		dblAngle = Math.Atan(dblSlope)
		System.Diagnostics.Debug.Print("Roller Angle : " & dblAngle * (180 / Math.PI) & " Degrees")

		' Despite its name, this is the length of that line from the origin.
		dblDisFromLineToCenter = Math.Pow((tPoint2.X - tPoint1.X) ^ 2 + (tPoint2.Y - tPoint1.Y) ^ 2, 0.5)
		' Widest roller width: twice d minus that length.
		dblShi_h = 2 * dblRollerDiameter - dblDisFromLineToCenter

		' Reference point on the inner ring face: the bulge radius (Di/2 + lip) at half the flat
		' edge height.
		tPointCenter.X = dblInsideRingOuterDiam / 2 + dblIngressLipDimension
		tPointCenter.Y = dblFlatEdgeThickness / 2

		tLine1.M = dblSlope
		tLine1.b = 0

		' Perpendicular to tLine1. With a positive slope M is negative, so adding X·|M| gives b =
		' Y − M·X, and the line passes through tPointCenter.
		tLine2.M = -(1 / dblSlope)
		tLine2.b = tPointCenter.Y + tPointCenter.X * Math.Abs(tLine2.M)

		' Foot of the perpendicular from tPointCenter onto tLine1.
		tPointIntersect = GetLineIntersectPoint(tLine1, tLine2)

		' Roller height is twice that perpendicular distance; the assert expects it to be positive
		' and less than half the thickness.
		dblRollHeightFromEdge = Math.Pow(((tPointCenter.X - tPointIntersect.X) ^ 2 + (tPointIntersect.Y - tPointCenter.Y) ^ 2), 0.5) * 2
		System.Diagnostics.Debug.Assert((dblRollHeightFromEdge < (dblThickness / 2)) And (dblRollHeightFromEdge > 0))

		' End width: the widest width minus twice the sagitta d − sqrt(d² − (h/2)²) of the circle
		' of radius d at half the roller height.
		dblShi_b = (Math.Pow(dblRollerDiameter ^ 2 - (dblRollHeightFromEdge / 2) ^ 2, 0.5))
		dblShi_b = dblShi_h - 2 * (dblRollerDiameter - dblShi_b)
		' Ratio for the barrel's side arc: half the difference between widest and end width, per
		' unit of roller height.
		dblEllipticalRatio = (dblShi_h - dblShi_b) / 2 / dblRollHeightFromEdge

		' Placement radius: from tPointCenter, go half the end width along the tilt direction,
		' then back by half the height across it.
		dblXCenter = (dblShi_b / 2 * Math.Cos(dblAngle)) + tPointCenter.X
		dblXCenter = dblXCenter - dblRollHeightFromEdge / 2 * Math.Sin(dblAngle)

		' Twice that radius is the diameter given to GetRollerBearingCount; in spherical mode
		' CreateRollerBearings places rollers by tRollerData.dblXPos instead.
		dblMaxRollLength = dblXCenter * 2

		' Creating Roller Bearings
		' Include Roller Spinshape Creation, location, and pattern.

		If iBallNumber >= 4 Then
			lngBallNumber = iBallNumber
		Else
			lngBallNumber = GetRollerBearingCount(dblShi_h, dblMaxRollLength)
		End If
		tRollerData.dblAngle = dblAngle
		tRollerData.dblBaseWidth = dblShi_b
		tRollerData.dblEllipticalRatio = dblEllipticalRatio
		tRollerData.dblMaximumWidth = dblShi_h
		' Placement radius and axial offset stored for the rollers: tPointCenter moved half the
		' end width along the tilt direction.
		tRollerData.dblXPos = tPointCenter.X + ((dblShi_b / 2) * Math.Cos(dblAngle))
		tRollerData.dblYPos = tPointCenter.Y + ((dblShi_b / 2) * Math.Sin(dblAngle))
		tRollerData.dblHeight = dblRollHeightFromEdge
		tRollerData.dblBearingThickness = dblThickness

		If bIsFullDetailed Then
			' Zeros for size, height and offset because the spherical path takes everything from
			' tRollerData.
			CreateRollerBearings(Parent, lngBallNumber, 0, 0, 0, dblMaxRollLength, iShapeType, True)
		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region
#Region "Creation Sub TS"
	''' <summary>
	''' Tapered-roller bearing. From the step diameter dblSID, the contact angle and the ring
	''' heights, it derives the outer and inner cone raceway lines and draws both rings along them.
	''' It then computes the roller base width, top width, height, position and tilt into
	''' tRollerData for CreateRollerBearings in taper mode. The outer ring spans dblHeight −
	''' dblOutsideRingHeight to dblHeight; the inner ring spans 0 to dblInsideRingHeight.
	''' </summary>
	Public Sub CreateTS(ByVal Parent As Object, _
						ByVal dblBoreDiameter As Double, _
						ByVal dblOutsideDiameter As Double, _
						ByVal dblHeight As Double, _
						ByVal dblRadius1 As Double, _
						ByVal dblInsideRingHeight As Double, _
						ByVal dblRadius3 As Double, _
						ByVal dblOutsideRingHeight As Double, _
						ByVal dblSID As Double, _
						ByVal dblContactAngle As Double, _
						ByVal bIsFullDetailed As Boolean, _
						ByVal iShapeType As Integer, _
						ByVal iBallNumber As Integer)

		Dim lngBallNumber As Long

		Dim dblRollerWidth, topRollerWidth, dblRollerHeight As Double
		Dim dbltopPoint As Double

		Dim tTopCenterPoint As tPoint
		Dim tTopOuterRingRadiusStart As tPoint
		Dim tInsideRingTempLine As tSlopeEquation
		Dim tAxisPoint As tPoint
		Dim tInsideRingTempCenter As tPoint
		Dim tOuterRingTempLine As tSlopeEquation

		' The contact angle arrives in degrees.
		dblContactAngle = dblContactAngle * (Math.PI / 180)

		tTopOuterRingRadiusStart.X = dblSID / 2
		tTopOuterRingRadiusStart.Y = dblHeight

		' Lower corner of the outer raceway, tan(angle) × outer ring height outward from dblSID/2.
		' E.g. SID 60, 15° and outer height 10 give X = 30 + 2.68 = 32.68 at Y = H − 10. The
		' assert requires it to lie inside the outside radius.
		tTopCenterPoint.X = tTopOuterRingRadiusStart.X + Math.Tan(dblContactAngle) * dblOutsideRingHeight
		tTopCenterPoint.Y = dblHeight - dblOutsideRingHeight
		System.Diagnostics.Debug.Assert(tTopCenterPoint.X < (dblOutsideDiameter / 2))

		' Line along the outer raceway; its intercept b, where it meets the axis, is used as the
		' apex.
		tInsideRingTempLine = GetLineEquationForTwoPoints(tTopOuterRingRadiusStart, tTopCenterPoint)

		tAxisPoint.X = 0
		tAxisPoint.Y = tInsideRingTempLine.b

		' Distance from the apex to the raceway's lower corner; the inner raceway point is placed
		' at this same distance from the apex.
		dbltopPoint = GetPointDistance(tAxisPoint, tTopCenterPoint)

		' X of the inner raceway's lower point: dblSID/2 reduced by the gap between the raceway
		' corner and the outside radius. Y puts the point on the circle of radius dbltopPoint
		' around the apex, below the apex, and must be positive.
		tInsideRingTempCenter.X = (dblSID / 2 - ((dblOutsideDiameter / 2) - tTopCenterPoint.X))
		tInsideRingTempCenter.Y = tAxisPoint.Y - Math.Pow((dbltopPoint ^ 2) _
															  - (tInsideRingTempCenter.X ^ 2), 0.5)
		System.Diagnostics.Debug.Assert(tInsideRingTempCenter.Y > 0)

		' Line joining the two lower raceway points, which forms the roller's base.
		tOuterRingTempLine = GetLineEquationForTwoPoints(tInsideRingTempCenter, tTopCenterPoint)

		tTopOuterRingRadiusStart.X = (dblSID / 2)
		tTopOuterRingRadiusStart.Y = dblHeight

		'It's the line that goes from 0 of outer ring
		'and its center to perpendicularize
		Dim tOuterRingRadiusLine As tSlopeEquation
		' Parallel to the base line, through the outer raceway's top point (dblSID/2, dblHeight).
		tOuterRingRadiusLine = GetEquationFromPointAndSlope(tTopOuterRingRadiusStart, tOuterRingTempLine.M)

		' Inner raceway: the line from the apex through the inner lower point.
		tInsideRingTempLine = GetLineEquationForTwoPoints(tAxisPoint, tInsideRingTempCenter)

		' tTopCenterPoint becomes the inner raceway's top point, where it meets the parallel
		' through the outer top point.
		tTopCenterPoint = GetLineIntersectPoint(tInsideRingTempLine, tOuterRingRadiusLine)

		'------------------------------------------------------
		' Creating Inner Ring by inserting dimensions
		'-----------------------
		' Inner Ring
		Dim tInsRingData As tSpinShapeData
		tInsRingData = AddSpinShape(Parent)

		'Inner Ring Conversion
		tInsRingData.cPart.Shape.Name = "InsideRing"
		Dim objPath As Object
		objPath = tInsRingData.objPath
		' Inner ring: bottom face to dblSID/2, up to the base line, along it to the inner lower
		' point, up the inner raceway, then along the parallel line to dblInsideRingHeight and
		' back to the bore.
		objPath.SetStartPoint(dblBoreDiameter / 2, 0)

		objPath.AddLineTo(dblSID / 2, 0)

		' Height of the base line at X = dblSID/2, from y = M·x + b.
		objPath.AddLineTo(dblSID / 2, (dblSID / 2 * tOuterRingTempLine.M + tOuterRingTempLine.b))

		objPath.AddLineTo(tInsideRingTempCenter.X, tInsideRingTempCenter.Y)
		objPath.AddLineTo(tTopCenterPoint.X, tTopCenterPoint.Y)

		' X where the parallel line reaches the ring height, from x = (y − b)/M.
		objPath.AddLineTo((dblInsideRingHeight - tOuterRingRadiusLine.b) / tOuterRingRadiusLine.M, dblInsideRingHeight)

		objPath.AddLineTo(dblBoreDiameter / 2, dblInsideRingHeight)
		objPath.AddLineTo(dblBoreDiameter / 2, 0)

		'Adding slot fillets...
		objPath.AddFilletAt(1, dblRadius1)
		' This fillet's radius is a third of the height between the inner raceway's top point and
		' the ring's top face.
		objPath.AddFilletAt(7, (dblInsideRingHeight - tTopCenterPoint.Y) / 3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'------------------------------------------------------
		' Creating Outer Ring
		'-----------------------
		' Outer Ring

		tInsRingData = AddSpinShape(Parent)

		'Outer Ring conversion
		tInsRingData.cPart.Shape.Name = "OutsideRing"
		objPath = tInsRingData.objPath
		' Outer ring: a quadrilateral whose inner side is the cone raceway from (dblSID/2,
		' dblHeight) down to the lower corner found at the start.
		objPath.SetStartPoint(dblSID / 2, dblHeight)

		objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight)

		objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight - dblOutsideRingHeight)

		objPath.AddLineTo((dblSID / 2 + (Math.Tan(dblContactAngle) * dblOutsideRingHeight)), dblHeight - dblOutsideRingHeight)
		objPath.AddLineTo(dblSID / 2, dblHeight)

		'Adding slot fillets...
		objPath.AddFilletAt(2, dblRadius3)

		'Updating shapes
		UpdateSpinShape(tInsRingData)

		'-----------------------------------------------------------
		' Calculating the distance for the query function

		tTopOuterRingRadiusStart.X = tTopOuterRingRadiusStart.X + (Math.Tan(dblContactAngle) * dblOutsideRingHeight)
		tTopOuterRingRadiusStart.Y = dblHeight - dblOutsideRingHeight

		' Getting the distance (roller thickness)
		dblRollerWidth = GetPointDistance(tTopOuterRingRadiusStart, tInsideRingTempCenter)
		tTopOuterRingRadiusStart.X = dblSID / 2
		tTopOuterRingRadiusStart.Y = dblHeight
		' Top width: the distance between the two raceways' top points.
		topRollerWidth = GetPointDistance(tTopOuterRingRadiusStart, tTopCenterPoint)

		' Roller midpoint: half the base width from the inner lower point along the base line.
		Dim tRollerMidPoint As tPoint = MovePointAlongLineByDistance(tInsideRingTempCenter, _
																	 tOuterRingTempLine, dblRollerWidth / 2)
		If iBallNumber >= 4 Then
			lngBallNumber = iBallNumber
		Else
			' Count from the base width and the midpoint's diameter.
			lngBallNumber = GetRollerBearingCount(dblRollerWidth, tRollerMidPoint.X * 2)
		End If

		tInsideRingTempLine = InverseEquationAboutPoint(tRollerMidPoint, tOuterRingTempLine)

		' Roller height: perpendicular distance from the midpoint to the parallel line through the
		' outer top point.
		dblRollerHeight = GetShortestDistanceToPointFromLine(tRollerMidPoint, tOuterRingRadiusLine)

		' Tilt about Y: π/2 minus atan(−M) of the line from InverseEquationAboutPoint; a slope of
		' −1 gives 45°.
		tRollerData.dblAngle = (Math.PI / 2) - Math.Atan(-tInsideRingTempLine.M)
		tRollerData.dblBaseWidth = dblRollerWidth
		tRollerData.dblTopWidth = topRollerWidth
		' The midpoint's X becomes the placement radius and its Y the axial offset of the rollers.
		tRollerData.dblXPos = tRollerMidPoint.X
		tRollerData.dblYPos = tRollerMidPoint.Y
		tRollerData.dblHeight = dblRollerHeight

		If bIsFullDetailed Then
			' Only the taper flag matters here; the size arguments are ignored in that mode.
			CreateRollerBearings(Parent, lngBallNumber, 0, 0, 0, 0, iShapeType, False, True)
		End If

		DestructSpinShapeData(tInsRingData)

	End Sub
#End Region

#End Region

#Region "Bearing Components Creation"
	''' <summary>
	''' Builds one ring of n rollers, or two staggered mirrored rows in spherical mode, inside a new
	''' container named Rollers under objParent. It revolves a single half-profile into a turn shape
	''' inside a primary compound, copies that compound n − 1 times around the axis, and finally
	''' moves the primary into its own slot. Cylindrical mode uses the arguments; spherical and
	''' taper modes take all sizes and positions from tRollerData.
	''' </summary>
	Private Sub CreateRollerBearings(ByVal objParent As Object, _
									  ByVal lngNumber As Long, _
									  ByVal dblRollerDiameter As Double, _
									  ByVal dblRollerHeight As Double, _
									  ByVal dblBottomOffset As Double, _
									  ByVal dblBearingDiameter As Double, _
									  ByVal iShapeType As Integer, _
									  Optional ByVal bIsSphericalRoller As Boolean = False, _
									  Optional ByVal bIsTaperRoller As Boolean = False)
		' creates a row of bearings
		' Dia / 2 is where they'll be placed

		' lngNumber : how many rollers in a single row
		' dblRollerDiameter : it's a variable, due to the fact that taper and eccentric roller bearing
		'					  can be a lipped roller or circular roller.
		' dblRollerHeight : it's a variable due to the fact that on cylindrical (roller or ball) bearing
		'					are placed in the middle, while on taper 1 edge bottom has to be flat
		' dblBottomOffset : not always 0... in cylindrical roller can happen, and also in taper roller bottom
		'					can have offset from the bottom.
		' dblBearingDiameter : is from the center of the roller to the bearing center (half dimension)

		'------------------------------------
		' dblRollerDiameter is describing the bottom diameter of the ball were racing
		' is moved 0.95 to leave a little bit of gap between rollers and inner/outer ring
		dblRollerDiameter = dblRollerDiameter * 0.95

		Dim BearingCpt As ICAOCommon.ICShape
		Dim BearingPos As ICAOCommon.ICPosition

		Dim PrimRollerCpt As ICAOCommon.ICShape
		Dim PrimRollerPos As ICAOCommon.ICPosition

		Dim SecRollerCpt As ICAOCommon.ICShape
		Dim SecRollerPos As ICAOCommon.ICPosition

		Dim dblPartitionAngle As Double
		Dim dblBearingAngle As Double

		Dim lngIndex As Long

		Dim dblBallXPos As Double
		Dim dblBallYPos As Double
		Dim objShapeHistory As Object
		Dim objProfile, objProfileComponents, objAxisComponents, objBearingShape, objAxisShape As Object

		objShapeHistory = GetShapeHistory(objParent)

		' Adding Main Bore to Add Bearings.
		If iShapeType = 0 Then
			' iShapeType 0 makes the container a compound shape; any other value makes it a group
			' shape.
			objBearingShape = objShapeHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add()
		Else
			objBearingShape = objShapeHistory.Shapes(DordaTra.EyeShapeTypes.triGroupShape).Add()
		End If

		BearingPos = New ICAOCommon.ICPosition
		BearingPos.Shape = (objBearingShape)
		' The container sits at the origin, so roller positions are measured from the bearing
		' axis.
		BearingPos.Zero()
		BearingPos.SetShapePosition()

		' switching off grips
		Call TurnOffSizeboxHandles(objBearingShape)

		'-----------------------------------------------------
		' Now working for the Ball Bore

		objBearingShape.Name = "Rollers"

		' From here, new shapes are added inside the container rather than the parent.
		objShapeHistory = GetShapeHistory(objBearingShape)

		PrimRollerCpt = New ICAOCommon.ICShape
		PrimRollerCpt.Shape = objShapeHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add()

		If bIsSphericalRoller Then
			PrimRollerCpt.Shape.Name = "SphericalRollers"
		Else
			PrimRollerCpt.Shape.Name = "Rollers"
		End If

		PrimRollerPos = PrimRollerCpt.Position
		PrimRollerPos.Zero()
		If bIsSphericalRoller Then
			' Axial height of the first row: mid-thickness plus dblYPos in spherical mode (the
			' second row later goes to mid-thickness minus dblYPos), dblYPos in taper mode,
			' otherwise the bottom offset.
			PrimRollerPos.PosZ = PrimRollerPos.PosZ + (tRollerData.dblBearingThickness / 2 + tRollerData.dblYPos)
		ElseIf bIsTaperRoller Then
			PrimRollerPos.PosZ = PrimRollerPos.PosZ + tRollerData.dblYPos
		Else
			PrimRollerPos.PosZ = PrimRollerPos.PosZ + dblBottomOffset
		End If

		PrimRollerPos.SetShapePosition()

		'--------------------------------------------------------------------
		' Creating Profile
		SecRollerCpt = New ICAOCommon.ICShape

		objAxisShape = PrimRollerCpt.History

		' The turn shape revolves the path below, a half-section drawn from the roller axis (X =
		' 0) outward.
		SecRollerCpt.Shape = (objAxisShape.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add())

		SecRollerPos = SecRollerCpt.Position
		SecRollerPos.Zero()
		SecRollerPos.SetShapePosition()

		objProfile = SecRollerCpt.Component(DordaTra.EyeShapeComponentTypes.triProfile, True)
		objAxisComponents = objProfile.Profile
		objProfileComponents = objAxisComponents.Components(DordaTra.EyeShapeComponentTypes.triPath).Add()

		If bIsSphericalRoller Then
			' Spherical profile: half the end width at both ends, joined by an arc, so the
			' revolved roller is a barrel dblHeight tall.
			objProfileComponents.SetStartPoint(0, 0)
			objProfileComponents.AddLineTo((tRollerData.dblBaseWidth / 2), 0)
			objProfileComponents.AddArcTo(tRollerData.dblBaseWidth / 2, tRollerData.dblHeight, -tRollerData.dblEllipticalRatio)
			objProfileComponents.AddLineTo(0, tRollerData.dblHeight)
			objProfileComponents.AddLineTo(0, 0)

		ElseIf bIsTaperRoller Then
			objProfileComponents.SetStartPoint(0, 0)
			objProfileComponents.AddLineTo((tRollerData.dblBaseWidth / 2), 0)
			' Taper profile: a straight side from half the base width to half the top width over
			' dblHeight, giving a truncated cone.
			objProfileComponents.AddLineTo((tRollerData.dblTopWidth / 2), tRollerData.dblHeight)

			objProfileComponents.AddLineTo(0, tRollerData.dblHeight)
			objProfileComponents.AddLineTo(0, 0)

		Else

			objProfileComponents.SetStartPoint(0, 0)
			' Cylinder profile: radius half of 0.95 × the passed diameter, height dblRollerHeight.
			objProfileComponents.AddLineTo((dblRollerDiameter / 2), 0)
			objProfileComponents.AddLineTo((dblRollerDiameter / 2), dblRollerHeight)

			objProfileComponents.AddLineTo(0, dblRollerHeight)
			objProfileComponents.AddLineTo(0, 0)

		End If

		SecRollerCpt.Shape.Update()
		SecRollerCpt.Shape.ResetSizeBox()

		' Primitive Created... Now have to create by dup the half of cylinder and rotate

		dblPartitionAngle = (2 * Math.PI) / lngNumber

		' The angular pitch is 2π/n, e.g. 36° for 10 rollers. This loop fills slots 1 to n − 1;
		' slot 0 is the primary itself, moved after the loop.
		For lngIndex = 1 To lngNumber - 1
			Debug.Print("Single Row " & CStr(lngIndex) & " of " & CStr(lngNumber))
			dblBearingAngle = lngIndex * dblPartitionAngle
			If bIsSphericalRoller Or bIsTaperRoller Then
				dblBallXPos = Math.Cos(dblBearingAngle) * tRollerData.dblXPos
				dblBallYPos = Math.Sin(dblBearingAngle) * tRollerData.dblXPos

			Else
				dblBallXPos = Math.Cos(dblBearingAngle) * (dblBearingDiameter / 2)
				dblBallYPos = Math.Sin(dblBearingAngle) * (dblBearingDiameter / 2)

			End If

			BearingCpt = New ICAOCommon.ICShape

			' Each copy is taken from the primary while it still sits on the axis, so the offset
			' added here is the whole placement. That is why the primary is moved only after the
			' loop.
			BearingCpt.Shape = (PrimRollerCpt.Shape.Copy(True))
			BearingPos = New ICAOCommon.ICPosition
			BearingPos = BearingCpt.Position

			BearingPos.PosX = BearingPos.PosX + (dblBallXPos)
			BearingPos.PosY = BearingPos.PosY + (dblBallYPos)
			BearingPos.SetShapePosition()

			If bIsSphericalRoller Or bIsTaperRoller Then
				' Rotation about Z by the slot angle, then about Y by minus the roller angle; the
				' primary gets only the Y tilt because it sits at angle 0.
				BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, dblBearingAngle)
				BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -tRollerData.dblAngle)

			End If

		Next lngIndex

		' Now Creates a copy of the first, but this time rotating belt on the Z Axis (Center of the cylinder) by 
		' 180 Degrees and move in the Z direction of half belt thickness

		If bIsSphericalRoller Then
			' Second spherical row: n more copies, offset by half a pitch (with 10 rollers: 54°,
			' 90° … 378° = 18°). Each is lowered by 2·dblYPos to mirror the first row about
			' mid-thickness and flipped by π about X, then turned by the negated slot angle and
			' tilted like the first row.
			For lngIndex = 1 To lngNumber
				Debug.Print("Double Row " & CStr(lngIndex) & " of " & CStr(lngNumber))
				dblBearingAngle = (lngIndex * dblPartitionAngle) + (dblPartitionAngle / 2)

				dblBallXPos = Math.Cos(dblBearingAngle) * tRollerData.dblXPos
				dblBallYPos = Math.Sin(dblBearingAngle) * tRollerData.dblXPos

				BearingCpt = New ICAOCommon.ICShape

				BearingCpt.Shape = (PrimRollerCpt.Shape.Copy(True))
				BearingPos = New ICAOCommon.ICPosition
				BearingPos = BearingCpt.Position

				BearingPos.PosX = BearingPos.PosX + (dblBallXPos)
				BearingPos.PosY = BearingPos.PosY + (dblBallYPos)

				BearingPos.PosZ = BearingPos.PosZ - (2 * tRollerData.dblYPos)
				BearingPos.SetShapePosition()

				BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triX, Math.PI)
				BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triZ, -dblBearingAngle)
				BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -tRollerData.dblAngle)
			Next lngIndex
		End If

		' Finally the primary moves to slot 0 at the placement radius and, in spherical or taper
		' mode, gets the same tilt as the copies.
		BearingPos = New ICAOCommon.ICPosition
		BearingPos = PrimRollerCpt.Position
		If bIsSphericalRoller Or bIsTaperRoller Then
			BearingPos.PosX = BearingPos.PosX + tRollerData.dblXPos
		Else
			BearingPos.PosX = BearingPos.PosX + (dblBearingDiameter / 2)
		End If
		BearingPos.SetShapePosition()

		If bIsSphericalRoller Or bIsTaperRoller Then
			BearingPos.Shape.Rotate(DordaTra.EyePositionAndAnchorComponentVariables.triY, -tRollerData.dblAngle)
		End If

		' cleaning up the library
		PrimRollerCpt = Nothing
		SecRollerCpt = Nothing
		PrimRollerPos = Nothing
		BearingCpt = Nothing
		BearingPos = Nothing

	End Sub
#End Region

End Module
