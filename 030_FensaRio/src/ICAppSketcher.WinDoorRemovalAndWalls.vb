' Deletes window and door shapes whose tag is missing from a supplied list, and finds wall shapes
' by tag. Shapes sit in the first group component of m_objArchAssembly. Each shape's first
' variable component holds a type marker in variable 10 ("WINDOOR" or "WALL") and a tag in
' variable 11. RemoveDeletedWinDoors checks top-level shapes first, then the children of each
' wall's first group. GetWall and GetWallIShape do the same marker-and-tag match, at top level and
' inside one given shape. Option Strict Off lets the late-bound calls on Object compile.
Option Strict Off
Option Explicit On

Partial Public Class ICAppSketcher

    ''' <summary>
    ''' A shape is kept only when some item's key property equals its tag. An empty cWinDoor deletes
    ''' every tagged window or door. Shapes with an empty tag are never deleted.
    ''' </summary>
    Private Sub RemoveDeletedWinDoors(ByVal cWinDoor As ArrayList)
        If m_objArchAssembly Is Nothing Then Exit Sub

        Dim objPart As Object
        Dim objVar As Object
        Dim i As Integer
        Dim strTag As String

        Debug.Print(m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).Shapes.Count())
        ' Counting down from Count to 1 keeps the remaining lower indices valid if DeleteShape
        ' removes the shape from this 1-based collection.
        For i = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.count To 1 Step -1
            objPart = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.item(i)
            objVar = Nothing
            strTag = ""
            ' Shapes with no variable component carry no marker or tag, so they are skipped.
            If objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVar = objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1)
                If objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR" Then
                    strTag = objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
                    If strTag <> "" Then
                        Dim bFound As Boolean = False
                        ' This is a linear scan of the list for every tagged shape, so the cost
                        ' grows with shapes times list items.
                        For j As Integer = 0 To cWinDoor.Count - 1
                            If cWinDoor(j).key = strTag Then
                                bFound = True
                                Exit For
                            End If
                        Next

                        ' A new SceneUtils instance is created for each deletion rather than
                        ' shared.
                        If Not bFound Then
                            Dim pSceneUtils As ICAOCommon.SceneUtils
                            pSceneUtils = New ICAOCommon.SceneUtils
                            pSceneUtils.DeleteShape(objPart)
                        End If
                    End If
                End If
            End If
        Next

        Dim objPartIShape As Object
        Dim objVarIShape As Object
        Dim k As Integer
        Dim strTagFromIShape As String
        ' The second pass re-reads Count, so it only sees the top-level shapes left after the
        ' first pass.
        For k = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.count To 1 Step -1
            objPartIShape = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.item(k)
            objVarIShape = Nothing
            strTagFromIShape = ""
            If objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVarIShape = objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1)
                If objVarIShape.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL" Then

                    ' Only the first group of each wall is searched, and only one level deep.
                    ' objPart and objVar are reused from the first pass, so they no longer point
                    ' at top-level shapes here.
                    For n As Integer = objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.count To 1 Step -1
                        objPart = objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.item(n)
                        If objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0 Then
                            objVar = objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1)
                            If objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR" Then
                                strTagFromIShape = objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
                                If strTagFromIShape <> "" Then
                                    Dim bFound As Boolean = False
                                    For j As Integer = 0 To cWinDoor.Count - 1
                                        If cWinDoor(j).key = strTagFromIShape Then
                                            bFound = True
                                            Exit For
                                        End If
                                    Next

                                    If Not bFound Then
                                        Dim pSceneUtils As ICAOCommon.SceneUtils
                                        pSceneUtils = New ICAOCommon.SceneUtils
                                        pSceneUtils.DeleteShape(objPart)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no assembly or no top-level wall has this tag. Because the
    ''' scan runs backward, a duplicate tag resolves to the highest index. For example, walls tagged
    ''' "A" at indices 2 and 5 return the shape at index 5.
    ''' </summary>
    Private Function GetWall(ByVal strKey As String) As Object
        GetWall = Nothing
        If m_objArchAssembly Is Nothing Then Exit Function

        Dim objPart As Object
        Dim objVar As Object
        Dim i As Integer

        For i = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.count To 1 Step -1
            objPart = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.item(i)
            objVar = Nothing
            If objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVar = objPart.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1)
                ' A tag match alone is not enough; the marker must be "WALL", so a window with the
                ' same tag is never returned.
                If objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL" Then
                    If strKey = objVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value Then
                        GetWall = objPart
                        Exit For
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' objPart is used without a Nothing check, so the caller must pass a shape that has a group
    ''' component. The match rules and the backward, last-index-wins order are the same as in
    ''' GetWall.
    ''' </summary>
    Private Function GetWallIShape(ByVal objPart As Object, ByVal strKey As String) As Object
        GetWallIShape = Nothing

        Dim objPartIShape As Object
        Dim objVarIShape As Object
        Dim k As Integer
        For k = objPart.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.count To 1 Step -1
            objPartIShape = objPart.Components(DordaTra.EyeShapeComponentTypes.triGroup)(1).shapes.item(k)
            objVarIShape = Nothing
            If objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objVarIShape = objPartIShape.Components(DordaTra.EyeShapeComponentTypes.triVariable)(1)
                If objVarIShape.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WALL" Then

                    If strKey = objVarIShape.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value Then
                        GetWallIShape = objPartIShape
                        Exit For
                    End If

                End If
            End If
        Next
    End Function

End Class
