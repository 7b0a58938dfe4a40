' Builds, or reuses, an extruded shape whose profile is a Z-shaped steel section, then sets up its
' size box and stops it from being moved. CreateZ takes the parent's first history assembly and
' reuses its first shape if one exists. It then sizes and positions the shape, redraws the profile
' path from scratch with rounded corners, and returns the shape.
Imports DordaTra
Imports GARSAVIKMain.Utility

Partial Module GeomUtils
#Region "Z"
    Public Function CreateZ(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblC As Double, ByVal dblSpess As Double, ByVal dblLen As Double) As Object
        Dim oshape As Object, SbdZ As Object, Profile As Object, oline As Object, oassembly As Object
        Dim xpos As Double, ypos As Double, zpos As Double
        oassembly = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        oassembly = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        ' Reusing the existing shape means repeated calls rebuild one shape instead of stacking
        ' new ones.
        If oassembly.Shapes.Count = 0 Then
            SbdZ = oassembly.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            SbdZ = oassembly.Shapes.Item(1)
        End If
        ' The second size equals the profile's x span, from -dblA+dblSpess to dblC; for example,
        ' A=50, C=20, t=3 gives 67.
        InitializeSizebox(SbdZ, dblB, dblA + dblC - dblSpess, dblLen)
        GetShapePosition(SbdZ, xpos, ypos, zpos)
        ' Only x and y are reset; the current z is kept.
        SetShapePosition(SbdZ, 0, 0, zpos)
        SetShapeAnchorPosition(SbdZ, 0, 0, 0)
        SbdZ.name = "Steel"
        Profile = SbdZ.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile
        SetShapePosition(Profile, 0, 0, 0)
        ' The count is fixed when the loop starts and Item(1) is removed each pass, so every old
        ' path is cleared.
        For i = 1 To Profile.Components(EyeShapeComponentTypes.triPath).Count
            Profile.Components(EyeShapeComponentTypes.triPath).Remove(Profile.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next
        oline = Profile.Components(EyeShapeComponentTypes.triPath).Add()
        ' The path traces the top flange, the web and the bottom flange, then returns to its start
        ' to close.
        oline.SetStartPoint(-dblA + dblSpess, dblB / 2)
        oline.AddLineTo(dblSpess, dblB / 2)
        oline.AddLineTo(dblSpess, -dblB / 2 + dblSpess)
        oline.AddLineTo(dblC, -dblB / 2 + dblSpess)
        oline.AddLineTo(dblC, -dblB / 2)
        oline.AddLineTo(0, -dblB / 2)
        oline.AddLineTo(0, dblB / 2 - dblSpess)
        oline.AddLineTo(-dblA + dblSpess, dblB / 2 - dblSpess)
        oline.AddLineTo(-dblA + dblSpess, dblB / 2)
        ' Corners are picked by index and rounded with a radius of half the thickness, e.g. 1.5
        ' for t=3.
        oline.AddFilletAt(2, dblSpess / 2)
        oline.AddFilletAt(4, dblSpess / 2)
        oline.AddFilletAt(8, dblSpess / 2)
        oline.AddFilletAt(10, dblSpess / 2)

        Dim SbdZSize = SbdZ.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        SbdZSize.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        SbdZSize.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        ' The behavior component is added only when absent, so reruns don't duplicate it.
        If SbdZ.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            oshape = SbdZ.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            oshape = SbdZ.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        oshape.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        ' The update runs after the profile edits so that the size box reset fits the new
        ' geometry.
        SbdZ.Update()
        SbdZ.ResetSizeBox()
        CreateZ = SbdZ

    End Function
#End Region

End Module
