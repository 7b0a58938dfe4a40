' Builds a U-shaped steel section as an extruded shape under the first history component of
' Parent, and returns that shape. It reuses the existing shape or adds an extrude shape, then
' sizes it and places it. It then replaces the profile path with a closed U outline: flange length
' dblA along x, height dblB across y and thickness dblSpess. Last, it sets the size-box handles
' and locks movement, and only then calls Update and ResetSizeBox.
Imports System.Math
Imports INFRA.INFRA_Constants
Imports Declarations
Imports DordaTra


Partial Module GeomUtils

    '---------------------------------------------------------
    Function CreateU( _
                        ByVal Parent As Object, _
                        ByVal dblA As Double, _
                        ByVal dblB As Double, _
                        ByVal dblSpess As Double, _
                        ByVal dblLen As Double _
                                        )

        Dim lMainGroup As Object 'ComComponent
        Dim lMainSizeBox As Object 'ComSizeboxComponent
        Dim cmpProfileShape As Object '? cmpShape

        Dim cmpNewBody As Object 'ComBody Add 
        Dim cmpNewSizeBox As Object
        Dim cmpNewShape As Object

        Dim cmpBBSizeBox As Object
        Dim cmpBB As Object

        Dim prof_rot As Object 'profilo rotante

        Dim x As Double
        Dim y As Double
        Dim z As Double
        '
        Dim a As Integer
        Dim b As Integer




        lMainSizeBox = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' The shape is looked up and created under the first history component of Parent.
        lMainGroup = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' When a shape already exists, Item(1) is reused, so calling this again on the same parent
        ' rebuilds that shape instead of adding another.
        If lMainGroup.Shapes.Count = 0 Then
            cmpNewShape = lMainGroup.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            cmpNewShape = lMainGroup.Shapes.Item(1)
        End If

        Call InitializeSizebox(cmpNewShape, dblB, dblA, dblLen)
        ' Only z from the current position is kept, because the next call sets x and y to zero.
        Call GetShapePosition(cmpNewShape, x, y, z)

        With cmpNewShape
            Call SetShapePosition(cmpNewShape, 0, 0, z)
            Call SetShapeAnchorPosition(cmpNewShape, 0, 0, 0)
        End With

        cmpNewShape.name = "Steel"

        '        /* begin <Profilo ....>                                  */

        cmpProfileShape = cmpNewShape.Components(EyeShapeComponentTypes.triProfile).Item(1)

        prof_rot = cmpProfileShape.Profile
        Call SetShapePosition(prof_rot, 0, 0, 0)
        ' The count is read once, before the loop starts. Each pass removes the current first
        ' path, so the loop runs once for each path that existed.
        For a = 1 To prof_rot.Components(EyeShapeComponentTypes.triPath).Count
            prof_rot.Components(EyeShapeComponentTypes.triPath).Remove(prof_rot.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next a

        ' The outline starts at the top flange tip and runs counter-clockwise. For example, with
        ' A=50, B=100 and S=5, the outer corners are (0,±50) and (50,±50), and the inner web face
        ' is at x=5 between y=±45.
        With prof_rot.Components(EyeShapeComponentTypes.triPath).Add
            .SetStartPoint(dblA, dblB / 2)
            .AddLineTo(0, dblB / 2)
            .AddLineTo(0, -dblB / 2)
            .AddLineTo(dblA, -dblB / 2)
            .AddLineTo(dblA, -dblB / 2 + dblSpess)
            .AddLineTo(dblSpess, -dblB / 2 + dblSpess)
            .AddLineTo(dblSpess, dblB / 2 - dblSpess)
            .AddLineTo(dblA, dblB / 2 - dblSpess)
            .AddLineTo(dblA, dblB / 2)
            ' Fillets with radius equal to half the thickness go at path positions 2, 4, 8 and 10.
            ' With S=5, each radius is 2.5.
            .AddFilletAt(2, dblSpess / 2)
            .AddFilletAt(4, dblSpess / 2)
            .AddFilletAt(8, dblSpess / 2)
            .AddFilletAt(10, dblSpess / 2)

        End With
        '
        '       /* end <Profilo ...>                                  */
        '
        cmpBBSizeBox = cmpNewShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        ' Height handles are left visible, and the size box is shown as handles.
        cmpBBSizeBox.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        cmpBBSizeBox.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        '
        '       /* creo BOUNDING BOX Group                          */
        '
        If cmpNewShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            ' The same add-or-reuse pattern as the shape keeps a single behavior component across
            ' repeated calls.
            cmpBB = cmpNewShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            cmpBB = cmpNewShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        With cmpBB
            ' Interactive moving of the section is disabled.
            .Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
        End With
        '
        cmpNewShape.Update()
        cmpNewShape.ResetSizeBox()

        ' No return type is declared, so the shape comes back as Object.
        CreateU = cmpNewShape

    End Function

End Module
