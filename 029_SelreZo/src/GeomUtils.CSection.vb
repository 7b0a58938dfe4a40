' Builds or rebuilds a lipped C-section extrusion inside the first history component of Parent and
' returns the extruded shape. The shape is reused if one already exists. It is sized from the
' section dimensions and length, placed at zero X and Y, and given a fresh closed profile path
' with rounded corners. Its size box is set to show handles and moving is blocked before it is
' updated and returned.
Imports DordaTra
Imports VB = Microsoft.VisualBasic

Partial Module GeomUtils

    Public Function CreateC(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblC As Double, ByVal dblSpess As Double, ByVal dblLen As Double)

        Dim rootPart As Object 'IDispatch
        Dim oFoot As Object 'IDispatch
        Dim oBaseSketch As Object 'IDispatch
        Dim oBProf As Object 'IDispatch
        Dim oBLines As Object 'IDispatch
        Dim oVariable As Object 'IDispatch
        Dim x As Integer
        Dim oBehavior As Object
        Dim dblX As Double, dblY As Double, dblZ As Double

        rootPart = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        rootPart = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' Only an empty part gets a new extrude shape, so repeated calls reshape the first
        ' existing shape instead of adding more.
        If rootPart.Shapes.Count = 0 Then
            oFoot = rootPart.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            oFoot = rootPart.Shapes.Item(1)
        End If

        Call Utils.InitializeSizebox(oFoot, dblB, dblA, dblLen)
        ' The current Z is read back so that only X and Y are reset to zero.
        Call Utils.GetShapePosition(oFoot, dblX, dblY, dblZ)
        Call Utils.SetShapePosition(oFoot, 0, 0, dblZ)
        Call Utils.SetShapeAnchorPosition(oFoot, 0, 0, 0)
        oFoot.name = "Steel"

        oBaseSketch = oFoot.Components(EyeShapeComponentTypes.triProfile).Item(1)
        oBProf = oBaseSketch.Profile
        Call Utils.SetShapePosition(oBProf, 0, 0, 0)

        ' The count is taken once at the start and Item(1) is removed each pass, so every existing
        ' path is cleared before the new outline is drawn.
        For x = 1 To oBProf.Components(EyeShapeComponentTypes.triPath).Count
            oBProf.Components(EyeShapeComponentTypes.triPath).Remove(oBProf.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next

        oBLines = oBProf.Components(EyeShapeComponentTypes.triPath).Add

        ' The outline is one closed loop: outer edge, then inner edge at thickness dblSpess. The
        ' web lies along x=0 and is centred on y=0. For example, with A=50, B=100, C=15 and S=2,
        ' the outer corners are (50,50), (0,50), (0,-50) and (50,-50), and the top lip runs from
        ' y=35 to y=50.
        oBLines.SetStartPoint(dblA, dblB / 2 - dblC)
        oBLines.AddLineTo(dblA, dblB / 2)
        oBLines.AddLineTo(0, dblB / 2)
        oBLines.AddLineTo(0, -dblB / 2)
        oBLines.AddLineTo(dblA, -dblB / 2)
        oBLines.AddLineTo(dblA, -dblB / 2 + dblC)

        ' The inner edge starts here, offset inward by dblSpess from the web and the flanges.
        oBLines.AddLineTo(dblA - dblSpess, -dblB / 2 + dblC)
        oBLines.AddLineTo(dblA - dblSpess, -dblB / 2 + dblSpess)
        oBLines.AddLineTo(dblSpess, -dblB / 2 + dblSpess)
        oBLines.AddLineTo(dblSpess, dblB / 2 - dblSpess)
        oBLines.AddLineTo(dblA - dblSpess, dblB / 2 - dblSpess)
        oBLines.AddLineTo(dblA - dblSpess, dblB / 2 - dblC)
        oBLines.AddLineTo(dblA, dblB / 2 - dblC)

        ' Every fillet uses a radius of half the wall thickness.
        oBLines.AddFilletAt(2, dblSpess / 2)
        oBLines.AddFilletAt(4, dblSpess / 2)
        oBLines.AddFilletAt(6, dblSpess / 2)
        oBLines.AddFilletAt(8, dblSpess / 2)
        oBLines.AddFilletAt(12, dblSpess / 2)
        oBLines.AddFilletAt(14, dblSpess / 2)
        oBLines.AddFilletAt(16, dblSpess / 2)
        oBLines.AddFilletAt(18, dblSpess / 2)

        oVariable = oFoot.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        oVariable.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        oVariable.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles

        If oFoot.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            oBehavior = oFoot.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            oBehavior = oFoot.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        oBehavior.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        ' The shape is updated after the profile and settings change, and then its size box is
        ' reset.
        oFoot.Update()
        oFoot.ResetSizeBox()

        Return oFoot

    End Function

End Module
