' Applies image textures or flat RGB colors to part surface finishes, and finds the floor or roof
' shape inside a part. The Object overload of ApplyTextureToPart converts the shape to an
' IZElement, delegates to the IZElement overload, then refreshes the shape, part and page. Texture
' scaling converts lengths into the page's length units through UnitUtils and m_objICPage; door
' sizes start in m_iUnits.
Option Explicit On


Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Imports DordaTra
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports CX_ICAOCommon
Imports GARDENIASafeLib

Imports interop.ICApiIronCAD
Imports CX_ICAppSketcher
Imports WW.Cad.Drawing
Imports WW.Math

Partial Public Class ICAppSketcher



#Region "floor/roof"
	''' <summary>
	''' iType 0 looks for the "GARDENIAFloor" tag and 1 for "GARDENIARoof"; any other value always
	''' gives Nothing. Only the first eyeIShape component is searched, and the first matching shape
	''' wins.
	''' </summary>
	Private Function GetIShapeFloorFromPart(ByVal objParent As Object, ByVal iType As Integer) As Object
		'Gets the child component (ishape component) of floor or roof part
		If objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Count > 0 Then
			For i As Integer = 1 To objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count
				Dim objIShapeComp As Object = objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Item(i)
				If objIShapeComp.components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0 Then
					Dim objVariableComp As Object = objIShapeComp.components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)
					' Only writes to debug output; variable 1 is the value compared against the
					' tags below.
					Debug.Print(objVariableComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value)

					Debug.Print(objVariableComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value)
					If iType = 0 Then
						' The variable value is late-bound, so the match is an exact string
						' comparison against the tag.
						If objVariableComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAFloor" Then
							Return objIShapeComp
						End If
					ElseIf iType = 1 Then
						If objVariableComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIARoof" Then
							Return objIShapeComp
						End If
					End If
				End If
			Next
		End If
		Return Nothing
	End Function
#End Region

	Private Sub ApplyTextureToPart(ByVal objPart As Object, ByVal strTexture As String, ByVal iReflection As Integer)
		If strTexture <> "" Then
			' Because objIZElement is typed IZElement, this call resolves to the IZElement
			' overload and does not recurse.
			Dim objIZElement As ICAPIIRONCADLib.IZElement = Utils.XformShapeToIZElement(objPart)
			ApplyTextureToPart(objIZElement, strTexture, iReflection)
			' The first shape of the first group, the part and its page are refreshed in turn so
			' the new finish is redrawn.
			objPart.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(1).update()
			objPart.update()
			objPart.page.update()

		End If
	End Sub

	''' <summary>
	''' The door's Name is used as the texture file path. Unlike ApplyTextureToPart, no reflection
	''' intensity or color fallback is set, and nothing happens if the file does not exist.
	''' </summary>
	Private Sub ApplyTextureToDoor(ByVal cIZElement As ICAPIIRONCADLib.IZElement, ByVal cWinDoor As WinDoor)
		Dim strTexture As String = cWinDoor.Name
		If strTexture = "" Then
			Return
		End If
		If Not cIZElement Is Nothing Then
			Dim cIZPart As ICAPIIRONCADLib.IZPart = CType(cIZElement, ICAPIIRONCADLib.IZPart)
			Dim cIZSurfaceFinish As ICAPIIRONCADLib.IZSurfaceFinish = cIZPart.SurfaceFinish
			cIZSurfaceFinish.Reflection.Blur = 1
			Dim cUnits As ICAOCommon.UnitUtils = Nothing
			If My.Computer.FileSystem.FileExists(strTexture) = True Then
				Dim cIZTexture As ICAPIIRONCADLib.IZTexture = cIZSurfaceFinish.CreateTexture(strTexture)
				cIZTexture.Projection.Type = ICAPIIRONCADLib.eZProjectionType.Z_PROJECT_NORM
				Dim lUnits As Long
				cUnits = New ICAOCommon.UnitUtils
				lUnits = CLng(cUnits.GetPageLengthUnits(m_objICPage))
				' Width and height go from m_iUnits into page units. For example, a 900 mm door on
				' a millimetre page gives 900 and a scaling of 0.9.
				Dim dWidth As Double = cUnits.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, CType(lUnits, ICAOCommon.UnitUtils.ICUnit))
				Dim dHeight As Double = cUnits.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, CType(lUnits, ICAOCommon.UnitUtils.ICUnit))

				cIZTexture.Projection.SetScaling(dWidth / 1000, dHeight / 1000)

				' Open sense 1 or 3 mirrors the texture; every other value clears the flip.
				If cWinDoor.OpenSense = 1 Or cWinDoor.OpenSense = 3 Then
					cIZTexture.Projection.Flipped = True
				Else
					cIZTexture.Projection.Flipped = False
				End If
			End If
		End If
	End Sub

	Private Sub ApplyTextureToPart(ByVal cIZElement As ICAPIIRONCADLib.IZElement, ByVal strTexture As String, ByVal iReflection As Integer)

		If strTexture <> "" Then
			Dim indexR As Integer
			Dim indexG As Integer
			Dim indexB As Integer
			If Not cIZElement Is Nothing Then
				Dim cIZPart As ICAPIIRONCADLib.IZPart = CType(cIZElement, ICAPIIRONCADLib.IZPart)
				Dim cIZSurfaceFinish As ICAPIIRONCADLib.IZSurfaceFinish = cIZPart.SurfaceFinish
				' iReflection is a percentage, so 50 gives an intensity of 0.5.
				cIZSurfaceFinish.Reflection.Intensity = iReflection / 100
				cIZSurfaceFinish.Reflection.Blur = 1
				'is it a file?
				If strTexture.Contains("\") Then
					If My.Computer.FileSystem.FileExists(strTexture) = True Then
						Dim cIZTexture As ICAPIIRONCADLib.IZTexture = cIZSurfaceFinish.CreateTexture(strTexture)
						cIZTexture.Projection.Type = ICAPIIRONCADLib.eZProjectionType.Z_PROJECT_NORM
						Dim lUnits As Long
						Dim cUnits As New ICAOCommon.UnitUtils
						lUnits = CLng(cUnits.GetPageLengthUnits(m_objICPage))
						' A fixed 600 mm tile size is converted to page units. On a millimetre
						' page this gives SetScaling(0.6, 0.6).
						Dim dVal As Double = cUnits.ConvertUnits(m_objICPage, 600, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, CType(lUnits, ICAOCommon.UnitUtils.ICUnit))
						cIZTexture.Projection.SetScaling(dVal / 1000, dVal / 1000)
					End If
				Else
					' a color passed in
					Dim strColor() As String = Split(strTexture, ",")
					' At least three fields are needed. "200,100,50" gives RGB(200,100,50), extra
					' fields are ignored, and fewer fields leave the finish untouched. Val turns
					' non-numeric text into 0.
					If UBound(strColor) > 1 Then
						indexR = CInt(Val(strColor(0)))
						indexG = CInt(Val(strColor(1)))
						indexB = CInt(Val(strColor(2)))
						' The texture is removed so the flat color is what shows.
						cIZSurfaceFinish.RemoveTexture()
						cIZSurfaceFinish.Color = RGB(indexR, indexG, indexB)
					End If
				End If
				' The graphics are marked dirty even when the file was missing or the color string
				' was too short.
				cIZElement.SetDirtyFlag(ICAPIIRONCADLib.eZDirtyFlag.Z_DIRTY_GRAPHICS)
			End If
		End If
	End Sub


End Class
