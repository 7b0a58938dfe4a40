' Builds sketcher scene shapes from model objects: a window or door becomes an extruded
' rectangular solid, and a wall becomes a named group part that carries its data as numbered text
' variables. Both add their new shape under the first group component of the given parent. Window
' and door sizes are converted from the sketcher's units (m_iUnits) to the length units of
' m_objICPage before any geometry is drawn. The wall part gets its geometry from CreateWallIShape,
' then its variables, texture and move behavior are set before the part and its page are updated.
Imports System.Diagnostics
Imports System.Security.Cryptography
Imports DordaTra
Imports System.Windows.Forms
Imports PA.CX.Applications.Mechanics
Imports PA.CX.Data.Automation
Imports PA.CX.Data
Imports PA.CX.Data.MathHelpers
Imports ICAOCommon
Imports devDept.Eyeshot.Translators
Imports System.Threading
Imports System.Security.Principal
Imports FensaRio.ICAppSketcher
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports System.Math
Imports Infragistics.Win.UltraWinToolbars
Imports WW.Math
Imports System.Linq


Partial Public Class ICAppSketcher


	''' <summary>
	''' Draws a closed rectangle in page units and extrudes it by the thickness. For example, width
	''' 900 and height 2100 in matching units give the corners (0,0), (900,0), (900,2100) and
	''' (0,2100). The returned shape has its X, Y, Z and Z-rotation position variables locked.
	''' </summary>
	Public Function CreateWinDoorIShape(ByVal objParent As Object, ByVal cWinDoor As FensaRio.WinDoor) As Object
		Dim dThickness As Double, objIPosAnchorComp As Object, lLengthUnits As Long, dHeight As Double, dWidth As Double, objICUtils As ICAOCommon.UnitUtils
		Dim objIEditHandle As Object, objIRectangleComp As Object, objIRectangleShape As Object, objIShape As Object, objInstanceComp As Object
		Dim objIComponentInstance As Object

		' The parent must already have a group component, because Item(1) is read rather than
		' added.
		objIComponentInstance = objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
		objIRectangleShape = objIComponentInstance.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
		Call Utils.InitializeSizebox(objIRectangleShape)
		Call Utils.SetShapePosition(objIRectangleShape, 0, 0, 0)
		Call Utils.SetShapeAnchorPosition(objIRectangleShape, 0, 0, 0)
		' The sweep's profile is the 2D cross-section that the extrusion pushes out along its
		' depth.
		objInstanceComp = objIRectangleShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
		objIRectangleComp = objInstanceComp.Profile
		Call Utils.SetShapePosition(objIRectangleComp, 0, 0, 0)

		'get unit
		objICUtils = New ICAOCommon.UnitUtils
		lLengthUnits = objICUtils.GetPageLengthUnits(m_objICPage)

		objIShape = objIRectangleComp.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
		Call objIShape.SetStartPoint(0, 0)

		dWidth = objICUtils.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, lLengthUnits)
		dHeight = objICUtils.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, lLengthUnits)

		Call objIShape.AddLineTo(dWidth, 0)
		Call objIShape.AddLineTo(dWidth, dHeight)
		Call objIShape.AddLineTo(0, dHeight)
		' The last segment returns to the start point, so the outline is closed.
		Call objIShape.AddLineTo(0, 0)

		objIEditHandle = objIRectangleShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
		' Turns off the sweep's edit handles on this solid.
		objIEditHandle.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

		' Convert value from m_lUnits to lLengthUnits
		dThickness = objICUtils.ConvertUnits(m_objICPage, cWinDoor.Thickness, m_iUnits, lLengthUnits)

		' The extrusion depth is set only after the outline exists. Update and ResetSizeBox then
		' rebuild the solid and fit its size box to the new geometry.
		objIEditHandle.Variable(DordaTra.EyeSolidComponentVariables.triExtrudeDistUp).Value = dThickness
		Call objIRectangleShape.Update
		Call objIRectangleShape.ResetSizeBox

		' Lock the position and anchor variables
		objIPosAnchorComp = objIRectangleShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
		objIPosAnchorComp.Variable(EyePositionAndAnchorComponentVariables.triX).Lock = True
		objIPosAnchorComp.Variable(EyePositionAndAnchorComponentVariables.triY).Lock = True
		objIPosAnchorComp.Variable(EyePositionAndAnchorComponentVariables.triZ).Lock = True
		objIPosAnchorComp.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Lock = True

		Return objIRectangleShape
	End Function


	''' <summary>
	''' Creates a group part named "Wall" and stores the wall's key, dimensions, direction, corner
	''' points and neighbour keys in variable slots 10 to 20.
	''' </summary>
	Private Function CreateWallPart(ByVal objParent As Object, ByVal cWall As FensaRio.Wall) As Object
		Dim objIPart As Object = Nothing
		Dim objIBehaviorComp As Object
		Dim objIComponentInstance As Object
		Dim objIWallShape As Object
		Dim objVariableComp As Object

		Try
			objIComponentInstance = objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1)
			objIPart = objIComponentInstance.Shapes(EyeShapeTypes.triGroupShape).Add
			objIPart.name = "Wall"

			' The geometry shape is built inside the new part, so the part must exist before this
			' call.
			objIWallShape = CreateWallIShape(objIPart, cWall)

			'Link component variable
			If objIPart.Components(EyeShapeComponentTypes.triVariable).Count Then
				objVariableComp = objIPart.Components(EyeShapeComponentTypes.triVariable).Item(1)
			Else
				objVariableComp = objIPart.Components(EyeShapeComponentTypes.triVariable).Add()
			End If

			' reserved for I-Sketch (index 0)
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
			' reserved for I-Sketch (index 1)
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWall"
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "WALL"
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cWall.Key

			' ToString follows the current culture, so a comma decimal separator is replaced. For
			' example, 0,25 is stored as 0.25.
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 12).Value = cWall.Thickness.ToString().Replace(",", ".")

			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 13).Value = cWall.Height.ToString().Replace(",", ".")

			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 14).Value = cWall.Direction.ToString()

			' Each corner point is stored as "X ; Y", for example "1.5 ; 0".
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 15).Value = (cWall.P0.X.ToString().Replace(",", ".")) + " ; " + (cWall.P0.Y.ToString().Replace(",", "."))
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 16).Value = (cWall.P1.X.ToString().Replace(",", ".")) + " ; " + (cWall.P1.Y.ToString().Replace(",", "."))
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 17).Value = (cWall.P2.X.ToString().Replace(",", ".")) + " ; " + (cWall.P2.Y.ToString().Replace(",", "."))
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 18).Value = (cWall.P3.X.ToString().Replace(",", ".")) + " ; " + (cWall.P3.Y.ToString().Replace(",", "."))
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 19).Value = cWall.KeyNext
			objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 20).Value = cWall.KeyPrevious

			ApplyTextureToPart(objIPart, cWall.Texture, cWall.Reflection)

			' The behavior component is reused in the same way as the variable component.
			If (objIPart.Components(EyeShapeComponentTypes.triUIBehavior).Count) Then
				objIBehaviorComp = objIPart.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
			Else
				objIBehaviorComp = objIPart.Components(EyeShapeComponentTypes.triUIBehavior).Add()
			End If

			' Sets the part's move control so that it moves on a surface.
			objIBehaviorComp.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveOnSurface

			objIPart.update()
			' The page containing the part should be updated 
			objIPart.page.update()
		Catch ex As Exception
			' Breaks only when a debugger is attached. The bare Throw then passes the original
			' exception on with its stack trace.
			If Debugger.IsAttached Then Debugger.Break()
			Throw
		End Try

		' When an exception is thrown, it is passed on to the caller and this line is not reached.
		Return objIPart
	End Function

End Class 'ICAppSketcher
