' Builds or refreshes a channel-shaped extruded steel part inside the first history component of
' Parent, using height H, flange width B, web extent A, flange thickness E, fillet radii R and R1,
' and length Len. If the component already has a shape, the first one is reused, so a repeat call
' rewrites that same part instead of adding a new one. Its size box and position are set, its
' profile paths are replaced by one freshly drawn closed outline, and handles and the no-move
' behavior are configured. The part is then updated, its size box is reset and it is returned.
Imports DordaTra

Partial Friend Module GeomUtils

    Public Function CreateUPE(ByVal Parent As Object, ByVal dblH As Double, ByVal dblB As Double, ByVal dblA As Double, ByVal dblE As Double, ByVal dblR As Double, ByVal dblR1 As Double, ByVal dblLen As Double)
        '================================================================
        '   Create a UPE
        '================================================================
        Dim gAssembly As Object, gPart As Object
        Dim objPart As Object, gSizeBOx As Object
        Dim lPofilecomp As Object, gProfile As Object
        Dim j As Integer
        Dim dblx As Double, dBLY As Double, dblZ As Double

        ' Creation de l'assemblage dans le parent
        gAssembly = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        gAssembly = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        If gAssembly.Shapes.Count = 0 Then
            gPart = gAssembly.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            gPart = gAssembly.Shapes.Item(1)
        End If

        Utils.InitializeSizebox(gPart, dblB, dblH, dblLen)
        ' GetShapePosition fills the three doubles so the existing Z is kept while X and Y are
        ' reset to zero; the anchor is then placed from H and B.
        Utils.GetShapePosition(gPart, dblx, dBLY, dblZ)
        Utils.SetShapePosition(gPart, 0.0, 0.0, dblZ)
        Utils.SetShapeAnchorPosition(gPart, dblH, dblB, 0.0)

        'rename shape name
        gPart.name = "Steel"

        ' Set the profile
        gSizeBOx = gPart.Components(EyeShapeComponentTypes.triProfile).Item(1)
        gProfile = gSizeBOx.Profile
        Utils.SetShapePosition(gProfile, dblH, dblB, 0.0)

        ' The upper bound is read once before the loop, and each pass removes whatever path is now
        ' first, so every existing path is cleared; with no paths the loop body never runs.
        For j = 1 To gProfile.Components(EyeShapeComponentTypes.triPath).Count
            gProfile.Components(EyeShapeComponentTypes.triPath).Remove(gProfile.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next j
        lPofilecomp = gProfile.Components(EyeShapeComponentTypes.triPath).Add
        With lPofilecomp
            ' The web spans x = 0 to A and the flanges span x = 0 to B with thickness E. Example:
            ' H = 100, B = 50, A = 5, E = 8 gives (0,50), (50,50), (50,42), (5,42), (5,-42),
            ' (50,-42), (50,-50), (0,-50) and back to (0,50).
            .SetStartPoint(0, dblH / 2)
            .AddLineTo(dblB, dblH / 2)
            .AddLineTo(dblB, dblH / 2 - dblE)
            .AddLineTo(dblA, dblH / 2 - dblE)
            .AddLineTo(dblA, -dblH / 2 + dblE)
            .AddLineTo(dblB, -dblH / 2 + dblE)
            .AddLineTo(dblB, -dblH / 2)
            .AddLineTo(0, -dblH / 2)
            .AddLineTo(0, dblH / 2)
            '
            .AddFilletAt(3, dblR1)
            .AddFilletAt(5, dblR)
            .AddFilletAt(7, dblR)
            .AddFilletAt(9, dblR1)
            '
        End With
        With gPart.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
            ' A value of zero keeps the height handles visible, and the size box is displayed as
            ' handles.
            .Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
            .Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        End With

        ' The behavior component is reused when present, so repeat calls never add a second one
        ' before no-move is set.
        If gPart.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objPart = gPart.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objPart = gPart.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        objPart.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        'Update the shape
        gPart.Update()
        ' Update applies the new profile before the size box is reset to fit it. The function
        ' declares no return type, so the part comes back as Object.
        gPart.ResetSizeBox()

        Return gPart
    End Function

End Module
