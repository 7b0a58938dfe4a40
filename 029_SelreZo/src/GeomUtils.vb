''' <summary>
''' Builds an extruded H-shaped steel section in a parent object's first history component and
''' returns that shape. CreateHE reuses the component's first shape if one exists, otherwise it adds
''' an extrude shape. It then sizes and positions the shape, replaces its profile path with a closed
''' twelve-segment outline, rounds four corners with radius dblR, and blocks moving it. Update and
''' ResetSizeBox run last, after all profile and component changes.
''' </summary>
Module GeomUtils

#Region "Multisection Functions"

	Public Function CreateHE(ByVal Parent As Object, ByVal dblH As Double, ByVal dblB As Double, ByVal dblA As Double, ByVal dblE As Double, ByVal dblR As Double, ByVal dblLen As Double)

		Dim x As Double, y As Double, z As Double
		Dim objShape As Object, objBehC As Object, objT As Object
		Dim objSzc As Object, objSld As Object

		objT = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
		' Reusing an existing shape means calling this again rebuilds the same shape instead of
		' stacking a new one.
		If objT.Shapes.Count = 0 Then
			objShape = objT.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
		Else
			objShape = objT.Shapes.Item(1)
		End If

		InitializeSizebox(objShape, dblB, dblH, dblLen)

		GetShapePosition(objShape, x, y, z)
		' Keeps the z read just above and resets x and y to zero.
		SetShapePosition(objShape, 0, 0, z)
		SetShapeAnchorPosition(objShape, dblH, dblB, 0)

		objShape.name = "Steel"
		objSld = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
		objSzc = objSld.Profile

		SetShapePosition(objSzc, dblH, dblB, 0)

		' Count is read once at loop start and each pass removes Item(1), so every old path is
		' deleted; x is reused as the counter.
		For x = 1 To objSzc.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
			objSzc.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(objSzc.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
		Next

		objBehC = objSzc.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

		' Outline is centred on the profile origin, with flanges dblB wide and dblE thick and a
		' web dblA wide. For example, H=200, B=100, A=6 and E=10 give a top flange from y=90 to
		' 100 and a web from x=-3 to 3.
		objBehC.SetStartPoint(-dblB / 2, dblH / 2)
		objBehC.AddLineTo(dblB / 2, dblH / 2)
		objBehC.AddLineTo(dblB / 2, dblH / 2 - dblE)
		objBehC.AddLineTo(dblA / 2, dblH / 2 - dblE)
		objBehC.AddLineTo(dblA / 2, -dblH / 2 + dblE)
		objBehC.AddLineTo(dblB / 2, -dblH / 2 + dblE)
		objBehC.AddLineTo(dblB / 2, -dblH / 2)
		objBehC.AddLineTo(-dblB / 2, -dblH / 2)
		objBehC.AddLineTo(-dblB / 2, -dblH / 2 + dblE)
		objBehC.AddLineTo(-dblA / 2, -dblH / 2 + dblE)
		objBehC.AddLineTo(-dblA / 2, dblH / 2 - dblE)
		objBehC.AddLineTo(-dblB / 2, dblH / 2 - dblE)
		objBehC.AddLineTo(-dblB / 2, dblH / 2)

		' Rounds the four path points at indices 4, 6, 12 and 14 with radius dblR.
		objBehC.AddFilletAt(4, dblR)
		objBehC.AddFilletAt(6, dblR)
		objBehC.AddFilletAt(12, dblR)
		objBehC.AddFilletAt(14, dblR)

		objSld = objShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
		objSld.Variable(DordaTra.EyeSolidComponentVariables.triXsectAlign).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

		objT = objShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
		objT.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
		objT.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles

		' Adds a UI behavior component only when the shape has none, so repeat calls reuse the
		' first one.
		If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
			objBehC = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
		Else
			objBehC = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
		End If
		objBehC.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triNoMove

		objShape.Update()
		objShape.ResetSizeBox()
		Return objShape

	End Function

#End Region

End Module
