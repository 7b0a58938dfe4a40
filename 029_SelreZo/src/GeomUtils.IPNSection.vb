Option Strict Off
Option Explicit On
Imports System.Math
Imports DordaTra

Partial Module GeomUtils

    '********************************************************************************************
    '*********************************Routines For I-Beam****************************************
    '********************************************************************************************

    '-------------------------------------------------------------------------
    ' Function: CreateIPN
    ' Description: Create I shape
    '-------------------------------------------------------------------------

    Function CreateIPN(ByVal Parent As Object, ByVal dblH As Double, _
                       ByVal dblB As Double, ByVal dblA As Double, _
                       ByVal dblE As Double, ByVal dblR As Double, _
                       ByVal dblR1 As Double, ByVal dblLen As Double) As Object

        Dim shSteelS As Object, shSteelT As Object
        Dim shTunnel As Object, shTubeobj As Object, shBox As Object
        Dim dblX As Double, dblY As Double, dblZ As Double
        Dim i As Integer, l As Double, m As Double


        shSteelS = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        shSteelS = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' Reusing the first existing shape lets repeated calls rebuild the same beam instead of
        ' stacking new ones.
        If shSteelS.Shapes.Count = 0 Then
            shTunnel = shSteelS.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            shTunnel = shSteelS.Shapes.Item(1)
        End If

        InitializeSizebox(shTunnel, dblB, dblH, dblLen)
        ' Only the current Z is kept; X and Y are reset to zero on the next line.
        GetShapePosition(shTunnel, dblX, dblY, dblZ)
        SetShapePosition(shTunnel, 0, 0, dblZ)
        SetShapeAnchorPosition(shTunnel, dblH, dblB, 0)
        shTunnel.name = "Steel"

        shTubeobj = shTunnel.Components(EyeShapeComponentTypes.triProfile).Item(1)
        shBox = shTubeobj.Profile
        SetShapePosition(shBox, dblH, dblB, 0)

        ' Count is read once when the loop starts, so removing Item(1) that many times empties the
        ' path collection before the new outline is drawn.
        For i = 1 To shBox.Components(EyeShapeComponentTypes.triPath).Count
            shBox.Components(EyeShapeComponentTypes.triPath).Remove _
                (shBox.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next i

        'rysowanie profilu

        m = dblE - (dblB / 4 * 0.14)
        ' m is the flange thickness at the tip and l the thickness at the web, with a slope of
        ' 0.14. For example, B=100, A=10, E=20 gives m=16.5 and l=22.8.
        l = m + ((dblB / 2 - dblA / 2) * 0.14)
        ' From here shBox refers to the new path, not the profile.
        shBox = shBox.Components(EyeShapeComponentTypes.triPath).Add()
        ' The outline starts at the top-left corner, is symmetric about both axes and ends back at
        ' its start point.
        shBox.SetStartPoint(-dblB / 2, dblH / 2)
        shBox.AddLineTo(dblB / 2, dblH / 2)
        shBox.AddLineTo(dblB / 2, dblH / 2 - (m))
        shBox.AddLineTo(dblA / 2, dblH / 2 - (0 + l))
        shBox.AddLineTo(dblA / 2, -dblH / 2 + (0 + l))
        shBox.AddLineTo(dblB / 2, -dblH / 2 + m)
        shBox.AddLineTo(dblB / 2, -dblH / 2)
        shBox.AddLineTo(-dblB / 2, -dblH / 2)
        shBox.AddLineTo(-dblB / 2, -dblH / 2 + (m))
        shBox.AddLineTo(-dblA / 2, -dblH / 2 + (0 + l))
        shBox.AddLineTo(-dblA / 2, dblH / 2 - (0 + l))
        shBox.AddLineTo(-dblB / 2, dblH / 2 - m)
        shBox.AddLineTo(-dblB / 2, dblH / 2)

        ' Radius dblR1 and radius dblR are placed in mirrored pairs around the outline.
        shBox.AddFilletAt(3, dblR1)
        shBox.AddFilletAt(5, dblR)
        shBox.AddFilletAt(7, dblR)
        shBox.AddFilletAt(9, dblR1)
        shBox.AddFilletAt(13, dblR1)
        shBox.AddFilletAt(15, dblR)
        shBox.AddFilletAt(17, dblR)
        shBox.AddFilletAt(19, dblR1)


        With shTunnel.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
            .Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
            .Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        End With
        If shTunnel.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            shSteelT = shTunnel.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            shSteelT = shTunnel.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        ' The beam cannot be dragged, but it keeps its size handles.
        shSteelT.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        ' The shape is updated before the size box is reset, so the reset follows the new profile.
        shTunnel.Update
        shTunnel.ResetSizeBox

        CreateIPN = shTunnel

    End Function


End Module
