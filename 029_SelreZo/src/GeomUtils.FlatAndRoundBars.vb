Imports DordaTra

Partial Module GeomUtils

    ''' <summary>
    ''' Builds or reshapes a rectangular bar of dblL by dblS and length dblLen under Parent, and
    ''' returns its block. Parent must already hold a component of the cast type, since Item(1) is
    ''' read without a check.
    ''' </summary>
    Function CreateRett(ByVal Parent As Object, ByVal dblL As Double, _
                            ByVal dblS As Double, ByVal dblLen As Double) As Object

        Dim sbParentBox As Object
        Dim sbBox As Object
        Dim shpBlocco As Object
        Dim prflBlocco As Object
        Dim ndxProfile As Integer
        Dim shpSteel As Object
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim varDepth As Object

        sbParentBox = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        sbParentBox = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ''The regular section bar will be created in its own sizebox.
        If sbParentBox.Shapes.Count = 0 Then
            ' The first child shape is reused when one exists, so calling this again reshapes the
            ' same block instead of adding another.
            sbBox = sbParentBox.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            sbBox = sbParentBox.Shapes.Item(1)
        End If

        ''Init the sizebox for the section bar
        InitializeSizebox(sbBox, dblL, dblS, dblLen)

        ''Position the sizebox's bottom-left point
        ''to (0,0,0) of the sizebox's Parent Sizebox
        Call GetShapePosition(sbBox, dblX, dblY, dblZ)
        ' Only X and Y are reset; the current Z is kept.
        Call SetShapePosition(sbBox, 0, 0, dblZ)

        ''The anchor acquire the UI position, so
        ''set the anchor bottom-left to (0,0,0)
        Call SetShapeAnchorPosition(sbBox, dblL, dblS, 0)

        sbBox.name = "Steel"

        shpBlocco = sbBox.Components(EyeShapeComponentTypes.triProfile).Item(1)
        prflBlocco = shpBlocco.Profile

        Call SetShapePosition(prflBlocco, dblL, dblS, 0)

        ' The For bound is read once, so removing Item(1) that many times clears every old linear
        ' component, and an empty profile skips the loop.
        For ndxProfile = 1 To prflBlocco.Components(EyeShapeComponentTypes.triPath).Count
            prflBlocco.Components(EyeShapeComponentTypes.triPath).Remove(prflBlocco.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next


        ' The rectangle is centred on the profile origin and closes by returning to its start
        ' point; for example dblL = 40 and dblS = 20 give corners at (±20, ±10).
        shpSteel = prflBlocco.Components(EyeShapeComponentTypes.triPath).Add
        Call shpSteel.SetStartPoint(-dblL / 2, dblS / 2)

        Call shpSteel.AddLineTo(dblL / 2, dblS / 2)

        Call shpSteel.AddLineTo(dblL / 2, -dblS / 2)

        Call shpSteel.AddLineTo(-dblL / 2, -dblS / 2)

        Call shpSteel.AddLineTo(-dblL / 2, dblS / 2)

        varDepth = sbBox.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        varDepth.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        varDepth.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles

        ' An existing behavior component is reused, so repeated calls do not stack move behaviors.
        If sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            shpBlocco = sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            shpBlocco = sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        ''This component behavior is used to associate a move behavior to the component
        ''in order to allow the drag of the component using the mousedown event.
        shpBlocco.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        ' Update runs after every edit, before the size box is reset.
        Call sbBox.Update()
        sbBox.ResetSizeBox()

        Return sbBox

    End Function

    ''' <summary>
    ''' Builds or reshapes a round bar of diameter dblD and length dblLen under Parent, with the
    ''' same reuse rules and preconditions as CreateRett.
    ''' </summary>
    Function CreateTondo(ByVal Parent As Object, ByVal dblD As Double, ByVal dblLen As Double) As Object


        Dim sbParentBox As Object
        Dim sbBox As Object
        Dim shpBlocco As Object
        Dim prflBlocco As Object
        Dim ndxProfile As Integer
        Dim shpSteel As Object
        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim varDepth As Object

        ''2^ LEVEL
        sbParentBox = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        sbParentBox = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ''The regular section bar will be created in its own sizebox.
        If sbParentBox.Shapes.Count = 0 Then
            sbBox = sbParentBox.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            sbBox = sbParentBox.Shapes.Item(1)
        End If

        ''Init the sizebox for the section bar
        InitializeSizebox(sbBox, dblD, dblD, dblLen)

        ''Position the sizebox's bottom-left point
        ''to (0,0,0) of the sizebox's Parent Sizebox
        Call GetShapePosition(sbBox, dblX, dblY, dblZ)
        Call SetShapePosition(sbBox, 0, 0, dblZ)

        ''The anchor acquire the UI position, so
        ''set the anchor bottom-left to (0,0,0)
        Call SetShapeAnchorPosition(sbBox, dblD / 2, dblD / 2, 0)

        sbBox.name = "Steel"

        shpBlocco = sbBox.Components(EyeShapeComponentTypes.triProfile).Item(1)
        prflBlocco = shpBlocco.Profile

        ' With the profile at (dblD / 2, dblD / 2), a circle of radius dblD / 2 spans 0 to dblD on
        ' both axes; for example dblD = 30 gives a radius of 15.
        Call SetShapePosition(prflBlocco, dblD / 2, dblD / 2, 0)

        For ndxProfile = 1 To prflBlocco.Components(EyeShapeComponentTypes.triPath).Count
            prflBlocco.Components(EyeShapeComponentTypes.triPath).Remove(prflBlocco.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next


        shpSteel = prflBlocco.Components(EyeShapeComponentTypes.triPath).Add
        Call shpSteel.SetStartPoint(0, 0)

        Call shpSteel.AddEllipse(0, 0, dblD / 2)

        varDepth = sbBox.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        varDepth.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        varDepth.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles

        If sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            shpBlocco = sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            shpBlocco = sbBox.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        ''This component behavior is used to associate a move behavior to the component
        ''in order to allow the drag of the component using the mousedown event.
        shpBlocco.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove

        Call sbBox.Update()
        sbBox.ResetSizeBox()

        Return sbBox

    End Function

End Module
