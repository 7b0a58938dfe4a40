' Keeps a scene assembly in step with the application's data. One routine writes a camera's view
' settings into numbered text slots of the assembly's first variable component. The others delete
' shapes from the assembly's first group component, judging each shape by text in numbered slots
' of its own first variable component: slot 10 holds a type tag and slot 11 a key. The removal
' routines walk the group's shapes from the last index down to 1 and pass each shape to be removed
' to SceneUtils.DeleteShape, and all component access is late-bound through Object references.
Imports WW
Imports WW.Cad.Model
Imports WW.Cad.Model.Tables
Imports WW.Math
Imports ICAOCommon
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry

Partial Public Class ICAppSketcher

    ''' <summary>
    ''' Writes the camera into the seven slots just before its "Key =&lt;key&gt;" slot, so one
    ''' camera record spans eight consecutive slots with the key last; nothing is written when the
    ''' key is not found.
    ''' </summary>
    Public Sub SaveCameraInfo(cActiveCamera As Camera)

        Dim ShapeComponents As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triVariable)

        Dim AComponent As Object = ShapeComponents.item(1)

        Dim contenutoVariable As String = ""
        Dim iCont As Integer = 0
        Dim bFound As Boolean = False
        ' Reads slots 10, 11, 12 and so on, stopping at the first match or after the first empty
        ' slot; a key placed beyond an empty slot is never reached.
        Do
            contenutoVariable = AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont).Value
            If contenutoVariable = "Key =" & cActiveCamera.Key Then
                bFound = True
                Exit Do
            End If
            iCont = iCont + 1
        Loop While (Not contenutoVariable = "")

        ' The key sits at slot 10 + iCont and the values fill the slots below it. For example, a
        ' key at slot 17 (iCont = 7) gives PTD 16, PTO 15, LookAtZ 14, RotationZ 13, Distance 12,
        ' Angle 11 and Height 10. Each number is converted with ToString and any comma is replaced
        ' by a dot, so the stored decimal separator is a dot even under a comma-decimal culture.
        ' PTD and PTO store only X and Y, joined by " ; ".
        If bFound Then

            '1 PTD
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 1).Value = "PTD =" & cActiveCamera.LookAt.X.ToString.Replace(",", ".") & " ; " & cActiveCamera.LookAt.Y.ToString.Replace(",", ".")

            '2 PTO
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 2).Value = "PTO =" & cActiveCamera.Position.X.ToString.Replace(",", ".") & " ; " & cActiveCamera.Position.Y.ToString.Replace(",", ".")

            '3 LookAtZ
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 3).Value = "LookAtZ =" & cActiveCamera.LookAtZ.ToString.Replace(",", ".")

            '4 RotationZ
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 4).Value = "RotationZ =" & cActiveCamera.RotationZ.ToString.Replace(",", ".")

            '5 Distance
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 5).Value = "Distance =" & cActiveCamera.Distance.ToString.Replace(",", ".")

            '6 Angle
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 6).Value = "Angle =" & cActiveCamera.Angle.ToString.Replace(",", ".")

            '7 Height
            AComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10 + iCont - 7).Value = "Height =" & cActiveCamera.Height.ToString.Replace(",", ".")


        End If


    End Sub

    ''' <summary>
    ''' Deletes every shape tagged WALL, POLYGONAL or WINDOOR at index 10, or GARDENIAFloor or
    ''' GARDENIARoof at index 1.
    ''' </summary>
    Private Sub RemoveRoom()

        Dim ShapeComponents As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)
        ' Sends the shape count to debug output only; it does not affect what is removed.
        Debug.Print(ShapeComponents.Item(1).Shapes.Count)


        Dim ShapeComponents1 As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)
        Dim iC As Integer = ShapeComponents1.Item(1).shapes.count


        ' Runs from the last index down to 1, and the collection is fetched again on each pass. If
        ' DeleteShape removes the shape from this collection, the shapes still to be visited keep
        ' their indices.
        While (iC >= 1)

            Dim oTempShape As Object
            oTempShape = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(iC)
            Dim bFound As Boolean = False

            ' A shape with no variable component carries no tags and is always kept.
            If oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

                Dim oTemp As Object = oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                If (oTemp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL") Then
                    bFound = True
                End If

                If (oTemp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL") Then
                    bFound = True
                End If

                If (oTemp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR") Then
                    bFound = True
                End If

                If (oTemp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIAFloor") Then
                    bFound = True
                End If

                If (oTemp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = "GARDENIARoof") Then
                    bFound = True
                End If

                ' A shape that matches several tests is still deleted only once.
                If bFound Then
                    Dim oToDel As New SceneUtils
                    oToDel.DeleteShape(oTempShape)
                End If


            End If

            iC = iC - 1
        End While


    End Sub

    ''' <summary>
    ''' Deletes WALL shapes whose slot-11 key matches the key member of no item in cWallList. Walls
    ''' with an empty key are kept, and an empty list deletes every keyed wall. For example, with
    ''' walls keyed A, B and C in the scene and a list holding A and C, only B is deleted.
    ''' </summary>
    Private Sub RemoveDeletedWalls(ByVal cWallList As ArrayList)
        'trovat tutti gli shape non piu presenti nella lista delle walls

        If Me.m_objArchAssembly Is Nothing Then
            Exit Sub
        End If

        Dim ShapeComponents As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)

        Debug.Print(ShapeComponents.Item(1).Shapes.Count)

        Dim ShapeComponents1 As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)
        Dim iC As Integer = ShapeComponents1.Item(1).shapes.count

        While (iC >= 1)
            Dim oTempShape As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(iC)
            Dim oWall As Object = Nothing
            Dim WallKey As String = ""
            If oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

                oWall = oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)

                If (oWall.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL") Then

                    WallKey = oWall.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value

                    ' An empty key cannot be matched against the list, so that wall is left in
                    ' place.
                    If Not WallKey = "" Then

                        Dim bFound As Boolean = False

                        For i As Integer = 0 To cWallList.Count - 1

                            If cWallList.Item(i).key = WallKey Then
                                bFound = True
                                Exit For
                            End If
                        Next

                        If bFound = False Then
                            Dim oToDel As New SceneUtils
                            oToDel.DeleteShape(oTempShape)
                        End If

                    End If

                End If

            End If

            iC = iC - 1
        End While

    End Sub

    ''' <summary>
    ''' Applies the same procedure as RemoveDeletedWalls to shapes tagged POLYGONAL, checking their
    ''' slot-11 keys against the key members of cPoly.
    ''' </summary>
    Private Sub RemoveDeletedPoligonals(ByVal cPoly As ArrayList)

        If Me.m_objArchAssembly Is Nothing Then
            Exit Sub
        End If

        Dim oTempShape As Object

        Dim ShapeComponents As Object = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)

        Dim iC As Integer = ShapeComponents.Item(1).shapes.count

        While (iC >= 1)

            oTempShape = Me.m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(iC)

            Dim oWall As Object = Nothing

            Dim WallKey As String = ""

            If oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

                oWall = oTempShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).item(1)

                If (oWall.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL") Then

                    WallKey = oWall.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value

                    If Not WallKey = "" Then

                        Dim bFound As Boolean = False

                        For i As Integer = 0 To cPoly.Count - 1

                            If cPoly.Item(i).key = WallKey Then
                                bFound = True
                                Exit For
                            End If

                        Next

                        ' The key was found in no item of cPoly, so the shape is deleted.
                        If bFound = False Then
                            Dim oToDel As New ICAOCommon.SceneUtils
                            oToDel.DeleteShape(oTempShape)
                        End If

                    End If

                End If

            End If

            iC = iC - 1
        End While

    End Sub

End Class
