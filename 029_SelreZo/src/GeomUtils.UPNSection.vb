' Builds a channel-shaped steel section as an extruded shape inside the parent's first history
' part, reusing that part's first shape if one exists. The shape is sized and positioned, then its
' size-box profile is emptied and redrawn as one closed outline with filleted corners. Finally the
' size-box handles are shown, moving is blocked through a behavior component, and the updated
' shape is returned.
Imports Ironcad
Imports Ironcad.Collaboration
Imports Ironcad.Action
Imports Ironcad.Draw
Imports IronCAD_Interface
Imports System.Runtime.InteropServices.Marshal


Partial Module GeomUtils

#Region "Laminati di acciaio"

    Public Function CreateUPN(ByVal Parent As Object, ByVal dblH As Double, ByVal dblB As Double, ByVal dblA As Double, ByVal dblE As Double, ByVal dblR As Double, ByVal dblR1 As Double, ByVal dblLen As Double)

        Dim dblBevelDepth As Double
        Dim dblGap As Double
        Dim oRibbitShape As Object
        Dim oShape As Object
        Dim oPart As Object
        Dim oComp As Object
        Dim oLine As Object

        ' 'Albero Part1

        oPart = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        oPart = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        ' Reusing the existing shape means a repeated call rebuilds the same section instead of
        ' adding a second extrusion.
        If oPart.Shapes.Count = 0 Then
            oShape = oPart.Shapes.Add(DordaTra.EyeShapeTypes.triExtrudeShape)
        Else
            oShape = oPart.Shapes.Item(1)
        End If
        InitializeSizebox(oShape, dblB, dblH, dblLen)
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Call GetShapePosition(oShape, dblX, dblY, dblZ)
        ' Only X and Y are reset to zero; the current Z is read first so it is kept.
        Call SetShapePosition(oShape, 0.0, 0.0, dblZ)

        Call SetShapeAnchorPosition(oShape, dblH, dblB, 0.0)

        oShape.name = "Steel"
        Dim lngLines As Integer
        Dim oProfile As Object
        Dim oSizeboxComponent As Object

        oSizeboxComponent = oShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        oProfile = oSizeboxComponent.Profile

        Call SetShapePosition(oProfile, dblH, dblB, 0.0)
        ' The upper bound is evaluated once, and each pass removes Item(1), so every old path is
        ' removed.
        For lngLines = 1 To oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
        Next

        ' Flange inner gap is dblE minus 4% of dblB; with dblE=10 and dblB=100 it is 6, and with
        ' dblA=5 the bevel depth adds 95*0.08=7.6, giving 13.6.
        dblGap = (dblE - dblB / 2 * 0.08)
        dblBevelDepth = dblGap + (dblB - dblA) * 0.08
        ' The outline runs along the top flange, slopes in to the web at x=dblA, mirrors the
        ' bottom flange and closes at the start point.
        oLine = oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add()
        oLine.SetStartPoint(0, dblH / 2)
        oLine.AddLineTo(dblB, dblH / 2)
        oLine.AddLineTo(dblB, dblH / 2 - dblGap)
        oLine.AddLineTo(dblA, dblH / 2 - (0 + dblBevelDepth))
        oLine.AddLineTo(dblA, -dblH / 2 + (0 + dblBevelDepth))
        oLine.AddLineTo(dblB, -dblH / 2 + dblGap)
        oLine.AddLineTo(dblB, -dblH / 2)
        oLine.AddLineTo(0, -dblH / 2)
        oLine.AddLineTo(0, dblH / 2)
        ' Indices 3 and 9 take radius dblR1, while 5 and 7 take dblR.
        oLine.AddFilletAt(3, dblR1)
        oLine.AddFilletAt(5, dblR)
        oLine.AddFilletAt(7, dblR)
        oLine.AddFilletAt(9, dblR1)

        oComp = oShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        oComp.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        oComp.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles
        If oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            oRibbitShape = oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
        Else
            oRibbitShape = oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        oRibbitShape.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triNoMove
        ' Updating before ResetSizeBox lets the size box fit the redrawn profile.
        oShape.Update()
        oShape.ResetSizeBox()
        CreateUPN = oShape


    End Function

#End Region

End Module
