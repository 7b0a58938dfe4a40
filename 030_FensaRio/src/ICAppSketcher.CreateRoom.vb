' Builds or refreshes a room scene on the active page from lists of walls, polylines, doors and
' windows, lights, a floor and a roof. The source drawing unit is first mapped to a page unit.
' When Utils.IsRunningOnICCompose reports true, the work goes to CreateRoomInViewer instead.
' Otherwise every part is placed inside one group assembly held in m_objArchAssembly, which
' createNewAssembly builds on first use and whose variable component stores the file buffer rows
' and a removal flag. Walls and polylines are matched to existing shapes by key and created or
' edited; their greatest height then drives roof and light placement.
Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports WW.Math
Imports WW.Cad.Base
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables
Imports WW.Cad.Drawing
Imports DordaTra
Imports System.Windows.Forms
Imports interop.ICApiIronCAD
Imports FensaRio.FensaRio
Imports ICAOCommon.UnitUtils
Imports AlbeVia
Imports FensaRio.IrcLib





Partial Public Class ICAppSketcher


    ' current page

    'Arch New Unit

    ' Architecture Assembly

    ' Class Id
    Private Const CLASS_ASS_ID As String = "{B9912B64-7D97-45C8-AA00-76851543CA93}"


    Public Sub CreateRoom(ByVal cWallList As ArrayList, ByVal cPolyList As ArrayList, ByVal cDoorWinList As ArrayList, ByVal cLights As ArrayList, ByVal cFloor As Floor, ByVal cRoof As Floor, ByVal iUnits As WW.Cad.Model.DrawingUnits, ByVal strFileBuff() As String)


        ' The viewer path returns early, so m_iUnits and m_objArchAssembly are left untouched on
        ' that route.
        If Utils.IsRunningOnICCompose(m_objICAppl) Then
            CreateRoomInViewer(cWallList, cPolyList, cDoorWinList, cLights, cFloor, cRoof, iUnits, strFileBuff)
            Return
        End If

        Try
            'Arch New Unit
            Select Case iUnits
                Case WW.Cad.Model.DrawingUnits.Meters
                    m_iUnits = ICUnit.UNIT_METERS
                Case WW.Cad.Model.DrawingUnits.Centimeters
                    m_iUnits = ICUnit.UNIT_CENTIMETERS
                Case WW.Cad.Model.DrawingUnits.Millimeters
                    m_iUnits = ICUnit.UNIT_MILLIMETERS
                Case WW.Cad.Model.DrawingUnits.Inches
                    m_iUnits = ICUnit.UNIT_INCHES
                Case WW.Cad.Model.DrawingUnits.Feet
                    m_iUnits = ICUnit.UNIT_FEET
                Case WW.Cad.Model.DrawingUnits.Yards
                    m_iUnits = ICUnit.UNIT_YARDS
                ' Unitless and any other DrawingUnits value fall back to millimetres, and every
                ' later ConvertUnits call relies on m_iUnits set here.
                Case WW.Cad.Model.DrawingUnits.Unitless
                    m_iUnits = ICUnit.UNIT_MILLIMETERS
                Case Else
                    m_iUnits = ICUnit.UNIT_MILLIMETERS
            End Select


            ' Holds the greatest wall or polyline height. For example, walls of 2.7 and 3.0 and a
            ' polyline of 2.5 leave 3.0, which goes to CreateRoof and to the light heights.
            Dim alfa As Double = 0

            ' With both lists empty, doors, floor, roof and lights are all skipped, but the page
            ' is still fitted and updated below.
            If (cWallList.Count > 0 Or cPolyList.Count > 0) Then

                ' create new assembly if necessary
                If (m_objArchAssembly Is Nothing) Then
                    ' The assembly goes under the page shape's first group component and is kept
                    ' in the field, so later calls reuse it.
                    m_objArchAssembly = createNewAssembly(m_objICPage.Shape)
                End If

                ' begin update
                Dim objvar As Object = m_objArchAssembly.Components(EyeShapeComponentTypes.triVariable).item(1)

                Dim i As Integer = 0

                ' Buffer lines go to rows 10 onward, and the last array element is not written.
                ' With 5 lines, rows 10 to 13 are set and i ends at 4, so clearing starts at row
                ' 14; an empty or one-line buffer writes nothing and clearing starts at row 10.
                For i = 0 To strFileBuff.Length - 2
                    objvar.Variable(EyeVariableComponentVariables.triNumber, 10 + i).Value = strFileBuff(i)
                Next

                'clear the old rows left past the new end
                Do While objvar.Variable(EyeVariableComponentVariables.triNumber, 10 + i).Value <> ""
                    ' Clearing stops at the first row that is already empty, so it assumes the old
                    ' rows were contiguous.
                    objvar.Variable(EyeVariableComponentVariables.triNumber, 10 + i).Value = ""
                    i += 1
                Loop

                ' Only the local parameter is released; the caller's array variable is unaffected.
                strFileBuff = Nothing

                ' Row 3 works as a flag: a value of 1 removes the existing room before rebuilding.
                ' It is then reset to 0 so the next call does not remove it again.
                If objvar.Variable(EyeVariableComponentVariables.triNumber, 3).Value = 1 Then
                    'Remove Room
                    RemoveRoom()
                End If
                objvar.Variable(EyeVariableComponentVariables.triNumber, 3).Value = 0

                ' remove deleted walls
                RemoveDeletedWalls(cWallList)

                ' create or update walls
                Dim iWall As Integer
                For iWall = 0 To cWallList.Count - 1

                    ' A list item that is not a Wall throws here, and the outer handler then skips
                    ' all remaining steps except the final fit and update.
                    Dim objWall As Wall = CType(cWallList(iWall), Wall)

                    ' Get wall shape
                    Dim objShape As Object = GetWall(objWall.Key)
                    ' Walls absent from the list were already removed, so this key lookup finds
                    ' only surviving walls to edit; an unknown key creates a new part.
                    If objShape Is Nothing Then
                        ' create a new wall
                        CreateWallPart(m_objArchAssembly, objWall)
                    Else
                        ' update wall
                        EditWallPart(objShape, objWall)
                    End If

                    'get max height
                    If alfa < objWall.Height Then
                        alfa = objWall.Height
                    End If

                Next


                ' remove deleted poligonals
                RemoveDeletedPoligonals(cPolyList)

                ' create or update poligonals
                Dim iPoly As Integer
                ' Polylines follow the same order as walls: remove the missing ones, then create
                ' or edit by key, while also raising the maximum height.
                For iPoly = 0 To cPolyList.Count - 1

                    Dim objPoly As Polyline = CType(cPolyList(iPoly), Polyline)

                    ' Get poligonal shape
                    Dim objShape As Object = GetPolygonal(objPoly.Key)
                    If objShape Is Nothing Then
                        ' create a new poligonal
                        CreatePolyPart(m_objArchAssembly, objPoly)
                    Else
                        ' update poligonal
                        EditPolyPart(objShape, objPoly)
                    End If

                    'get max height
                    If alfa < objPoly.Height Then
                        alfa = objPoly.Height
                    End If

                Next

                ' remove deleted windows and doors
                RemoveDeletedWinDoors(cDoorWinList)

                Dim objSceneUtils As New ICAOCommon.SceneUtils()

                'create or update windows and doors
                Dim iWinDoor As Integer
                For iWinDoor = 0 To cDoorWinList.Count - 1

                    ' Doors and windows are never edited in place. Any shape with this key and its
                    ' HI shape are deleted, then rebuilt on each call through late-bound key and
                    ' name members.
                    Dim objShape As Object = GetWinDoor(cDoorWinList(iWinDoor).key)
                    If Not objShape Is Nothing Then

                        objSceneUtils.DeleteShape(objShape)

                    End If

                    'Create HiShape
                    Dim objHiShape As Object = Nothing
                    objHiShape = GetHIShapeWinDoor(cDoorWinList(iWinDoor), cDoorWinList(iWinDoor).key)

                    If Not objHiShape Is Nothing Then

                        objSceneUtils.DeleteShape(objHiShape)

                    End If

                    ' An entry with an empty name gets no part, but it still gets its HI shape.
                    If cDoorWinList(iWinDoor).name <> "" Then
                        CreateWinDoorPart(m_objArchAssembly, cDoorWinList(iWinDoor))
                    End If

                    CreateHIShapeWinDoor(cDoorWinList(iWinDoor))


                Next

                ' create floor and roof
                CreateFloor(m_objArchAssembly, cFloor)
                ' The roof receives the maximum wall or polyline height found above.
                CreateRoof(m_objArchAssembly, cRoof, alfa)


                ' An empty light list leaves the scene's existing lights as they are; a non-empty
                ' one replaces all of them.
                If cLights.Count > 0 Then

                    Dim aa As Integer = 0

                    'Remove Lights
                    RemoveExistingLights()

                    Dim iLight As Integer
                    For iLight = 0 To cLights.Count - 1

                        Dim objLight As Ligth = CType(cLights(iLight), Ligth)

                        'create Light
                        CreateLight(objLight)

                        Dim objUtils As New ICAOCommon.UnitUtils
                        ' Light positions arrive in m_iUnits and are converted into this current
                        ' page length unit before placement.
                        Dim unitOld As Long = objUtils.GetPageLengthUnits(m_objICPage)

                        Debug.Print(m_objICPage.shape.Components(EyeShapeComponentTypes.triGroup).item(1).shapes.count)

                        Dim yy As Integer
                        ' Scans the first group's shapes from last to first and positions only the
                        ' first shape that has a light component, then stops. A shape that throws
                        ' when its components are read is skipped, and the scan goes on.
                        For yy = CInt(m_objICPage.shape.Components(EyeShapeComponentTypes.triGroup).item(1).shapes.count) To 1 Step -1

                            Dim objShape As Object = Nothing

                            objShape = m_objICPage.shape.Components(EyeShapeComponentTypes.triGroup).item(1).shapes.item(yy)
                            Try
                                If objShape.Components(EyeShapeComponentTypes.triLight).count > 0 Then

                                    Debug.Print(objShape.name)
                                    ' A negative height takes the room height. TypeLight 0
                                    ' measures down from the room height, so with alfa 3000 and
                                    ' Height 200 the light is placed at 2800. TypeLight 2 is
                                    ' lowered by 10 mm converted into m_iUnits.
                                    Dim Height As Double = objLight.Height

                                    'Imposta l'altezza in base all'altezza dell'ambiente
                                    If objLight.Height < 0 Then
                                        Height = alfa
                                    End If

                                    'Luce incassata
                                    If (objLight.TypeLight = 0) Then
                                        Height = alfa - objLight.Height

                                        'Abbassamento parallelepipedo
                                    ElseIf objLight.TypeLight = 2 Then
                                        Height = Height - objUtils.ConvertUnits(m_objICPage, 10, ICUnit.UNIT_MILLIMETERS, m_iUnits)
                                    End If

                                    'Position
                                    Dim newX As Double = objUtils.ConvertUnits(m_objICPage, objLight.Position.X, m_iUnits, unitOld)
                                    Dim newY As Double = objUtils.ConvertUnits(m_objICPage, objLight.Position.Y, m_iUnits, unitOld)
                                    Dim newZ As Double = objUtils.ConvertUnits(m_objICPage, Height, m_iUnits, unitOld)
                                    Utils.SetShapePosition(objShape, newX, newY, newZ)

                                    'Direction
                                    If objLight.Direction = 0 Then
                                        ' Direction 0 turns the shape half a turn (π radians),
                                        ' with 1 as the first argument to rotate.
                                        objShape.rotate(1, Math.PI)
                                    End If

                                    aa = aa + 1
                                    Exit For

                                End If
                            Catch ex As Exception

                            End Try

                        Next

                    Next

                End If

            End If

        Catch ex As Exception

            ' Any failure shows the full exception text, and execution still continues to the fit
            ' and update below.
            MessageBox.Show(ex.ToString)
        End Try

        ' Runs on every non-viewer call, including after an error or when there are no walls or
        ' polylines.
        m_objICPage.ActivePane.FitGeometry()
        m_objICPage.update()

    End Sub

    ''' <summary>
    ''' Removes every light from the active scene document's light manager, going from the last
    ''' index down to 0 so each removal does not shift indices still to be visited.
    ''' </summary>
    Private Sub RemoveExistingLights()

        Dim objLightMgr As IZLightMgr

        Dim objZSceneDoc As IZSceneDoc = DirectCast(m_cIZBaseApp.ActiveDoc, IZSceneDoc)

        objLightMgr = objZSceneDoc.LightMgr

        For iLight As Integer = objLightMgr.Count - 1 To 0 Step -1

            objLightMgr.Remove(iLight)

        Next

    End Sub

    Private Sub CreateLight(ByVal cLight As Ligth)

        Dim objLightMgr As IZLightMgr
        Dim objZSceneDoc As IZSceneDoc = DirectCast(m_cIZBaseApp.ActiveDoc, IZSceneDoc)
        objLightMgr = objZSceneDoc.LightMgr

        Dim objNewLight As IZLight = Nothing
        Dim Intensity As Double = 0

        ' TypeLamp 0 to 3 all give Power / 100, so a power of 250 becomes 2.5; any other lamp type
        ' leaves the intensity at 0.
        Select Case cLight.TypeLamp
            Case 0
                Intensity = cLight.Power / 100
            Case 1
                Intensity = cLight.Power / 100
            Case 2
                Intensity = cLight.Power / 100
            Case 3
                Intensity = cLight.Power / 100
        End Select

        ' TypeLamp 2 always gives an area light. Otherwise TypeLight 0 gives a point light and 1
        ' or 2 a spot light; any other value adds no light.
        If Not cLight.TypeLamp = 2 Then

            If cLight.TypeLight = 0 Then
                objNewLight = objLightMgr.Add(eZLightType.Z_POINT_LIGHT)
                objNewLight.Intensity = Intensity
                objNewLight.On = True

            ElseIf cLight.TypeLight = 1 Or cLight.TypeLight = 2 Then
                objNewLight = objLightMgr.Add(eZLightType.Z_SPOT_LIGHT)
                objNewLight.Intensity = Intensity
                objNewLight.On = True
            End If

        Else

            objNewLight = objLightMgr.Add(eZLightType.Z_AREA_LIGHT)
            objNewLight.Intensity = Intensity
            objNewLight.On = True


        End If

        If Not objNewLight Is Nothing Then

            ' The config string is applied only when a light was actually added and the string is
            ' not empty.
            If Not cLight.Config = "" Then
                Utils.ApplyLightConfig(objNewLight, cLight.Config)
            End If

        End If

    End Sub


    ' create a new assembly with all components
    Function createNewAssembly(ByVal objParent As Object) As Object

        ' create archViewAss assembly
        Dim objArchViewAss As Object
        Dim objArchShape As Object
        Dim objEventComponent As Object
        Dim objAddOnComponent As Object

        ' The new group is placed under the parent's first group component, so the parent must
        ' already have one.
        objArchShape = objParent.Components(EyeShapeComponentTypes.triGroup).Item(1)

        ' create new engineering assembly inside archViewAss
        objArchViewAss = objArchShape.Shapes(EyeShapeTypes.triGroupShape).Add
        objArchViewAss.Name = "Room"

        ' create event component for Arch info
        objEventComponent = objArchViewAss.Components(EyeShapeComponentTypes.triVariable).Add
        ' Rows 0 and 1 get fixed marker strings; CreateRoom later uses row 3 and rows 10 onward of
        ' this same variable component.
        objEventComponent.Variable(EyeVariableComponentVariables.triNumber, 0).Value = "NorreLio"
        objEventComponent.Variable(EyeVariableComponentVariables.triNumber, 1).Value = "TalvaVel"

        ' create new Viewpoint behavior
        Dim objBehaviorComponent As Object

        ' An existing behavior component is reused rather than adding a second one.
        If (objArchViewAss.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0) Then
            objBehaviorComponent = objArchViewAss.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehaviorComponent = objArchViewAss.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' The assembly cannot be moved by the user, and both double-click and update events run
        ' the add-on.
        objBehaviorComponent.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
        objBehaviorComponent.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objBehaviorComponent.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = EyeEventActions.triExecuteAddOn

        'Create Add Component Class ID
        objAddOnComponent = objArchViewAss.Components(EyeShapeComponentTypes.triAddOn).Add()
        ' Links the assembly to the add-on class identified by CLASS_ASS_ID, which receives the
        ' events set just above.
        objAddOnComponent.Variable(EyeAddOnComponentVariables.triClassID).Value = CLASS_ASS_ID

        ' return archViewAss
        Return objArchViewAss


    End Function


End Class
