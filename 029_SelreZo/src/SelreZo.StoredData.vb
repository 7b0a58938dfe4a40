' Moves steel-profile settings between the shape's stored variables, its element custom properties
' and this class's fields. GetData reads the stored settings only when the first variable
' component is tagged "CustomSteel", then collects the profile shapes and pulls taper, size-box
' length and active-shape name from them. getTaperReshapeInfo and setTaperReshapeInfo convert
' taper data in both directions between sweep-component draft variables and the orientation codes
' 0 to 3 kept in fields. GetCustomData and getPreviousLenInCustomData read the element's custom
' properties. Option Strict Off lets the Object-typed shape calls be late-bound.
Option Strict Off
Option Explicit On

Imports DordaTra

Partial Public Class SelreZo

    ''' <summary>
    ''' Returns True only when the first variable component carries the "CustomSteel" tag and
    ''' GetIShapeSteels finds at least one profile shape; any other path falls through and returns
    ''' False.
    ''' </summary>
    Private Function GetData(objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim oVariable As Object
            oVariable = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Each setting is read from a fixed slot, either a name or a number variable; the slot
            ' order is the stored layout and must match wherever it is written.
            If oVariable.Variable(EyeVariableComponentVariables.triName, 1).Value = "CustomSteel" Then
                m_strDesCode = oVariable.Variable(EyeVariableComponentVariables.triName, 2).Value
                m_bUseDecimalInLen = oVariable.Variable(EyeVariableComponentVariables.triNumber, 3).Value
                m_iAutoPartNumber = oVariable.Variable(EyeVariableComponentVariables.triNumber, 4).Value
                m_lngCompID = oVariable.Variable(EyeVariableComponentVariables.triNumber, 6).Value
                m_iNumOfDecimals = oVariable.Variable(EyeVariableComponentVariables.triNumber, 7).Value
                m_strProfileModelName = oVariable.Variable(EyeVariableComponentVariables.triName, 10).Value
                m_strGroupName = oVariable.Variable(EyeVariableComponentVariables.triName, 11).Value
                m_strMatCode = oVariable.Variable(EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = oVariable.Variable(EyeVariableComponentVariables.triName, 17).Value
                m_bUsePNPrefix = oVariable.Variable(EyeVariableComponentVariables.triNumber, 47).Value
                m_strPNPrefix = oVariable.Variable(EyeVariableComponentVariables.triName, 47).Value
                m_dblPreviousLen = oVariable.Variable(EyeVariableComponentVariables.triNumber, 5).Value
                ' GetIShapeSteels must fill m_cIShapeList before the count check, and only the
                ' first shape in it supplies the taper info.
                GetIShapeSteels()
                If (m_cIShapeList.Count > 0) Then
                    getTaperReshapeInfo(m_cIShapeList(0))
                    m_dblL = getSizeboxLenghtOfComponent()
                    m_strActiveIShapeName = getActiveIShapeName()
                    Return True
                End If
            End If
        End If

    End Function

    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean

        Dim i As Integer
        Dim objValue As String
        Dim strTitle As String

        With cIZElem.CustomPropMgr(True)

            ' ReDim with Count gives Count + 1 entries, so index 0 stays empty and entries 1 to
            ' Count line up with the one-based GetAt loop.
            ReDim m_tDCustoms(.Count)

            For i = 1 To .Count
                ' Both strings are reset before each GetAt call so that a value from the previous
                ' entry does not carry over.
                strTitle = ""
                objValue = ""
                .GetAt(i, strTitle, objValue)
                m_tDCustoms(i).strTitle = strTitle
                m_tDCustoms(i).strValue = objValue
            Next i

        End With

    End Function

    Private Sub getTaperReshapeInfo(ByVal objIShape As Object)

        If (objIShape IsNot Nothing) Then

            Dim oVariable As Object
            oVariable = objIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

            ' Angles are kept as magnitudes here; setTaperReshapeInfo writes them back negated, so
            ' a stored -5 reads as 5 and is written back as -5.
            m_dEndTaperAngle = Math.Abs(oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneTop).Value)
            m_dStartTaperAngle = Math.Abs(oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneBottom).Value)

            Dim EEndTaperOrient As Integer = oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneOrientTop).Value
            Dim EStartTaperOrient As Integer = oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneOrientBottom).Value

            ' Draft-plane orientations in degrees map to codes 0 to 3, for example 180 becomes 2;
            ' any other value leaves the previous field unchanged.
            Select Case EStartTaperOrient
                Case 0
                    m_iStartTaperOrientation = 0
                Case 90
                    m_iStartTaperOrientation = 1
                Case 180
                    m_iStartTaperOrientation = 2
                Case 270
                    m_iStartTaperOrientation = 3
            End Select

            Select Case EEndTaperOrient
                Case 0
                    m_iEndTaperOrientation = 0
                Case 90
                    m_iEndTaperOrientation = 1
                Case 180
                    m_iEndTaperOrientation = 2
                Case 270
                    m_iEndTaperOrientation = 3
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Writes the same taper angles and orientations to the sweep component of every shape in
    ''' m_cIShapeList, reversing the degree-to-code mapping in getTaperReshapeInfo.
    ''' </summary>
    Private Sub setTaperReshapeInfo()

        Dim iEEndOrient As Integer
        Dim iEOrient As Integer
        Dim oIShape As Object = Nothing

        If (m_cIShapeList IsNot Nothing) Then
            For i As Integer = 0 To m_cIShapeList.Count - 1
                oIShape = m_cIShapeList.Item(i)

                Dim oVariable As Object
                oVariable = oIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)

                ' A code outside 0 to 3 keeps the degrees from the previous loop pass, or 0 on the
                ' first pass.
                Select Case (m_iStartTaperOrientation)
                    Case 0
                        iEOrient = 0
                    Case 1
                        iEOrient = 90
                    Case 2
                        iEOrient = 180
                    Case 3
                        iEOrient = 270
                End Select

                Select Case (m_iEndTaperOrientation)
                    Case 0
                        iEEndOrient = 0
                    Case 1
                        iEEndOrient = 90
                    Case 2
                        iEEndOrient = 180
                    Case 3
                        iEEndOrient = 270
                End Select

                oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneTop).Value = -m_dEndTaperAngle
                oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneBottom).Value = -m_dStartTaperAngle
                oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneOrientTop).Value = iEEndOrient
                oVariable.Variable(EyeSolidComponentVariables.triDraftPlaneOrientBottom).Value = iEOrient
                ' Both taper-extreme flags are set to 1 on each write, whatever the angles are.
                oVariable.Variable(EyeSolidComponentVariables.triFaceExtremeForTopTaper).Value = 1
                oVariable.Variable(EyeSolidComponentVariables.triFaceExtremeForBottomTaper).Value = 1
            Next
        End If
    End Sub

    Private Function getPreviousLenInCustomData(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As Double

        Dim dblPreviousLen As Double
        With cIZElement.CustomPropMgr(True)

            ' Any failure, such as a missing property or a value that cannot convert to Double, is
            ' swallowed and leaves the length at 0.
            Try
                Dim obj As Object = Nothing
                obj = .GetValueByName(My.Resources.CUSTOM_LENGTH)
                dblPreviousLen = obj
            Catch ex As Exception
                'do nothing
            End Try
        End With
        Return dblPreviousLen
    End Function

End Class
