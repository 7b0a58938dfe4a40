' Builds a hollow rectangular section as an extruded shape whose profile holds two closed, centred
' rectangular paths with rounded corners: an outer outline dblL by dblL1 and an inner one inset by
' the wall thickness dblS. The first shape under the parent's history component is reused, or an
' extrude shape is added if there is none. The shape is then sized to dblL by dblL1 by dblLen and
' moved to the origin in X and Y while keeping its Z. Its profile paths are replaced, handles and
' move behaviour are set, and the shape is updated and returned.
Partial Module GeomUtils

    Public Function CreateRettCavo(ByVal Parent As Object, ByVal dblL As Double, ByVal dblL1 As Double, ByVal dRInt As Double, ByVal dRExt As Double, ByVal dblS As Double, ByVal dblLen As Double) As Object
        Dim bRound As Boolean = True
        ' Explicit radii are used only when both are positive; otherwise both corner radii are
        ' derived from dblS.
        If dRInt <= 0 Or dRExt <= 0 Then bRound = False

        Dim startPointX As Double
        Dim startPointY As Double
        Dim startPointZ As Double

        Dim tmpProfile As Object
        Dim tmpParent As Object
        Dim tmpCurve As Object
        Dim tmpSizebox As Object
        Dim tmpMoveBeh As Object
        Dim tmpSizeboxVar As Object
        Dim tmpFilletBeh As Object

        tmpParent = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        tmpParent = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        If tmpParent.Shapes.Count = 0 Then
            tmpSizebox = tmpParent.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        Else
            tmpSizebox = tmpParent.Shapes.Item(1)
        End If

        Utils.InitializeSizebox(tmpSizebox, dblL, dblL1, dblLen)
        Utils.GetShapePosition(tmpSizebox, startPointX, startPointY, startPointZ)
        ' Only X and Y are reset; the Z read back on the previous line is kept.
        Utils.SetShapePosition(tmpSizebox, 0, 0, startPointZ)
        Utils.SetShapeAnchorPosition(tmpSizebox, dblL, dblL1, 0)
        tmpSizebox.name = "Steel"

        tmpSizeboxVar = tmpSizebox.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        tmpProfile = tmpSizeboxVar.Profile
        Utils.SetShapePosition(tmpProfile, dblL, dblL1, 0)

        Dim i As Integer
        ' The upper bound is read once, and Item(1) is removed on each pass, so every existing
        ' path is cleared whatever the starting count.
        For i = 1 To tmpProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            tmpProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove _
                (tmpProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
        Next

        tmpCurve = tmpProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        ' The outer rectangle is centred on the profile origin, e.g. dblL=100, dblL1=50 gives
        ' corners at (±50, ±25).
        tmpCurve.SetStartPoint(-dblL / 2, dblL1 / 2)
        tmpCurve.AddLineTo(dblL / 2, dblL1 / 2)
        tmpCurve.AddLineTo(dblL / 2, -dblL1 / 2)
        tmpCurve.AddLineTo(-dblL / 2, -dblL1 / 2)
        tmpCurve.AddLineTo(-dblL / 2, dblL1 / 2)

        If Not bRound Then
            ' With dblS=2 the outer radius is 3 and the inner radius on the inner path is 3-2=1,
            ' so both corners share one centre and the wall stays dblS thick.
            tmpCurve.AddFilletAt(1, dblS * 1.5)
            tmpCurve.AddFilletAt(3, dblS * 1.5)
            tmpCurve.AddFilletAt(5, dblS * 1.5)
            tmpCurve.AddFilletAt(7, dblS * 1.5)
        Else
            tmpCurve.AddFilletAt(1, dRExt)
            tmpCurve.AddFilletAt(3, dRExt)
            tmpCurve.AddFilletAt(5, dRExt)
            tmpCurve.AddFilletAt(7, dRExt)
        End If

        tmpCurve = tmpProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        ' Each side is inset by dblS, so dblL=100, dblL1=50, dblS=2 gives inner corners at (±48,
        ' ±23).
        tmpCurve.SetStartPoint(-(dblL / 2) + dblS, dblL1 / 2 - dblS)
        tmpCurve.AddLineTo(dblL / 2 - dblS, dblL1 / 2 - dblS)
        tmpCurve.AddLineTo(dblL / 2 - dblS, -(dblL1 / 2) + dblS)
        tmpCurve.AddLineTo(-(dblL / 2) + dblS, -(dblL1 / 2) + dblS)
        tmpCurve.AddLineTo(-(dblL / 2) + dblS, dblL1 / 2 - dblS)

        If Not bRound Then
            tmpCurve.AddFilletAt(1, dblS * 1.5 - dblS)
            tmpCurve.AddFilletAt(3, dblS * 1.5 - dblS)
            tmpCurve.AddFilletAt(5, dblS * 1.5 - dblS)
            tmpCurve.AddFilletAt(7, dblS * 1.5 - dblS)
        Else
            tmpCurve.AddFilletAt(1, dRInt)
            tmpCurve.AddFilletAt(3, dRInt)
            tmpCurve.AddFilletAt(5, dRInt)
            tmpCurve.AddFilletAt(7, dRInt)
        End If

        ' This fetches the same size-box component already read into tmpSizeboxVar.
        tmpFilletBeh = tmpSizebox.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
        tmpFilletBeh.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        tmpFilletBeh.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triHandles

        ' Add move to override sectionable
        If tmpSizebox.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            tmpMoveBeh = tmpSizebox.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add()
        Else
            tmpMoveBeh = tmpSizebox.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' The existing UI behaviour is reused if present, so repeated calls do not add extra ones.
        tmpMoveBeh.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triNoMove

        ' Update runs before ResetSizeBox, so the box is reset against the rebuilt profile.
        tmpSizebox.Update()
        tmpSizebox.ResetSizeBox()

        CreateRettCavo = tmpSizebox
    End Function

End Module
