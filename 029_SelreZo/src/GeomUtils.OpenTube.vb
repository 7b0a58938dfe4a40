' Builds an open rectangular steel tube as an extruded shape under the given parent, reusing the
' first shape of the parent's first history component if there is one. The shape's size box is set
' and placed first. Its profile paths are then cleared and replaced by one closed outline that has
' a slot along one side, and chosen corners of that outline are filleted. Finally the size-box
' handles and a no-move UI behavior are set, and the shape is updated and returned.
Imports DesignCAD = DordaTra
Imports System.Math

Partial Module GeomUtils
#Region "Tubi"
    Function CreateTubOpen(ByVal Parent As Object, ByVal dblA As Double, ByVal dblB As Double, ByVal dblSpess As Double, ByVal dblLen As Double)


        Dim mBox, mSketch, mFace, mComponent
        Dim dblPosX, dblPosY, dblPosZ As Double
        ' Half the inner height. With it, the slot on the x = dblA side spans from -dblB/2 +
        ' dblRaggio to dblB/2 - dblRaggio, which is 2*dblSpess wide. For example, dblB = 40 and
        ' dblSpess = 3 give 17, so the slot runs from y = -3 to 3.
        Dim dblRaggio As Double = (dblB - (dblSpess * 2)) / 2

        mSketch = Parent.Components(DesignCAD.EyeShapeComponentTypes.triHistory).Item(1)
        mSketch = Parent.Components(DesignCAD.EyeShapeComponentTypes.triHistory).Item(1)
        ' Reuses the first existing shape, so a repeated call rebuilds that shape instead of
        ' adding another one.
        If mSketch.Shapes.Count = 0 Then
            mBox = mSketch.Shapes(DesignCAD.EyeShapeTypes.triExtrudeShape).Add
        Else
            mBox = mSketch.Shapes.Item(1)
        End If

        InitializeSizebox(mBox, dblB, dblA, dblLen)
        ' Only the Z position read here is kept. X and Y are forced to zero and the anchor is set
        ' to the origin.
        GetShapePosition(mBox, dblPosX, dblPosY, dblPosZ)
        SetShapePosition(mBox, 0, 0, dblPosZ)
        SetShapeAnchorPosition(mBox, 0, 0, 0)

        mBox.name = "Steel"
        mFace = mBox.Components(DesignCAD.EyeShapeComponentTypes.triProfile).Item(1)

        Dim mEdgeEnumerator As Integer
        mComponent = mFace.Profile

        SetShapePosition(mComponent, 0, 0, 0)
        ' The upper bound is evaluated once, so removing Item(1) that many times empties the path
        ' list while the remaining indices shift down.
        For mEdgeEnumerator = 1 To mComponent.Components(DesignCAD.EyeShapeComponentTypes.triPath).Count
            mComponent.Components(DesignCAD.EyeShapeComponentTypes.triPath).Remove(mComponent.Components(DesignCAD.EyeShapeComponentTypes.triPath).Item(1))

        Next


        'Create the sketch Up
        Dim mProfile
        mProfile = mComponent.Components(DesignCAD.EyeShapeComponentTypes.triPath).Add
        ' The outline starts on the slot side and goes around the outer rectangle (x from 0 to
        ' dblA, y = ±dblB/2). It comes back around the inner wall, offset by dblSpess, and ends at
        ' its start point, leaving two lips that frame the slot.
        mProfile.SetStartPoint(dblA, dblB / 2 - dblRaggio)
        mProfile.AddLineTo(dblA, dblB / 2)
        mProfile.AddLineTo(0, dblB / 2)
        mProfile.AddLineTo(0, -dblB / 2)
        mProfile.AddLineTo(dblA, -dblB / 2)
        mProfile.AddLineTo(dblA, -dblB / 2 + dblRaggio)
        mProfile.AddLineTo(dblA - dblSpess, -dblB / 2 + dblRaggio)
        mProfile.AddLineTo(dblA - dblSpess, -dblB / 2 + dblSpess)
        mProfile.AddLineTo(dblSpess, -dblB / 2 + dblSpess)
        mProfile.AddLineTo(dblSpess, dblB / 2 - dblSpess)
        mProfile.AddLineTo(dblA - dblSpess, dblB / 2 - dblSpess)
        mProfile.AddLineTo(dblA - dblSpess, dblB / 2 - dblRaggio)
        mProfile.AddLineTo(dblA, dblB / 2 - dblRaggio)

        ' Rounds eight corners with radius dblSpess/2. These indices refer to the point order
        ' above, so they must be revised if that order changes.
        mProfile.AddFilletAt(2, dblSpess / 2)
        mProfile.AddFilletAt(4, dblSpess / 2)
        mProfile.AddFilletAt(6, dblSpess / 2)
        mProfile.AddFilletAt(8, dblSpess / 2)
        mProfile.AddFilletAt(12, dblSpess / 2)
        mProfile.AddFilletAt(14, dblSpess / 2)
        mProfile.AddFilletAt(16, dblSpess / 2)
        mProfile.AddFilletAt(18, dblSpess / 2)

        Dim mSizebox, mBehavior

        mSizebox = mBox.Components(DesignCAD.EyeShapeComponentTypes.triSizeBox).Item(1)
        mSizebox.Variable(DesignCAD.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        mSizebox.Variable(DesignCAD.EyeSizeboxComponentVariables.triDisplayType).Value = DesignCAD.EyeSizeboxDisplayTypes.triHandles

        ' Reuses an existing UI behavior component if present, then locks the shape against
        ' moving.
        If mBox.Components(DesignCAD.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            mBehavior = mBox.Components(DesignCAD.EyeShapeComponentTypes.triUIBehavior).Add
        Else
            mBehavior = mBox.Components(DesignCAD.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        mBehavior.Variable(DesignCAD.EyeBehaviorComponentVariables.triMoveControl).Value = DesignCAD.EyeMoveBehaviorTypes.triNoMove

        ' The shape is updated after all edits and before its size box is reset.
        mBox.Update()
        mBox.ResetSizeBox()

        CreateTubOpen = mBox

    End Function
#End Region

End Module
