' Creates a box shape that cuts a window or door opening out of a wall or polygonal container, and
' returns that shape, or Nothing when no container is found. The container is looked up by the
' wall key first, and by the polygon key only when the wall lookup yields nothing. Every WinDoor
' length is converted from m_iUnits into the page's length units before use. The shape is added to
' the container's history component, then positioned and rotated. It is given a rectangular
' profile, set to subtract with an extrusion on both sides, tagged through a variable component
' and locked against moving, after which the container is updated.
Option Explicit On

Imports DordaTra
Imports ICAOCommon


Partial Public Class ICAppSketcher

#Region "*********************************************WINDOORS START************************************************"

    Public Function CreateHIShapeWinDoor(ByVal cWinDoor As WinDoor) As Object
        Dim objHIShapeResult As Object = Nothing
        Dim objHIContainer As Object = Nothing
        Dim objHIShape As Object = Nothing
        Dim objHIShapeComp As Object = Nothing
        Dim objHISolidComp As Object = Nothing
        Dim objHISolidProfileComp As Object = Nothing
        Dim objHISolidProfileCompCont As Object = Nothing
        Dim objHIVariableComp As Object = Nothing

        ' An empty KeyWall skips the wall lookup, so the container stays Nothing and the polygon
        ' key is tried instead.
        If (cWinDoor.KeyWall <> "") Then

            objHIContainer = GetWall(cWinDoor.KeyWall)

        End If

        If (objHIContainer Is Nothing) Then

            If (cWinDoor.KeyPoly <> "") Then

                objHIContainer = GetPolygonal(cWinDoor.KeyPoly)

            End If

        End If

        ' If neither lookup finds a container, no shape is created and the function returns
        ' Nothing.
        If (Not objHIContainer Is Nothing) Then
            'insert the material

            Dim dDepth As Double
            Dim dPositionX As Double
            Dim dPositionY As Double
            Dim dZPosition As Double
            Dim l_dWidth As Double
            Dim l_dHeight As Double

            Dim objUnits = New UnitUtils
            Dim iPageUnits As Long = objUnits.GetPageLengthUnits(m_objICPage)
            ' The converted wall thickness becomes dDepth, which drives both the anchor and the
            ' extrusion distances below.
            dDepth = objUnits.ConvertUnits(m_objICPage, cWinDoor.WallThickness, m_iUnits, iPageUnits)

            'objHIShape
            objHIShapeComp = objHIContainer.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objHIShape = objHIShapeComp.Shapes(EyeShapeTypes.triExtrudeShape).Add()
            Utils.InitializeSizebox(objHIShape) 'Otherwise I wont set the correct size
            dPositionX = objUnits.ConvertUnits(m_objICPage, cWinDoor.Position.X, m_iUnits, iPageUnits)
            dPositionY = objUnits.ConvertUnits(m_objICPage, cWinDoor.Position.Y, m_iUnits, iPageUnits)
            dZPosition = objUnits.ConvertUnits(m_objICPage, cWinDoor.ZPosition, m_iUnits, iPageUnits)
            Utils.SetShapePosition(objHIShape, dPositionX, dPositionY, dZPosition)

            ' The angle arrives in degrees and is converted to radians; the further 90 degree turn
            ' about X moves the profile plane from XY into a vertical plane.
            objHIShape.Rotate(EyePositionAndAnchorComponentVariables.triZ, cWinDoor.Angle * (Math.PI / 180))
            objHIShape.Rotate(EyePositionAndAnchorComponentVariables.triX, 90 * (Math.PI / 180))

            ' The anchor sits at twice the depth along Z, the same distance used for each
            ' extrusion direction.
            Utils.SetShapeAnchorPosition(objHIShape, 0.0, 0.0, dDepth * 2)

            'profile della solid
            objHISolidComp = objHIShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
            objHISolidProfileCompCont = objHISolidComp.Profile
            Utils.SetShapePosition(objHISolidProfileCompCont, 0, 0, 0)

            objHISolidProfileComp = objHISolidProfileCompCont.Components(EyeShapeComponentTypes.triPath).Add()
            ' The path traces a closed rectangle from the origin; for example, width 90 and height
            ' 210 give corners (0,0), (90,0), (90,210), (0,210) and back to (0,0).
            objHISolidProfileComp.SetStartPoint(0, 0)

            l_dWidth = objUnits.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, iPageUnits)
            l_dHeight = objUnits.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, iPageUnits)
            objHISolidProfileComp.AddLineTo(l_dWidth, 0)
            objHISolidProfileComp.AddLineTo(l_dWidth, l_dHeight)
            objHISolidProfileComp.AddLineTo(0, l_dHeight)
            objHISolidProfileComp.AddLineTo(0, 0)

            'ZMIN ZMAX
            With objHIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
                .Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
                ' Subtract makes the shape remove material from the container; with both distances
                ' at twice the depth, a thickness of 30 extrudes 60 each way, 120 in total, so the
                ' cut passes beyond both wall faces.
                .Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
                .Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dDepth * 2
                .Variable(EyeSolidComponentVariables.triExtrudeDistDown).Value = dDepth * 2
            End With

            objHIShape.Update()
            'resetta il sizebox senno non riaprendolo dopo l'undo esce fuori
            objHIShape.ResetSizeBox()
            ' The second Update applies the size box reset made just above.
            objHIShape.Update()

            'Add the Variable Component
            objHIVariableComp = objHIShape.Components(EyeShapeComponentTypes.triVariable).Add()
            ' Slots 0, 1 and 10 get fixed tag strings and slot 11 the WinDoor key, so the shape
            ' carries the key of the opening it represents.
            objHIVariableComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
            objHIVariableComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "WINDOOR"
            objHIVariableComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR"
            objHIVariableComp.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cWinDoor.Key

            ' A behaviour component is added only when none exists, and it sets the shape to
            ' no-move.
            If objHIShape.Components(EyeShapeComponentTypes.triUIBehavior).count = 0 Then
                With objHIShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
                    .Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
                End With
            End If

            ' The container is updated last, once the subtracting shape is complete.
            objHIContainer.Update()

            'END PROCESS: update the HI data

            objHIShapeResult = objHIShape

        End If

        ' Assigning to the function name sets the return value: the new shape, or Nothing.
        CreateHIShapeWinDoor = objHIShapeResult

    End Function

#End Region 'WINDOORS

End Class
