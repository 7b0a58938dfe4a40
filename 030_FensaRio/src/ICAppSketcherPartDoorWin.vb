' Builds door and window geometry from WinDoor records with Eyeshot. One routine makes a thin box
' for a single door or window, exports it through a temporary OBJ file into an assembly, and then
' attaches catalog variables, a texture projection and move behaviour to the imported shape. The
' other routine cuts every opening whose wall key matches out of a wall solid passed by reference.
' Both build the opening rectangle the same way: they convert position, width, height and Z from
' m_iUnits into page units, run the base edge along Angle in degrees, and pick the extrusion side
' from a cross product and a sign flag set by Direction and Angle. The part builder uses the
' shared dialog viewport as its scratch scene, so nothing else may sit in it during the export.
Partial Public Class ICAppSketcher

#Region "Door Win"

#Region "DevDept.Eyeshot geometry"

    ''' <summary>
    ''' Builds the door or window as a solid in Eyeshot, writes it to a temporary OBJ file and
    ''' imports that file into the given assembly. It then tags the part with catalog values,
    ''' texture and move behaviour. Any exception is shown in a message box; a failed step leaves
    ''' the part half set up or not added at all.
    ''' </summary>
    Private Sub CreateWinDoorPart_DevDept(ByVal cIZElmAss As ICAPIIRONCADLib.IZElement, ByVal cWinDoor As WinDoor)

        ' The viewport is cleared first so the OBJ writer below exports only this part and no
        ' entities left over from an earlier call.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()

        Try
            Dim cUnit As New ICAOCommon.UnitUtils
            ' iHeight is a sign flag of +1 or -1 that picks which side of the base line the box
            ' grows to; it is not a height.
            Dim iHeight As Integer = 1

            Dim iPageUnit As Long = cUnit.GetPageLengthUnits(m_objICPage)

            Dim dThick As Double = ((cWinDoor.WallThickness - cWinDoor.Thickness) / 2)

            ' Angle is rounded to three decimals so near values still match; for example,
            ' Direction 90 with Angle 270.0004 rounds to 270 and sets iHeight to -1. With
            ' Direction 90, only the angles 0, 270 and 180 flip the side.
            If cWinDoor.Direction = 90 And Math.Round(cWinDoor.Angle, 3) = 0 Then
                iHeight = -1
            End If

            If cWinDoor.Direction = 90 And Math.Round(cWinDoor.Angle, 3) = 270 Then
                iHeight = -1
            End If

            If cWinDoor.Direction = 90 And Math.Round(cWinDoor.Angle, 3) = 180 Then
                iHeight = -1
            End If

            ' Every length is converted from m_iUnits into the page's length unit before any
            ' geometry is built, so the solid matches the page scale.
            Dim dThickness As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Thickness, m_iUnits, iPageUnit)

            Dim dWith As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, iPageUnit)

            Dim dHeight As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, iPageUnit)
            Dim dZPosition As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.ZPosition, m_iUnits, iPageUnit)

            Dim xSTart As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Position.X, m_iUnits, iPageUnit)
            Dim ySTart As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Position.Y, m_iUnits, iPageUnit)

            ' The base edge ends one width along the angle from the start. For example, a start of
            ' (0, 0), a width of 1000 and an Angle of 30 give an end of about (866, 500).
            Dim xEnd As Double = xSTart + dWith * Math.Cos(cWinDoor.Angle * Math.PI / 180.0)
            Dim yEnd As Double = ySTart + dWith * Math.Sin(cWinDoor.Angle * Math.PI / 180.0)

            ' The four lines trace the rectangle in the vertical plane through the base edge:
            ' along the bottom, up, back along the top, then down to the start. Each line starts
            ' where the previous one ends, so the profile closes.
            Dim cLineCompE(3) As devDept.Eyeshot.Entities.ICurve

            '1
            Dim cLineDevDept As devDept.Eyeshot.Entities.Line
            cLineDevDept = New devDept.Eyeshot.Entities.Line(xSTart, ySTart, dZPosition, xEnd, yEnd, dZPosition)

            cLineCompE(0) = cLineDevDept

            '2

            cLineDevDept = New devDept.Eyeshot.Entities.Line(xEnd, yEnd, dZPosition, xEnd, yEnd, dZPosition + dHeight)
            cLineCompE(1) = cLineDevDept

            '3
            cLineDevDept = New devDept.Eyeshot.Entities.Line(xEnd, yEnd, dZPosition + dHeight, xSTart, ySTart, dZPosition + dHeight)
            cLineCompE(2) = cLineDevDept

            '4
            cLineDevDept = New devDept.Eyeshot.Entities.Line(xSTart, ySTart, dZPosition + dHeight, xSTart, ySTart, dZPosition)
            cLineCompE(3) = cLineDevDept

            Dim cCurve As devDept.Eyeshot.Entities.CompositeCurve = New devDept.Eyeshot.Entities.CompositeCurve(cLineCompE)

            ' Both vectors lie in the rectangle's plane, so their cross product is a horizontal
            ' normal to the wall face. For a base along +X, (w,0,0)×(w,0,h) gives (0,-w·h,0),
            ' which points to -Y.
            Dim pVect As New devDept.Geometry.Vector3D(New devDept.Geometry.Point3D(xSTart, ySTart, dZPosition), New devDept.Geometry.Point3D(xEnd, yEnd, dZPosition))
            Dim pVect1 As New devDept.Geometry.Vector3D(New devDept.Geometry.Point3D(xSTart, ySTart, dZPosition), New devDept.Geometry.Point3D(xEnd, yEnd, dZPosition + dHeight))

            Dim pVectWall As devDept.Geometry.Vector3D
            pVectWall = devDept.Geometry.Vector3D.Cross(pVect, pVect1)

            ' The normal is rescaled to the part thickness, and iHeight's sign flips it to the
            ' other face when needed.
            pVectWall.Length = dThickness * iHeight

            Dim cSolidPart As devDept.Eyeshot.Entities.Solid = devDept.Eyeshot.Entities.Solid.Extrude(cCurve, 0.001, pVectWall, True)


            ' A quarter turn about -X maps each point (x, y, z) to (x, z, -y), so the height ends
            ' up on Y in the exported file. Changing the axis or angle here moves the imported
            ' part.
            cSolidPart.Rotate(Math.PI / 2, New devDept.Geometry.Vector3D(-1, 0, 0))

            ' This solid is the only entity in the viewport, so it is all that WriteOBJ writes.
            m_cDlgDevDeptCreator.ViewportLayout.Entities.Add(cSolidPart)

            ' Every call uses the same temp path; the old file is deleted first so the import
            ' reads the fresh export.
            Dim strExportOBJPath$ = My.Computer.FileSystem.SpecialDirectories.Temp & "\GARDENIADoor.obj"

            If System.IO.File.Exists(strExportOBJPath) = True Then
                System.IO.File.Delete(strExportOBJPath)
            End If


            Dim wobj As New devDept.Eyeshot.Translators.WriteOBJ(m_cDlgDevDeptCreator.ViewportLayout, strExportOBJPath, False)

            wobj.DoWork()

            ' cIZElmAss must be an assembly, or this cast throws and the whole method ends in the
            ' Catch.
            Dim cIZAssembly As ICAPIIRONCADLib.IZAssembly = cIZElmAss

            ' The OBJ becomes a new child element of the assembly, and this element is what all
            ' the tagging below applies to.
            Dim cIZElement As ICAPIIRONCADLib.IZElement = cIZAssembly.AddChildFromExternalFile(strExportOBJPath, False)

            ' From here on the shape is late bound through Object, so member names are resolved at
            ' run time. A wrong name fails only when run and lands in the Catch.
            Dim cTShape As Object = Utils.XformIZElementToTShape(m_objICPage, cIZElement)

            Dim objShape As Object = cTShape.instanceshape

            ' A new variable component is added on every call. Slots 0, 1 and 10 get fixed tags,
            ' and slots 11 to 19 hold the WinDoor key, type, name and sizes.
            Dim VariableComponent As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add()

            With VariableComponent
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = "GARDENIAArch"
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAWinDoor"
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR"
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = cWinDoor.Key
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = cWinDoor.Type.ToString
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 13).Value = cWinDoor.Name
                ' The commas are replaced so that a culture with a decimal comma still stores a
                ' dot; 0,75 is written as 0.75. Slot 19 holds the position as "X ; Y".
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 14).Value = cWinDoor.Thickness.ToString.Replace(",", ".")
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15).Value = cWinDoor.Height.ToString.Replace(",", ".")
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value = cWinDoor.Width.ToString.Replace(",", ".")
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).Value = cWinDoor.ZPosition.ToString.Replace(",", ".")
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 18).Value = cWinDoor.OffsetThickness.ToString.Replace(",", ".")
                .Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value = cWinDoor.Position.X.ToString.Replace(",", ".") & " ; " & cWinDoor.Position.Y.ToString.Replace(",", ".")
            End With

            ' The texture and its projection are only set for parts with a non-empty name; an
            ' unnamed part keeps the default finish.
            If cWinDoor.Name <> "" Then
                ApplyTextureToDoor(cIZElement, cWinDoor)

                Dim objShapeFinish As Object = Nothing

                ' Only the first finish (collection index 1) is adjusted, and only if one exists
                ' after ApplyTextureToDoor.
                If objShape.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish).count > 0 Then
                    objShapeFinish = objShape.Components(DordaTra.EyeShapeComponentTypes.triShapeFinish).item(1)
                    Dim ObjSurfaceFinish As Object = objShapeFinish.SurfaceFinish
                    Dim dProjW As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Width, m_iUnits, iPageUnit)
                    Dim dProjH As Double = cUnit.ConvertUnits(m_objICPage, cWinDoor.Height, m_iUnits, iPageUnit)
                    ' The projection width is the larger of the width's X and Y extents. At an
                    ' Angle of 30 and a width of 1000 this gives max(866, 500) = 866; at 45 both
                    ' are about 707.
                    Dim ProjX As Double = Math.Abs((dProjW) * Math.Cos(cWinDoor.Angle * Math.PI / 180.0))
                    Dim ProjY As Double = Math.Abs((dProjW) * Math.Sin(cWinDoor.Angle * Math.PI / 180.0))
                    With ObjSurfaceFinish
                        .PreserveAspectRatio(1) = False
                        .ProjectionHeight(1) = dProjH
                        .ProjectionWidth(1) = Math.Max(ProjX, ProjY)
                    End With
                End If

                ' The graphics are marked dirty so the changed finish is redrawn.
                cIZElement.SetDirtyFlag(ICAPIIRONCADLib.eZDirtyFlag.Z_DIRTY_GRAPHICS)
            End If

            Dim ObjDynamicComponents As Object


            ' An existing UI behaviour component is reused; otherwise one is added. A non-zero
            ' Count counts as True here.
            If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count Then
                ObjDynamicComponents = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            Else
                ObjDynamicComponents = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
            End If


            With ObjDynamicComponents
                .Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveInSpace
            End With

            ' The shape is updated before its page so the component changes take effect.
            objShape.update()
            objShape.page.update()

        Catch ex As Exception
            ' The exception is only shown and not rethrown, so the caller cannot tell that the
            ' part failed.
            MessageBox.Show(ex.Message)
        End Try

        ' Runs after success and after a shown exception alike, so the viewport is always left
        ' empty.
        m_cDlgDevDeptCreator.ViewportLayout.Entities.Clear()


    End Sub


    ''' <summary>
    ''' Cuts each WinDoor in cDoorWinList whose KeyWall equals strWallKey out of cPartWall, in list
    ''' order. Each cut replaces cPartWall, so later openings cut the already-cut wall, and ByRef
    ''' hands the final solid back to the caller. An opening that throws is skipped, and the wall
    ''' keeps its previous state.
    ''' </summary>
    Private Sub ApplyDoorWinCuts(ByRef cPartWall As devDept.Eyeshot.Entities.Solid, strWallKey As String,
                                 ByVal cDoorWinList As ArrayList)
        For i As Integer = 0 To cDoorWinList.Count - 1

            Dim cDoorWin As WinDoor = cDoorWinList.Item(i)

            If cDoorWin.KeyWall = strWallKey Then

                Try


                    Dim cCompE(3) As devDept.Eyeshot.Entities.ICurve

                    Dim cUnit As New ICAOCommon.UnitUtils
                    Dim iHeight As Integer = 1

                    Dim iPageUnit As Long = cUnit.GetPageLengthUnits(m_objICPage)

                    ' Unlike CreateWinDoorPart_DevDept, Angle 180 is not checked here, so
                    ' Direction 90 with Angle 180 keeps iHeight at +1 in the cut.
                    If cDoorWin.Direction = 90 And Math.Round(cDoorWin.Angle, 3) = 0 Then
                        iHeight = -1
                    End If

                    If cDoorWin.Direction = 90 And Math.Round(cDoorWin.Angle, 3) = 270 Then
                        iHeight = -1
                    End If

                    Dim cThickness As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.Thickness, m_iUnits, iPageUnit)

                    Dim dWith As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.Width, m_iUnits, iPageUnit)
                    Dim dHeight As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.Height, m_iUnits, iPageUnit)
                    Dim dZpos As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.ZPosition, m_iUnits, iPageUnit)

                    Dim xSTart As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.Position.X, m_iUnits, iPageUnit)
                    Dim ySTart As Double = cUnit.ConvertUnits(m_objICPage, cDoorWin.Position.Y, m_iUnits, iPageUnit)

                    Dim xEnd As Double = xSTart + dWith * Math.Cos(cDoorWin.Angle * Math.PI / 180.0)
                    Dim yEnd As Double = ySTart + dWith * Math.Sin(cDoorWin.Angle * Math.PI / 180.0)

                    Dim pVect As New devDept.Geometry.Vector3D(New devDept.Geometry.Point3D(xSTart, ySTart, dZpos), New devDept.Geometry.Point3D(xEnd, yEnd, dZpos))
                    Dim pVect1 As New devDept.Geometry.Vector3D(New devDept.Geometry.Point3D(xSTart, ySTart, dZpos), New devDept.Geometry.Point3D(xEnd, yEnd, dZpos + dHeight))

                    Dim pVectWall As devDept.Geometry.Vector3D
                    pVectWall = devDept.Geometry.Vector3D.Cross(pVect, pVect1)

                    ' The base edge is moved along the horizontal wall normal by the factor
                    ' -iHeight, which is opposite the later extrusion. The cutting box therefore
                    ' starts behind the base line and extends past it.
                    Dim v4 As New ICAOCommon.ICVector4d
                    Dim v4Final As New ICAOCommon.ICVector4d
                    Dim v4Orig As New ICAOCommon.ICVector4d
                    v4.SetPosition(xSTart, ySTart, 0)
                    v4Final.SetPosition(xEnd, yEnd, 0)
                    v4Orig.SetPosition(pVectWall.X, pVectWall.Y, v4Orig.Z)
                    v4.MoveAlongVector(v4Orig, cThickness * -iHeight)
                    v4Final.MoveAlongVector(v4Orig, cThickness * -iHeight)

                    xSTart = v4.X
                    ySTart = v4.Y

                    xEnd = v4Final.X
                    yEnd = v4Final.Y

                    '1
                    Dim cLineDevDept As devDept.Eyeshot.Entities.Line
                    cLineDevDept = New devDept.Eyeshot.Entities.Line(xSTart, ySTart, dZpos, xEnd, yEnd, dZpos)
                    cCompE(0) = cLineDevDept

                    '2

                    cLineDevDept = New devDept.Eyeshot.Entities.Line(xEnd, yEnd, dZpos, xEnd, yEnd, dZpos + dHeight)
                    cCompE(1) = cLineDevDept

                    '3
                    cLineDevDept = New devDept.Eyeshot.Entities.Line(xEnd, yEnd, dZpos + dHeight, xSTart, ySTart, dZpos + dHeight)
                    cCompE(2) = cLineDevDept

                    '4
                    cLineDevDept = New devDept.Eyeshot.Entities.Line(xSTart, ySTart, dZpos + dHeight, xSTart, ySTart, dZpos)
                    cCompE(3) = cLineDevDept

                    Dim cCurve As devDept.Eyeshot.Entities.CompositeCurve = New devDept.Eyeshot.Entities.CompositeCurve(cCompE)

                    ' The cutter is extruded three times the thickness toward iHeight; a thickness
                    ' of 100 gives an extrusion of 300, so the cut reaches through the wall from
                    ' the shifted edge.
                    pVectWall.Length = cThickness * 3 * iHeight

                    Dim xSolidToDiff As devDept.Eyeshot.Entities.Solid = devDept.Eyeshot.Entities.Solid.Extrude(cCurve, 0.001, pVectWall, True)

                    ' If Difference returns Nothing the wall is left as it was. Otherwise only the
                    ' first resulting solid is kept, so when the cut splits the wall, the other
                    ' pieces are not carried forward.
                    Dim cSolidCyl() As devDept.Eyeshot.Entities.Solid = devDept.Eyeshot.Entities.Solid.Difference(Of devDept.Eyeshot.Entities.Solid)(cPartWall, xSolidToDiff)

                    If cSolidCyl IsNot Nothing Then
                        cPartWall = cSolidCyl(0)
                    End If


                Catch objE As Exception
                    ' A failed cut is ignored, and the loop moves on to the next opening with the
                    ' wall unchanged.
                    Continue For
                End Try


            End If

        Next

    End Sub

#End Region


#End Region

End Class
