' Builds or reuses an extruded shape on the parent's history part and gives it a closed T-shaped
' outline: a flange of width dblA along y=0 with a thin stem rising to height dblB. The sizebox
' and anchor are set from dblA, dblB and dblLen, and old profile paths are cleared. A new
' eight-segment contour is then drawn and its corners rounded. Finally the sizebox handles and
' move behavior are set, and the shape is updated and returned.
Imports DordaTra
Imports CX_ICAOCommon
Imports IProMain
Imports IProGetICOpenDialogs

Partial Module GeomUtils

    Public Function CreateTArr(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblE As Double, ByVal dblR As Double, ByVal dblR1 As Double, ByVal dblR2 As Double, ByVal dblF As Double, ByVal dblLen As Double)

        Dim oST As Object
        Dim oPart As Object
        Dim oProfComp As Object
        Dim oProfile As Object
        Dim oCont As Object
        Dim oSizebox As Object
        Dim oBehavior As Object
        Dim dblCX As Double, dblCY As Double, dblCZ As Double
        Dim dblH As Double, dblH1 As Double, dblH2 As Double
        Dim dblF1 As Double, dblF2 As Double, dblY As Double

        ' A non-positive dblF makes the second flange thickness equal dblE, so a caller can pass 0
        ' for a symmetric section.
        If dblF <= 0 Then dblF = dblE

        '### generate solid arr
        oPart = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        oPart = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        ' Reuses the first existing shape, so a repeated call reshapes it instead of adding
        ' another.
        If oPart.Shapes.Count = 0 Then
            oST = oPart.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        Else
            oST = oPart.Shapes.Item(1)
        End If
        Utils.InitializeSizebox(oST, dblA, dblB, dblLen)
        Utils.GetShapePosition(oST, dblCX, dblCY, dblCZ)
        ' Keeps the shape's current Z while moving X and Y to the origin.
        Utils.SetShapePosition(oST, 0, 0, dblCZ)
        Utils.SetShapeAnchorPosition(oST, dblA, dblB, 0)
        oST.name = "Steel"

        'add profile of arr
        oProfComp = oST.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        oProfile = oProfComp.Profile
        Utils.SetShapePosition(oProfile, dblA, dblB, 0)

        ' Count is read once and each pass removes the current first path, so every old path is
        ' gone before the new contour is added.
        For i As Integer = 1 To oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
        Next

        'fillet radiuses (left flange)
        dblH = dblE - dblB / 2 * 0.02
        ' Example with dblA=200, dblB=100 and dblE=dblF=10: dblH = 10 - 1 = 9, dblH2 = 9 + 1.8 =
        ' 10.8, dblH1 = 9, dblY = 10.8 and dblF2 = 10 - 1 = 9.
        dblH2 = dblH + (dblB - dblE) * 0.02
        dblF1 = dblE - dblA / 4 * 0.02

        'fillet radiuses (right flange)
        dblH1 = dblF - dblB / 2 * 0.02
        dblY = dblH1 + (dblB - dblE) * 0.02
        dblF2 = dblF - dblA / 4 * 0.02

        ' With those numbers the outline crosses the stem top from x=-4.5 to 4.5 at y=100, drops
        ' to (5.4, 10.8), runs out to (100, 9), then down to the base. It crosses y=0 and climbs
        ' the mirrored side back to the start point.
        oCont = oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add  '=== add start line
        oCont.SetStartPoint(-dblH / 2, dblB) '=== set start point
        oCont.AddLineTo(dblH / 2, dblB) '=== add line to
        oCont.AddLineTo(dblH2 / 2, dblY) '=== add line to
        oCont.AddLineTo(dblA / 2, dblF2) '=== add line to
        oCont.AddLineTo(dblA / 2, 0) '=== add line to
        oCont.AddLineTo(-dblA / 2, 0) '=== add line to
        oCont.AddLineTo(-dblA / 2, dblF2) '=== add line to
        oCont.AddLineTo(-dblH2 / 2, dblY) '=== add line to
        oCont.AddLineTo(-dblH / 2, dblB)

        '=== add fillet twin  ----
        If dblR1 > 0 And dblR2 > 0 Then
            oCont.AddFilletAt(1, dblR2)
            oCont.AddFilletAt(3, dblR2)
            oCont.AddFilletAt(5, dblR)
            oCont.AddFilletAt(7, dblR1)
            oCont.AddFilletAt(11, dblR1)
            oCont.AddFilletAt(13, dblR)
        Else
            oCont.AddFilletAt(3, dblR)
            oCont.AddFilletAt(9, dblR)
        End If
        oSizebox = oST.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        oSizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        oSizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles  '#2

        If oST.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            oBehavior = oST.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
        Else
            oBehavior = oST.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        oBehavior.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveInSpace

        ' Update applies the new profile before ResetSizeBox runs on the rebuilt shape.
        oST.Update()
        oST.ResetSizeBox()

        CreateTArr = oST
    End Function

End Module
