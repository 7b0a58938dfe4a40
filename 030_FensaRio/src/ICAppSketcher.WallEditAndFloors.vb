' Keeps the 3D shapes of a sketch in step with its wall, floor and roof data. For a wall, the
' geometry stored as text variables on the part is compared with the Wall object: a changed
' footprint, thickness or direction deletes and rebuilds the wall solid, a changed height only
' alters the existing extrusion, and the stored variables are then rewritten. Floors and roofs are
' always deleted and, only when active, rebuilt through CreateFloorPart and placed in Z. Lengths
' are converted from the sketch units m_iUnits to the length units of m_objICPage before they
' reach the scene.
Imports ICEnums = FensaRio.FensaRioEnums
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports ICAOCommon
Imports DordaTra

Partial Public Class ICAppSketcher

#Region "members"
    'Escena

#End Region

#Region "Edit walls"
    'Main method > Edit one wall, no compute areas
    Private Sub EditWallPart(ByVal objPart As Object, ByVal cWall As FensaRio.Wall)
        Dim bEdit As Boolean
        Dim bChanged As Boolean
        Dim strAux() As String
        Dim objWall As Object
        Dim objShapePart As Object
        Dim oScene As ICAOCommon.SceneUtils
        Dim objWallSolid As Object
        Dim connUtils As ICAOCommon.UnitUtils
        Dim dHeight As Double
        Dim iUnitsType As Long
        Dim objExtrusion As Object
        Try
            ' Parts without a variable component are left untouched, and only the first one is
            ' read. Its numbered slots hold the wall as text: 10 class, 11 key, 12 thickness, 13
            ' height, 14 direction, 15 to 18 the corner points, 19 and 20 the next and previous
            ' keys.
            If objPart.Components(EyeShapeComponentTypes.triVariable).Count Then
                bChanged = False
                objWall = objPart.Components(EyeShapeComponentTypes.triVariable).Item(1)

                'Is different?
                If Not (Val(objWall.Variable(EyeVariableComponentVariables.triNumber, 12).Value) = cWall.Thickness) Then bChanged = True '#1
                If Not (Val(objWall.Variable(EyeVariableComponentVariables.triNumber, 14).Value) = cWall.Direction.ToString) Then bChanged = True '#2
                ' Points are stored as "x ; y" with period decimals; Val skips spaces and stops at
                ' the first non-numeric character, so "1.5 ; 2" splits into "1.5 " and " 2", which
                ' read as 1.5 and 2.
                strAux = objWall.Variable(EyeVariableComponentVariables.triNumber, 15).Value.ToString.Split(";")
                If Not (Val(strAux(0)) = cWall.P0.X) Or Not (Val(strAux(1)) = cWall.P0.Y) Then bChanged = True '#3
                strAux = objWall.Variable(EyeVariableComponentVariables.triNumber, 16).Value.ToString.Split(";")
                If Not (Val(strAux(0)) = cWall.P1.X) Or Not (Val(strAux(1)) = cWall.P1.Y) Then bChanged = True '#4
                strAux = objWall.Variable(EyeVariableComponentVariables.triNumber, 17).Value.ToString.Split(";")
                If Not (Val(strAux(0)) = cWall.P2.X) Or Not (Val(strAux(1)) = cWall.P2.Y) Then bChanged = True '#5
                strAux = objWall.Variable(EyeVariableComponentVariables.triNumber, 18).Value.ToString.Split(";")
                If Not (Val(strAux(0)) = cWall.P3.X) Or Not (Val(strAux(1)) = cWall.P3.Y) Then bChanged = True '#6
                ' The neighbour keys are written on every call, whether or not anything else
                ' changed, so the links stay current without a rebuild.
                objWall.Variable(EyeVariableComponentVariables.triNumber, 19).Value = cWall.KeyNext
                objWall.Variable(EyeVariableComponentVariables.triNumber, 20).Value = cWall.KeyPrevious
                bEdit = False
                ' The old solid, found by the wall key, is deleted before the new one is created
                ' so the part does not end up holding two wall solids.
                If bChanged Then
                    'delete
                    objWallSolid = GetWallIShape(objPart, cWall.Key)    'Get solid
                    If Not objWallSolid Is Nothing Then
                        oScene = New ICAOCommon.SceneUtils
                        oScene.DeleteShape(objWallSolid)
                    End If
                    'Re-create
                    Call CreateWallIShape(objPart, cWall)

                    bEdit = True
                Else
                    ' Height is checked only when nothing else changed; a height-only change edits
                    ' the existing extrusion instead of rebuilding the solid.
                    If Not (Val(objWall.Variable(EyeVariableComponentVariables.triNumber, 13).Value) = cWall.Height) Then
                        'Move only solid
                        objWallSolid = GetWallIShape(objPart, cWall.Key)    'Get solid
                        If Not objWallSolid Is Nothing Then
                            connUtils = New UnitUtils
                            iUnitsType = connUtils.GetPageLengthUnits(m_objICPage)
                            objExtrusion = objWallSolid.Components(EyeShapeComponentTypes.triSweep).Item(1)
                            ' The height goes from sketch units to page length units before it
                            ' becomes the upward extrude distance. If no solid is found, bEdit
                            ' stays False and the stored variables are not rewritten.
                            dHeight = connUtils.ConvertUnits(m_objICPage, cWall.Height, m_iUnits, iUnitsType)
                            objExtrusion.Variable(EyeSolidComponentVariables.triExtrudeDistUp).Value = dHeight
                            bEdit = True
                        End If
                    End If
                End If

                If bEdit Then
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 10).Value = "WALL" 'Clase
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 11).Value = cWall.Key
                    ' Commas are turned into periods so the next call's Val comparisons read the
                    ' values back whatever the culture's decimal separator.
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 12).Value = cWall.Thickness.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 13).Value = cWall.Height.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 14).Value = cWall.Direction.ToString
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 15).Value = cWall.P0.X.ToString.Replace(",", ".") & " ; " & cWall.P0.Y.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 16).Value = cWall.P1.X.ToString.Replace(",", ".") & " ; " & cWall.P1.Y.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 17).Value = cWall.P2.X.ToString.Replace(",", ".") & " ; " & cWall.P2.Y.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 18).Value = cWall.P3.X.ToString.Replace(",", ".") & " ; " & cWall.P3.Y.ToString.Replace(",", ".")
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 19).Value = cWall.KeyNext
                    objWall.Variable(EyeVariableComponentVariables.triNumber, 20).Value = cWall.KeyPrevious
                End If
                ' Texture and update run on every call, even when no geometry changed.
                ApplyTextureToPart(objPart, cWall.Texture, cWall.Reflection)
                objPart.Update()
            End If
        Catch ex As Exception
            ' Breaks into the debugger only when one is attached; Throw then rethrows the original
            ' exception with its stack trace.
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Throw
        End Try
    End Sub

#End Region

#Region "Floors"

    ''' <summary>Create/Edit Parent floor part</summary>
    ''' <param name="objAss">Parent assembly</param>
    ''' <param name="cFloor">Floor/Roof member data</param>
    ''' <remarks></remarks>
    Private Sub CreateFloor(ByVal objAss As Object, ByVal cFloor As Floor)
        Dim connUtils As ICAOCommon.UnitUtils
        Dim dThickness As Double
        Dim iUnitsType As Long
        Dim objShapeFloor As Object
        Dim oScene As ICAOCommon.SceneUtils

        ' The existing floor (type 0) is deleted before the active check, so an inactive floor
        ' just loses its shape and the method ends.
        objShapeFloor = GetIShapeFloorFromAssembly(objAss, 0)  'Existe? 0 Floor - 1 Roof
        If Not objShapeFloor Is Nothing Then
            'Si existe lo borro
            oScene = New ICAOCommon.SceneUtils
            oScene.DeleteShape(objShapeFloor)
        End If

        'Only creates active floor
        If Not cFloor.IsActive Then
            Exit Sub
        End If

        connUtils = New UnitUtils
        iUnitsType = connUtils.GetPageLengthUnits(m_objICPage)
        dThickness = connUtils.ConvertUnits(m_objICPage, cFloor.Thickness, m_iUnits, iUnitsType)
        objShapeFloor = CreateFloorPart(objAss, cFloor, 0)
        ' The floor is lowered by its own converted thickness; a thickness of 20 page units puts
        ' its Z position at -20.
        Call Utils.SetShapeZPosition(objShapeFloor, -dThickness)
        objShapeFloor.name = "Floor"
    End Sub

    ''' <summary>Create/Edit Parent roof part</summary>
    ''' <param name="objAss">Parent assembly</param>
    ''' <param name="cFloor">Floor/Roof member data</param>
    ''' <remarks></remarks>
    Private Sub CreateRoof(ByVal objAss As Object, ByVal cFloor As Floor, ByVal dPosZ As Double)
        Dim objShapeFloor As Object
        Dim oScene As ICAOCommon.SceneUtils
        Dim connUtils As ICAOCommon.UnitUtils
        Dim dPosZaux As Double
        Dim iUnitsType As Long

        ' Same delete-then-rebuild order as CreateFloor, but for the roof (type 1).
        objShapeFloor = GetIShapeFloorFromAssembly(objAss, 1)  'Existe? 0 Floor - 1 Roof
        If Not objShapeFloor Is Nothing Then
            'Si existe lo borro
            oScene = New ICAOCommon.SceneUtils
            oScene.DeleteShape(objShapeFloor)
        End If

        'Only creates active floor
        If Not cFloor.IsActive Then
            Exit Sub
        End If

        'Create Roof
        objShapeFloor = CreateFloorPart(objAss, cFloor, 1)
        objShapeFloor.name = "Roof"
        'Position Z Roof = ultimo nivel de planta
        connUtils = New UnitUtils
        iUnitsType = connUtils.GetPageLengthUnits(m_objICPage)
        ' dPosZ arrives in sketch units and is converted to page length units before the roof is
        ' placed at that height.
        dPosZaux = connUtils.ConvertUnits(m_objICPage, dPosZ, m_iUnits, iUnitsType)
        Call Utils.SetShapeZPosition(objShapeFloor, dPosZaux)
    End Sub

    'Main method > Create only Parent floor part
    Private Function CreateFloorPart(ByVal objAss As Object, ByVal cFloor As Floor, ByVal iType As Integer) As Object
        Dim dThickness As Double
        Dim objSolid As Object
        Dim objExtr As Object
        Dim connUtils As ICAOCommon.UnitUtils
        Dim iUnitsType As Long
        Dim dLenght As Double
        Dim dPosY As Double

        connUtils = New UnitUtils
        iUnitsType = connUtils.GetPageLengthUnits(m_objICPage)
        dThickness = connUtils.ConvertUnits(m_objICPage, cFloor.Thickness, m_iUnits, iUnitsType)
        dLenght = connUtils.ConvertUnits(m_objICPage, cFloor.Bounds.Delta.Y, m_iUnits, iUnitsType)
        dPosY = connUtils.ConvertUnits(m_objICPage, cFloor.Bounds.Delta.X, m_iUnits, iUnitsType)
        ' iType, 0 for floor and 1 for roof, is passed through to build the solid of the matching
        ' kind.
        objSolid = CreateFloorRoofPart(objAss, cFloor, iType)
        objExtr = objSolid.Components(EyeShapeComponentTypes.triProfile).Item(1).shapes.item(1)
        'Texture
        Call ApplyTextureToPart(objSolid, cFloor.Texture, cFloor.Reflection)
        'Update
        objSolid.Update()
        connUtils = Nothing
        ' The solid is returned textured and updated; callers set its name and Z position.
        Return objSolid
    End Function

#End Region


End Class
