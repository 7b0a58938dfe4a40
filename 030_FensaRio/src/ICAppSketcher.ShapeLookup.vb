' Looks up shapes in the architectural assembly's object model by a type tag and a key. Each
' lookup walks the children of a parent's first group component and reads each child's first
' variable component. A child matches when variable 10 equals a tag ("POLYGONAL" or "WINDOOR") and
' variable 11 equals the key. GetHIShapeWinDoor chains these lookups: it first resolves a host
' wall or polygonal, then searches that host's children for the window or door. Parameters and
' results are typed As Object, so the member calls on them are late-bound and checked only at run
' time.
Imports System.Security.Permissions


Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing

Imports Microsoft.VisualBasic


Partial Public Class ICAppSketcher


#Region "----Polygonal----"
    ''' <summary>
    ''' Returns Nothing when no assembly is loaded, because Exit Function leaves the default Nothing
    ''' result. The loop runs from the last child down, so when two children share a key the higher
    ''' index wins. For example, with 3 children where children 1 and 3 both match, child 3 is
    ''' returned.
    ''' </summary>
    Private Function GetPolygonal(ByVal strKey As String) As Object
        Dim objPoly As Object = Nothing

        If m_objArchAssembly Is Nothing Then
            Exit Function
        End If

        Dim objShape As Object
        ' Item(1) of the group components is read without checking the count, so the assembly is
        ' expected to hold at least one group component.
        For i As Integer = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.count To 1 Step -1
            objShape = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(i)

            Dim objTempVar As Object = Nothing
            ' Children with no variable component carry no tag and are skipped. Only the first
            ' variable component of a child is read.
            If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objTempVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                If objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL" Then
                    If strKey = objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value Then
                        objPoly = objShape
                        Exit For
                    End If
                End If
            End If
        Next i

        Return objPoly
    End Function

    ''' <summary>
    ''' Uses the same tag and key match as GetPolygonal, but searches the given part instead of the
    ''' stored assembly, and has no Nothing check on objPart.
    ''' </summary>
    Private Function GetPolygonalIShape(ByVal objPart As Object, ByVal strKey As String) As Object
        Dim objPoly As Object = Nothing

        Dim objShape As Object
        For i As Integer = objPart.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.count To 1 Step -1
            objShape = objPart.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(i)

            Dim objTempVar As Object = Nothing
            If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objTempVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                If objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "POLYGONAL" Then
                    If strKey = objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value Then
                        objPoly = objShape
                        Exit For
                    End If
                End If
            End If
        Next i

        Return objPoly
    End Function


    ''' <summary>
    ''' Walks the children in ascending order. It returns the child itself, not the floor that
    ''' GetIShapeFloorFromPart found inside it, for the first child where that call gives a result.
    ''' Unlike the other lookups, it checks that a group component exists before reading Item(1).
    ''' </summary>
    Private Function GetIShapeFloorFromAssembly(ByVal objParent As Object, ByVal iType As Integer) As Object
        Dim objIShapeFloor As Object
        If objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Count > 0 Then
            For i As Integer = 1 To objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Count
                objIShapeFloor = objParent.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes.Item(i)

                Dim objHIShapeFloor As Object
                objHIShapeFloor = GetIShapeFloorFromPart(objIShapeFloor, iType)

                If Not objHIShapeFloor Is Nothing Then
                    Return objIShapeFloor
                End If
            Next i
        End If

        Return Nothing
    End Function

#End Region

#Region "----WinDoor----"

    ''' <summary>
    ''' Mirrors GetPolygonal with the WINDOOR tag. It returns Nothing when no assembly is loaded,
    ''' and the highest-indexed match wins.
    ''' </summary>
    Private Function GetWinDoor(ByVal strKey As String) As Object
        Dim objWinDoor As Object = Nothing

        If m_objArchAssembly Is Nothing Then
            Exit Function
        End If

        Dim objShape As Object
        For i As Integer = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.count To 1 Step -1
            objShape = m_objArchAssembly.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(i)

            Dim objTempVar As Object = Nothing
            If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                objTempVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                If objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR" Then
                    If strKey = objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value Then
                        objWinDoor = objShape
                        Exit For
                    End If
                End If
            End If
        Next i

        Return objWinDoor
    End Function

    Private Function GetHIShapeWinDoor(ByVal cWinDoor As WinDoor, ByVal strKeyWinDoor As String) As Object
        Dim objWinDoor As Object = Nothing

        Dim objHIShapeRef As Object = Nothing

        Dim objShapeBox As Object

        ' In Visual Basic a Nothing string compares equal to an empty string, so a missing KeyWall
        ' also skips the wall lookup.
        If Not cWinDoor.KeyWall = "" Then
            objHIShapeRef = GetWall(cWinDoor.KeyWall)
        End If

        ' The polygonal host is tried only when no wall was found. A window or door that has both
        ' keys therefore resolves to its wall whenever that wall exists.
        If objHIShapeRef Is Nothing Then
            If Not cWinDoor.KeyPoly = "" Then
                objHIShapeRef = GetPolygonal(cWinDoor.KeyPoly)
            End If
        End If

        ' If no host was found, the result stays Nothing. The key is matched only among the host's
        ' own children, not across the whole assembly, and the children are searched from last to
        ' first.
        If Not objHIShapeRef Is Nothing Then

            For k As Integer = objHIShapeRef.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.count To 1 Step -1
                objShapeBox = objHIShapeRef.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).shapes.item(k)

                If objShapeBox.Components(DordaTra.EyeShapeComponentTypes.triVariable).count > 0 Then
                    Dim objTempVar As Object
                    objTempVar = objShapeBox.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)


                    If objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = "WINDOOR" Then

                        Dim strKeyWinDoorTemp As String
                        strKeyWinDoorTemp = objTempVar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value

                        If strKeyWinDoorTemp = strKeyWinDoor Then
                            objWinDoor = objShapeBox
                            Exit For
                        End If
                    End If
                End If

            Next k
        End If

        Return objWinDoor
    End Function


#End Region

End Class
