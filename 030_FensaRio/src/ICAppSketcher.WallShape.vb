' Builds a wall as a solid shape on the page and marks it as a wall that cannot be moved.
' CreateWallIShape first calls CreateShape to make the geometry, then adds text tags and a
' behaviour setting, and returns the group. CreateShape adds a group shape under the parent's
' first group component. It draws a closed four-corner profile from the wall's points and extrudes
' it upward by the wall's height. Every length is converted from m_iUnits into the page's length
' units first.
Imports System.Windows.Forms

Imports DordaTra

Imports System.Resources

Imports ICAOCommon

Partial Public Class ICAppSketcher


    Public Function CreateWallIShape(ByVal objPart As Object, ByVal cWall As Wall) As Object

        Dim objGroup As Object
        Dim objVarSource As Object
        Dim objBeh As Object

        ' The geometry is built before tagging because the variable and behaviour components below
        ' are added to the group that CreateShape returns.
        objGroup = Me.CreateShape(objPart, cWall)

        objGroup.Name = "Wall"
        ' Text values go into number slots 0, 1, 10 and 11. Slot 11 holds cWall.Key, so the shape
        ' records which Wall it came from.
        objVarSource = objGroup.Components(EyeShapeComponentTypes.triVariable).Add
        objVarSource.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
        objVarSource.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWall"
        objVarSource.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "WALL"
        objVarSource.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cWall.Key


        objBeh = objGroup.Components(EyeShapeComponentTypes.triUIBehavior).Add
        objBeh.Variable((EyeBehaviorComponentVariables.triMoveControl)).Value = EyeMoveBehaviorTypes.triNoMove

        ' The parent part is refreshed after the new components have been added.
        objPart.Update

        CreateWallIShape = objGroup

    End Function
    Public Function CreateShape(ByVal objParent As Object, ByVal cWall As Wall) As Object

        Dim uu As UnitUtils
        Dim dblX As Double
        Dim dblY As Double
        Dim dblHeight As Double

        Dim objGroup As Object
        Dim objShapeComp As Object
        Dim objWall As Object
        Dim objProfile2 As Object
        Dim objPathLine As Object
        Dim objSolid As Object

        Dim lUnits As Long

        ' This assumes the parent already has a group component at index 1.
        objShapeComp = objParent.Components(EyeShapeComponentTypes.triGroup).Item(1)
        objGroup = objShapeComp.Shapes(EyeShapeTypes.triGroupShape).Add

        Utils.InitializeSizebox(objGroup)
        Utils.SetShapePosition(objGroup, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objGroup, 0, 0, 0)

        ' The sweep component at index 1 is fetched here for its profile and again further down as
        ' objSolid. Both names refer to the same component.
        objWall = objGroup.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objProfile2 = objWall.Profile


        Utils.SetShapePosition(objProfile2, 0, 0, 0)


        uu = New UnitUtils

        lUnits = uu.GetPageLengthUnits(m_objICPage)

        objPathLine = objProfile2.Components(EyeShapeComponentTypes.triPath).Add

        dblX = uu.ConvertUnits(m_objICPage, cWall.P0.X, m_iUnits, lUnits)
        dblY = uu.ConvertUnits(m_objICPage, cWall.P0.Y, m_iUnits, lUnits)
        objPathLine.SetStartPoint(dblX, dblY)

        dblX = uu.ConvertUnits(m_objICPage, cWall.P1.X, m_iUnits, lUnits)
        dblY = uu.ConvertUnits(m_objICPage, cWall.P1.Y, m_iUnits, lUnits)
        objPathLine.AddLineTo(dblX, dblY)

        dblX = uu.ConvertUnits(m_objICPage, cWall.P2.X, m_iUnits, lUnits)
        dblY = uu.ConvertUnits(m_objICPage, cWall.P2.Y, m_iUnits, lUnits)
        objPathLine.AddLineTo(dblX, dblY)

        dblX = uu.ConvertUnits(m_objICPage, cWall.P3.X, m_iUnits, lUnits)
        dblY = uu.ConvertUnits(m_objICPage, cWall.P3.Y, m_iUnits, lUnits)
        objPathLine.AddLineTo(dblX, dblY)

        ' Returning to P0 closes the P0-P1-P2-P3 outline into a loop.
        dblX = uu.ConvertUnits(m_objICPage, cWall.P0.X, m_iUnits, lUnits)
        dblY = uu.ConvertUnits(m_objICPage, cWall.P0.Y, m_iUnits, lUnits)
        objPathLine.AddLineTo(dblX, dblY)

        objSolid = objGroup.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triProfileEditHandles

        ' Height goes through the same unit conversion as the corners before it is used as the
        ' upward extrusion distance.
        dblHeight = uu.ConvertUnits(m_objICPage, cWall.Height, m_iUnits, lUnits)

        objSolid.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dblHeight

        objGroup.Update()

        ' The size box is reset after Update, once the extruded geometry exists.
        objGroup.ResetSizeBox()

        ' X, rotation, Z and mirror are locked, while Y stays unlocked.
        Dim lockVariables As Object
        lockVariables = objGroup.Components(EyeShapeComponentTypes.triPosition).Item(1)
        lockVariables.Variable(EyePositionAndAnchorComponentVariables.triX).Lock = True
        lockVariables.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Lock = True
        lockVariables.Variable(EyePositionAndAnchorComponentVariables.triZ).Lock = True
        lockVariables.Variable(EyePositionAndAnchorComponentVariables.triMirror).Lock = True


        CreateShape = objGroup

    End Function
End Class
