' Builds a window or door solid on a CAD page from a WinDoor description and returns the new
' shape. An extrude shape is added under the parent's first group component, and
' CreateWinDoorIShape gives it its outline. It is then moved into the wall and rotated. Fixed
' numbered variable slots receive descriptive text, and when Name holds a path to an existing
' file, that file becomes a box-projected texture. Last, interactive moving is switched off. Any
' exception yields Nothing instead of a half-built shape.
#Region "Imports"

Imports System.Math
Imports System.Runtime.InteropServices
Imports IronCAD = DordaTra
Imports System.Drawing.Color
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math
Imports WW.Cad.IO
Imports ICAOCommon.MiscUtils
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.DisplayOptions

#End Region

Partial Public Class ICAppSketcher


    ''' <summary>
    ''' Model values are in m_iUnits and are converted to the page's length units before they touch
    ''' the shape; the parent must expose at least one group component.
    ''' </summary>
    Private Function CreateWinDoorPart(ByVal objParent As Object, ByVal cWinDoor As WinDoor) As Object

        Dim objShape As Object = Nothing

        Try

            Dim objPart As Object = Nothing
            Dim objShapeNew As Object = Nothing
            Dim objBehavior As Object = Nothing
            Dim objMoveBehavior As Object = Nothing
            Dim objTempPart As Object = Nothing
            Dim objTexture As Object = Nothing

            Dim dWindowWidth As Double
            Dim dWindowHeight As Double
            Dim dPosX As Double
            Dim dPosY As Double
            Dim dPosZ As Double

            Dim iPageLengthUnits As Long
            ' Always uses the first group component; if the parent has none, this throws and the
            ' function returns Nothing.
            objPart = objParent.Components(IronCAD.EyeShapeComponentTypes.triGroup).Item(1)

            ' The shape is added empty and named before its geometry exists; CreateWinDoorIShape
            ' fills it using this object.
            objShape = objPart.Shapes(IronCAD.EyeShapeTypes.triExtrudeShape).Add
            objShape.name = "WinDoor"

            ' CREATE THE WINDOOR SHAPE.
            objShapeNew = CreateWinDoorIShape(objShape, cWinDoor)

            ' SET THE POSITION OF THE COMPONENT.
            Dim iuU As New ICAOCommon.UnitUtils()

            ' Queried once and reused for every conversion below, including the texture size.
            iPageLengthUnits = iuU.GetPageLengthUnits(m_objICPage)

            ' Set the position of the WinDoor.
            ' Remember that iC has Z going up.
            Dim dInsert As Double = (cWinDoor.WallThickness - cWinDoor.Thickness) / 2

            ' dInsert centres the leaf in the wall: wall 30, thickness 10 gives (30-10)/2 = 10.
            ' With Direction 90 the thickness is added, giving 20, which shifts the reference face
            ' to the far side.
            If cWinDoor.Direction() = 90 Then
                dInsert = dInsert + cWinDoor.Thickness()
            End If

            ' The offset runs along Angle+Direction in degrees. For example, Angle 0 and Direction
            ' 90 give cos 0, sin 1, so the full dInsert goes into Y and X stays at Position.X.
            dPosX = iuU.ConvertUnits(m_objICPage, cWinDoor.Position.X + (dInsert * Cos((cWinDoor.Angle() + cWinDoor.Direction()) * (PI / 180))), m_iUnits, iPageLengthUnits)
            dPosY = iuU.ConvertUnits(m_objICPage, cWinDoor.Position.Y + (dInsert * Sin((cWinDoor.Angle() + cWinDoor.Direction()) * (PI / 180))), m_iUnits, iPageLengthUnits)
            ' Height gets no insert offset, only a unit conversion.
            dPosZ = iuU.ConvertUnits(m_objICPage, cWinDoor.ZPosition, m_iUnits, iPageLengthUnits)


            ' Position is set first. The shape is then turned about Z by the wall Angle in radians
            ' and tipped a quarter turn about Y.
            Utils.SetShapePosition(objShape, dPosX, dPosY, dPosZ)
            objShape.Rotate(IronCAD.EyePositionAndAnchorComponentVariables.triRotZ, cWinDoor.Angle * (PI / 180))
            objShape.Rotate(IronCAD.EyePositionAndAnchorComponentVariables.triRotY, PI / 2)

            ' GET OR ADD THE OPERATION COMPONENT
            If objShape.Components(IronCAD.EyeShapeComponentTypes.triVariable).Count Then
                ' An existing first variable component is reused, so slots 0, 1 and 10-19 are
                ' overwritten rather than duplicated. Numbers are stored as text with commas
                ' replaced by periods, so a comma decimal separator is stored as a period.
                objBehavior = objShape.Components(IronCAD.EyeShapeComponentTypes.triVariable).Item(1)
            Else
                objBehavior = objShape.Components(IronCAD.EyeShapeComponentTypes.triVariable).Add
            End If
            ' ADD CUSTOM DATA
            '------------------------------------------

            ' GARDENIAArch Key
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"

            ' GARDENIA Name "GARDENIAWinDoor"
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWinDoor"

            ' GARDENIA Type (Windoor)
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR"

            'GARDENIA Key
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 11).Value = cWinDoor.Key

            'WINDOOR TYPE
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 12).Value = cWinDoor.Type.ToString()

            'GARDENIA Name
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 13).Value = cWinDoor.Name

            'THICKNESS
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 14).Value = cWinDoor.Thickness.ToString.Replace(",", ".")

            'HEIGHT
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 15).Value = cWinDoor.Height.ToString.Replace(",", ".")

            'WIDTH
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 16).Value = cWinDoor.Width.ToString.Replace(",", ".")

            'GARDENIA ZPosition (In CM stored no conversion required)
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 17).Value = cWinDoor.ZPosition.ToString.Replace(",", ".")

            'OffsetThickness
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 18).Value = cWinDoor.OffsetThickness.ToString.Replace(",", ".")


            'POSITION
            objBehavior.Variable(IronCAD.EyeVariableComponentVariables.triNumber, 19).Value = cWinDoor.Position.X.ToString.Replace(",", ".") & " ; " & cWinDoor.Position.Y.ToString.Replace(",", ".")

            ' Name is treated as a texture file path; when it is empty, no finish component is
            ' created and the intermediate updates are skipped.
            If cWinDoor.Name <> "" Then

                objTempPart = Nothing

                ' Only one finish component is kept: the first existing one, or a newly added one.
                If objShape.Components(IronCAD.EyeShapeComponentTypes.triShapeFinish).count = 0 Then

                    objTempPart = objShape.Components(IronCAD.EyeShapeComponentTypes.triShapeFinish).add

                Else

                    objTempPart = objShape.Components(IronCAD.EyeShapeComponentTypes.triShapeFinish).item(1)

                End If

                If Not (objTempPart Is Nothing) Then

                    ' A path that does not exist leaves the finish component in place but without
                    ' a texture.
                    If My.Computer.FileSystem.FileExists(cWinDoor.Name) Then

                        objTexture = objTempPart.SurfaceFinish

                        objTexture.TextureFile = cWinDoor.Name
                        objTexture.ProjectionType(1) = IronCAD.EyeTextureProjectionTypes.triSlideProjection

                        ' Texture size is the opening's width and height in page units, so the
                        ' image covers exactly one face.
                        dWindowWidth = iuU.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, iPageLengthUnits)
                        dWindowHeight = iuU.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, iPageLengthUnits)

                        With objTexture

                            ' With aspect ratio off, the image stretches independently to width
                            ' and height instead of keeping its proportions.
                            .PreserveAspectRatio(1) = False
                            .ProjectionHeight(1) = dWindowHeight
                            .ProjectionWidth(1) = dWindowWidth
                            .ProjectionType(1) = IronCAD.EyeTextureProjectionTypes.triBoxNormal

                            ' OpenSense 1 or 3 mirrors the texture; every other value, including
                            ' 0, leaves it unflipped.
                            If cWinDoor.OpenSense() = 1 Or cWinDoor.OpenSense() = 3 Then
                                .flip(1) = True
                            Else
                                .flip(1) = False
                            End If

                        End With
                    End If
                End If

                ' The new profile is refreshed before its owning shape and the page, so the
                ' texture shows on the final geometry.
                objShapeNew.update()
                objShape.update()
                objShape.page.update()
            End If

            ' SET THE MOVE BEHAVIOR
            If objShape.Components(IronCAD.EyeShapeComponentTypes.triUIBehavior).Count Then
                objMoveBehavior = objShape.Components(IronCAD.EyeShapeComponentTypes.triUIBehavior).Item(1)
            Else
                objMoveBehavior = objShape.Components(IronCAD.EyeShapeComponentTypes.triUIBehavior).Add
            End If

            ' triNoMove stops the user from dragging the window or door away from its wall
            ' position.
            objMoveBehavior.Variable(IronCAD.EyeBehaviorComponentVariables.triMoveControl).Value = IronCAD.EyeMoveBehaviorTypes.triNoMove

            objShape.update()
            objShape.page.update()

        Catch oException As Exception

            ' Stops only under a debugger; otherwise the failure is silent to the caller apart
            ' from the Nothing result.
            If Debugger.IsAttached Then Debugger.Break()
            objShape = Nothing

        End Try

        ' Returns Nothing if any step fails.
        Return objShape

    End Function
End Class
