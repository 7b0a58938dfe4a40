Imports CX_ICAOCommon


Partial Module GeomUtils

    ''' <summary>
    ''' Builds an L section on Parent's cuboid and returns the shape. dblA is the vertical leg, dblB
    ''' the horizontal leg, dblE the thickness. For example, A=100, B=75, E=10 traces (0,100)
    ''' (10,100) (10,10) (75,10) (75,0) (0,0).
    ''' </summary>
    Function CreateL(Parent As Object, _
                 ByVal dblB As Double, _
                 ByVal dblA As Double, _
                 ByVal dblE As Double, _
                 ByVal dblR As Double, _
                 ByVal dblR1 As Double, _
                 ByVal dblLen As Double)
        '3/15/2012 - allow fillet on outboard corner for each leg of L section
        Dim oShape As Object
        Dim oSizebox As Object
        Dim oPart As Object
        Dim oProfile As Object
        Dim oCurve As Object
        Dim oVariable As Object
        Dim oBehavior As Object
        Dim i As Integer
        Dim dblStartX As Double
        Dim dblY As Double
        Dim dblZ As Double

        oSizebox = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        oSizebox = Parent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        ' Reuses an existing shape, so calling this again rebuilds the same part instead of adding
        ' another.
        If oSizebox.Shapes.Count = 0 Then
            oShape = oSizebox.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        Else
            oShape = oSizebox.Shapes.Item(1)
        End If

        'Initialize the sizebox
        InitializeSizebox(oShape, dblA, dblB, dblLen)

        'Set the shape position
        GetShapePosition(oShape, dblStartX, dblY, dblZ)
        ' Only the current Z is kept; X and Y go to zero, and the X and Y read above are not used.
        SetShapePosition(oShape, 0, 0, dblZ)
        SetShapeAnchorPosition(oShape, dblA, dblB, 0)

        '3/11/2011 - Earlier, it was named 2, for some reason! Changed to Steel so code can find it.
        oShape.name = "Steel"

        'get parametric part from cuboid
        oPart = oShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)

        'Set the profile
        oProfile = oPart.Profile

        ' Offset matches the anchor set on the shape, (dblA, dblB).
        SetShapePosition(oProfile, dblA, dblB, 0)

        'Remove existing segments
        For i = 1 To oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            ' Always removes Item(1), since each removal shifts the rest down; the loop count is
            ' fixed at its start.
            oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1))
        Next i

        oCurve = oProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        oCurve.SetStartPoint(0, dblA)       '0, A
        oCurve.AddLineTo(dblE, dblA)        'E, A
        oCurve.AddLineTo(dblE, dblE)        'E, dblE
        oCurve.AddLineTo(dblB, dblE)        'dblB, dblE
        oCurve.AddLineTo(dblB, 0)           'dblB, 0
        oCurve.AddLineTo(0, 0)              '0, 0
        oCurve.AddLineTo(0, dblA)           '0, A
        'Fillets
        If dblR1 > 0 Then
            oCurve.AddFilletAt(2, dblR1)
            oCurve.AddFilletAt(4, dblR)
            oCurve.AddFilletAt(6, dblR1)
        Else
            oCurve.AddFilletAt(3, dblR)
        End If

        'Set Sizebox characteristics
        oVariable = oShape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1) 'Get SizeBox

        oVariable.Variable(DordaTra.EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0

        oVariable.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = _
                                      DordaTra.EyeSizeboxDisplayTypes.triHandles

        'Create a behavior component
        If oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            oBehavior = oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
        Else
            oBehavior = oShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        'Move Behavior
        oBehavior.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = _
                                      DordaTra.EyeMoveBehaviorTypes.triMoveInSpace

        oShape.Update()
        oShape.ResetSizeBox()

        Return oShape 'Return the IPRO shape
    End Function

End Module
