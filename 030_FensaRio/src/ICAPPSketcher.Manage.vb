' Builds floor and roof slabs in the IronCAD scene as extruded rectangles and tags them with
' variable values that mark them as an architectural floor or roof. CreateFloorRoofPart adds a
' group shape under the parent's first group component and passes it to CreateFloorRoofIShape.
' That method has CreateFloorProfile add a profile shape beneath the group. CreateFloorProfile
' draws the floor's bounding rectangle, converted from m_iUnits into the page's length units, and
' extrudes it upward by the floor thickness. When built through CreateFloorRoofPart, both the
' profile and the enclosing group carry the same two tag values.
#Region "   Imports"

Imports DordaTra
Imports IronCAD.Automation
Imports ICAOCommon
Imports DimensionsCrtl

Imports System.Threading
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry

#End Region

Partial Public Class ICAppSketcher

#Region "CreateFloor Part/IShape"

    ''' <summary>
    ''' An iType of 0 tags the result as a floor, and any other value tags it as a roof. The
    ''' returned object is the new group shape, not the profile inside it.
    ''' </summary>
    Private Function CreateFloorRoofPart(ByVal objParent As Object, ByVal cFloor As Floor, ByVal iType As Integer) As Object

        Dim objPart As Object
        Dim objIShape As Object
        Dim objSolid As Object

        objPart = objParent.Components(EyeShapeComponentTypes.triGroup).Item(1)
        objIShape = objPart.Shapes(EyeShapeTypes.triGroupShape).Add()

        CreateFloorRoofIShape(objIShape, cFloor, iType)

        ' Count serves as a truth test. A nonzero count reuses the first existing variable
        ' component, and zero adds a new one.
        If (objIShape.Components(EyeShapeComponentTypes.triVariable).Count) Then
            objSolid = objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        Else
            objSolid = objIShape.Components(EyeShapeComponentTypes.triVariable).Add()
        End If
        objSolid.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
        If (iType = 0) Then
            objSolid.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAFloor"
        Else
            objSolid.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIARoof"
        End If

        Return objIShape

    End Function

    ''' <summary>
    ''' The profile is added inside objPart, and rotation is always locked here. Unlike
    ''' CreateFloorRoofPart, this method always adds a new variable component instead of reusing
    ''' one.
    ''' </summary>
    Public Function CreateFloorRoofIShape(ByVal objPart As Object, ByVal cFloor As Floor, ByVal iType As Integer) As Object

        Dim objProfile As Object = CreateFloorProfile(objPart, cFloor, True) ' lock rotation

        Dim objSolid As Object = objProfile.Components(EyeShapeComponentTypes.triVariable).Add()

        objSolid.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
        If (iType = 0) Then
            objSolid.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAFloor"
        Else
            objSolid.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIARoof"
        End If

        Return objProfile

    End Function

    Private Function CreateFloorProfile(ByVal objParent As Object, ByVal cFloor As Floor, ByVal bLockRotation As Boolean) As Object
        Dim objPart As Object
        Dim objProfile As Object
        Dim objSketch As Object
        Dim objCurve As Object
        Dim objSolid As Object
        Dim objPositionAndAnchor As Object
        Dim objIShapeAnchor As Object

        objPart = objParent.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objPart.Shapes(EyeShapeTypes.triProfileShape).Add()
        InitializeSizebox(objProfile)
        SetShapePosition(objProfile, 0, 0, 0.0)
        SetShapeAnchorPosition(objProfile, 0, 0, 0.0)

        objIShapeAnchor = objProfile.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        objSketch = objIShapeAnchor.Profile
        SetShapePosition(objSketch, 0, 0, 0.0)

        Dim units As UnitUtils = New UnitUtils()
        Dim iSystem As Long = units.GetPageLengthUnits(m_objICPage)

        objCurve = objSketch.Components(EyeShapeComponentTypes.triPath).Add()

        ' Bounds and thickness are held in m_iUnits and converted to the page's length system
        ' before they reach the sketch.
        Dim dX1 As Double = units.ConvertUnits(m_objICPage, cFloor.Bounds.Corner1.X, m_iUnits, iSystem)
        Dim dY1 As Double = units.ConvertUnits(m_objICPage, cFloor.Bounds.Corner1.Y, m_iUnits, iSystem)
        Dim dX2 As Double = units.ConvertUnits(m_objICPage, cFloor.Bounds.Corner2.X, m_iUnits, iSystem)
        Dim dY2 As Double = units.ConvertUnits(m_objICPage, cFloor.Bounds.Corner2.Y, m_iUnits, iSystem)

        ' The path visits each corner in turn and closes on its start. For example, bounds
        ' (1,2)-(5,6) give the points (1,2), (5,2), (5,6), (1,6), (1,2).
        objCurve.SetStartPoint(dX1, dY1)

        objCurve.AddLineTo(dX2, dY1)

        objCurve.AddLineTo(dX2, dY2)

        objCurve.AddLineTo(dX1, dY2)

        objCurve.AddLineTo(dX1, dY1)

        Dim dThickness As Double = units.ConvertUnits(m_objICPage, cFloor.Thickness, m_iUnits, iSystem)


        objSolid = objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are switched off, and the sweep extrudes upward only, by the converted
        ' thickness.
        objSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        objSolid.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dThickness
        ' Update runs before ResetSizeBox, so the size box is reset on the already updated shape.
        objProfile.Update()
        objProfile.ResetSizeBox()


        ' Locks the Y position and all three rotations of the profile. X and Z are not locked
        ' here.
        If (bLockRotation = True) Then
            objPositionAndAnchor = objProfile.Components(EyeShapeComponentTypes.triPosition).Item(1)
            objPositionAndAnchor.Variable(EyePositionAndAnchorComponentVariables.triY).Lock = True
            objPositionAndAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotX).Lock = True
            objPositionAndAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotY).Lock = True
            objPositionAndAnchor.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Lock = True
        End If

        Return objProfile

    End Function

#End Region

End Class
