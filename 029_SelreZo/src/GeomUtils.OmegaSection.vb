' Builds or reuses an extruded shape under the given parent and redraws its profile as a closed
' omega outline with wall thickness dblSpess and filleted corners. The shape is moved to the
' origin in X and Y but keeps its Z, and the profile is reset to the origin. Sizebox display and
' move behaviour are then set, and the shape is updated before its size box is reset.
Imports System.Math
Imports Ironcad
Imports Ironcad.Geometry
Imports System.Runtime.CompilerServices

Partial Module GeomUtils

    'Creates an omega section of the given specification inside of the given parent and places its
    'profile at the origin, keeping the shape's depth position
    Public Function CreateOmega(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblC As Double, ByVal dblD As Double, ByVal dblSpess As Double, ByVal dblLen As Double)
        Dim prof, eqn, shp, profShp, bldrShp, varcarrier, nwSizebox As Object
        Dim i As Integer
        Dim x As Double
        Dim y As Double
        Dim z As Double

        shp = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        shp = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        ' Reuses the parent's first shape when one exists, so calling this again on the same
        ' parent redraws that shape rather than adding another.
        If shp.Shapes.Count = 0 Then
            bldrShp = shp.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        Else : bldrShp = shp.Shapes.Item(1)
        End If
        InitializeSizebox(bldrShp, dblB, dblA, dblLen)
        ' Only z is kept, so the shape keeps its depth and is recentred in X and Y.
        GetShapePosition(bldrShp, x, y, z)
        SetShapePosition(bldrShp, 0, 0, z)
        SetShapeAnchorPosition(bldrShp, 0, 0, 0)
        bldrShp.name = "Steel"
        nwSizebox = bldrShp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        profShp = nwSizebox.Profile
        SetShapePosition(profShp, 0, 0, 0)
        ' The count is read once before the loop and Item(1) is removed each time, so every
        ' existing path is cleared even as the collection shrinks.
        For i = 1 To profShp.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            profShp.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(profShp.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
        Next
        prof = profShp.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        ' The outline runs from x 0 (web) to x dblA, with top flange length dblC and bottom flange
        ' length dblD. For A=50, B=100, C=20, D=20, Spess=5 it starts at (45, 65) and reaches y
        ' -65 at the bottom.
        prof.SetStartPoint(dblA - dblSpess, dblB / 2 + dblC - dblSpess)
        prof.AddLineTo(dblA - dblSpess, dblB / 2)
        prof.AddLineTo(0, dblB / 2)
        prof.AddLineTo(0, -dblB / 2)
        prof.AddLineTo(dblA - dblSpess, -dblB / 2)
        prof.AddLineTo(dblA - dblSpess, -dblB / 2 - dblD + dblSpess)
        prof.AddLineTo(dblA, -dblB / 2 - dblD + dblSpess)
        prof.AddLineTo(dblA, -dblB / 2 + dblSpess)
        prof.AddLineTo(dblSpess, -dblB / 2 + dblSpess)
        prof.AddLineTo(dblSpess, dblB / 2 - dblSpess)
        prof.AddLineTo(dblA, dblB / 2 - dblSpess)
        prof.AddLineTo(dblA, dblB / 2 + dblC - dblSpess)
        prof.AddLineTo(dblA - dblSpess, dblB / 2 + dblC - dblSpess)

        ' Every fillet has radius dblSpess/2 and is placed at an even index of the path.
        prof.AddFilletAt(2, dblSpess / 2)
        prof.AddFilletAt(4, dblSpess / 2)
        prof.AddFilletAt(6, dblSpess / 2)
        prof.AddFilletAt(8, dblSpess / 2)
        prof.AddFilletAt(12, dblSpess / 2)
        prof.AddFilletAt(14, dblSpess / 2)
        prof.AddFilletAt(16, dblSpess / 2)
        prof.AddFilletAt(18, dblSpess / 2)

        varcarrier = bldrShp.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        varcarrier.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        varcarrier.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = 2

        ' The UI behaviour component is added only if missing, so repeated calls reuse it.
        If bldrShp.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            eqn = bldrShp.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
        Else : eqn = bldrShp.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        eqn.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = 1

        ' The reset follows Update so it works on the rebuilt profile.
        bldrShp.Update()
        bldrShp.ResetSizeBox()

        CreateOmega = bldrShp
    End Function

End Module
