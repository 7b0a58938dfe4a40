' Reads thread settings from a shape's first variable component into the class's member fields,
' then refines diameter, length and an edge width from the shape's geometry and its siblings. It
' also writes runout data back into the variable component of a second shape. GetData fills the
' fields and SetRunOutData writes its own runout fields, so the two methods share the class's
' member state. Both address the variable components by fixed name and number slots.
Imports DordaTra
Imports ICAOCommon

Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

#Region "Variables"


#End Region

#Region "Public Friend Methods"

    ''' <summary>
    ''' Returns True only when the shape has at least one variable component; otherwise it returns
    ''' False and leaves every field unchanged. Later sources override earlier ones: m_dblD comes
    ''' from slot 10, then the parametric size box width, then twice the profile radius. m_dblL
    ''' comes from the size box height, then the Length parameter, then slot 26.
    ''' </summary>
    Private Function GetData() As Boolean

        Dim pThreadParts As Object
        Dim pMainThreadPart As Object
        Dim pVariablesRange As Object
        Dim dblSizeBoxHeight As Double
        Dim clsUnits As UnitUtils
        Dim dblTemp As Double
        Dim pCylinderProf As Object
        Dim pMainBody As Object
        Dim pFound As Object
        Dim intPos As Integer
        Dim pIShape As Object

        If m_objIShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            pThreadParts = m_objIShape.Components(EyeShapeComponentTypes.triVariable)
            pMainThreadPart = pThreadParts.Item(1)
            pVariablesRange = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 6)
            m_bCallout = False
            m_lDwgTransferFlags = pVariablesRange.Value
            ' A flags value of 1 or less leaves the callout off; for example, 2 turns it on.
            If m_lDwgTransferFlags > 1 Then
                m_bCallout = True
            End If
            m_bIsImperial = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 2).Value
            m_iUnitLenght = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 3).Value
            m_strCallout = pMainThreadPart.Variable(EyeVariableComponentVariables.triName, 6).Value
            m_strThreadLabel = pMainThreadPart.Variable(EyeVariableComponentVariables.triName, 7).Value
            m_dblD = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 10).Value

            ' Math.Abs means a negative stored type gives the same type number as its positive
            ' value.
            m_iThreadType = Math.Abs(pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 11).Value)
            m_strThreadDiam = pMainThreadPart.Variable(EyeVariableComponentVariables.triName, 11).Value
            m_dblP = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 12).Value
            m_intSm = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 13).Value
            m_bPInCallout = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 15).Value
            m_bHInCallout = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 16).Value
            m_bUserPitch = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 17).Value
            m_iThreadMode = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 18).Value

            m_iRunoutShapeID = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 20).Value

            dblSizeBoxHeight = Me.GetSizeBoxHeight(m_objIShape)
            clsUnits = New UnitUtils
            ' A unit flag of 0 keeps the size box height as it is; any other value passes it
            ' through ConvertUnits from inches to millimeters.
            If m_iUnitLenght = 0 Then
                m_dblL = dblSizeBoxHeight
            Else
                m_dblL = clsUnits.ConvertUnits(m_objIShape.page, dblSizeBoxHeight, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_MILLIMETERS)
            End If

            ' A parametric width replaces the diameter, rounded to three decimals (12.34567
            ' becomes 12.346), and also sets the label.
            If IsSizeBoxWidthParametric(m_objIShape) Then
                m_dblD = Math.Round(Me.GetSizeBoxWidth(m_objIShape), 3)
                m_strThreadLabel = "GAS "
            End If

            ' dblTemp is reset before each lookup, and a value is used only when GetParamInShape
            ' returns a positive result.
            dblTemp = 0.0#

            pCylinderProf = m_objIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).Profile

            If Utils.GetParamInShape(pCylinderProf, "Radius", dblTemp, "") > 0 Then
                m_dblD = dblTemp * 2.0#
            End If

            dblTemp = 0.0#
            If Utils.GetParamInShape(m_objIShape, "Length", dblTemp, "") > 0 Then
                m_dblL = dblTemp
            End If

            ' pFound stays Nothing unless the scan below finds a match, and that choice decides
            ' the fallback for m_dblEdge.
            pFound = Nothing

            pMainBody = m_objIShape.parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            ' Walks the shapes of the parent's first history component in order and stops at the
            ' first extrude or turn shape that IsBossThreadIShape rejects.
            For intPos = 1 To pMainBody.Shapes.Count
                pIShape = pMainBody.Shapes.Item(intPos)
                If pIShape.type = DordaTra.EyeShapeTypes.triExtrudeShape Or pIShape.type = DordaTra.EyeShapeTypes.triTurnShape Then
                    If Not IsBossThreadIShape(pIShape) Then
                        pFound = pIShape
                        Exit For
                    End If
                End If
            Next

            If Not pFound Is Nothing Then
                m_dblEdge = Me.GetSizeBoxWidth(pFound)
            Else
                ' When no such shape exists, the edge width equals the thread diameter.
                m_dblEdge = m_dblD
            End If


            iBossThreadType = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 21).Value
            dblDiamCyl = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 22).Value
            dblLenCyl = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 23).Value
            dblDiamRout = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 24).Value
            dblLenROut = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 25).Value
            ' Slot 26 overrides the length only for a positive boss thread type.
            If (iBossThreadType > 0) Then
                m_dblL = pMainThreadPart.Variable(EyeVariableComponentVariables.triNumber, 26).Value
            End If

            GetData = True

        End If

        Return GetData

    End Function

    ''' <summary>
    ''' Reuses the runout shape's first variable component, or adds one when it has none. Name slots
    ''' 0 and 1 get fixed strings, and number slots 10 and 11 get the runout diameter and length.
    ''' </summary>
    Private Sub SetRunOutData()


        Dim pThreadParts As Object
        Dim pStringsRange As Object
        Dim pVariablesRange As Object

        If m_objRunOutIShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            pThreadParts = m_objRunOutIShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            pThreadParts = m_objRunOutIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        pStringsRange = pThreadParts.Variable(EyeVariableComponentVariables.triName, 0)
        pStringsRange.value = "IronPRO"

        pStringsRange = pThreadParts.Variable(EyeVariableComponentVariables.triName, 1)
        pStringsRange.value = "RunOut"

        pVariablesRange = pThreadParts.Variable(EyeVariableComponentVariables.triNumber, 10)
        pVariablesRange.Value = m_dDiamRunOut

        pVariablesRange = pThreadParts.Variable(EyeVariableComponentVariables.triNumber, 11)
        pVariablesRange.Value = m_dLenRunOut

        ' Slot 20 stores the thread shape's system id as a Double, or 0 when there is no thread
        ' shape; GetData reads slot 20 of the thread shape into m_iRunoutShapeID.
        If Not m_objIShape Is Nothing Then
            pVariablesRange = pThreadParts.Variable(EyeVariableComponentVariables.triNumber, 20)
            pVariablesRange.Value = CDbl(m_objIShape.systemid)
        Else
            pVariablesRange = pThreadParts.Variable(EyeVariableComponentVariables.triNumber, 20)
            pVariablesRange.Value = 0
        End If


    End Sub

#End Region

End Class
