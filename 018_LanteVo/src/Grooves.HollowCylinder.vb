' Finds and records the child solid that a groove is cut against, and sets up the shapes the
' groove code creates. GetIDAssociatedHollowCylinder places a temporary turn shape at the selected
' edge point, tests it for interference against each child of m_objTShapeToDrill, and returns the
' matching child's SystemID. SetShapeBehavior and SetSMData add or reuse components on a given
' shape: one makes UI events run the add-on named by CLASS_ID, the other writes name tags and
' m_lIDAssCylinder. The shared state is m_objTShapeToDrill, m_cSelEdge, m_D and m_lIDAssCylinder.
Imports System.Math
Imports DordaTra
Imports ICAOCommon.Utils
Imports ICAOCommon


Partial Public Class Grooves
    Implements IC2DProjectedThreads


    ''' <summary>
    ''' Returns 0 when nothing matches. A child qualifies if it has a sweep set to intersect, is not
    ''' tagged "Groove", interferes with the probe, and sits at the edge point's X and Y.
    ''' </summary>
    Private Function GetIDAssociatedHollowCylinder(ByVal iDirection As Integer) As System.Int64
        Dim x As Double, y As Double, z As Double

        Dim clsUtils As New SceneUtils
        Dim objTShapeToDrillComp As Object
        Dim objTmpShape As Object
        Dim objTmpTShape As Object
        Dim objChildTShape As Object
        Dim lIDToDrill As Int64
        Dim objChildSolidComp As Object
        Dim objVar As Object
        Dim bFound As Boolean
        Dim i As Integer
        Dim bRet As Boolean


        ' The probe is added to the first history component of the shape being drilled, so it
        ' lives in that shape's page.
        objTShapeToDrillComp = m_objTShapeToDrill.InstanceShape
        objTShapeToDrillComp = objTShapeToDrillComp.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objTmpShape = objTShapeToDrillComp.Shapes(EyeShapeTypes.triTurnShape).Add
        SetShapeRotation(objTmpShape, 0, 0, 0, 0)
        SetShapePosition(objTmpShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        SetShapeAnchorPosition(objTmpShape, 0, 0, 0)
        ' The probe diameter is m_D - 10, so m_D = 50 gives 40. The extra parentheses pass both
        ' arguments by value, so CreateTmpShape cannot reassign the caller's variables.
        CreateTmpShape((objTmpShape), (m_D - 10), iDirection)
        ' CheckInterference works on tree shapes, so the probe is wrapped to match objChildTShape.
        objTmpTShape = XFormShapeToTreeShape(objTmpShape.Page.Shape.ChildShapes, objTmpShape)
        If Not (objTmpTShape Is Nothing) Then
            For i = 1 To m_objTShapeToDrill.ChildShapes.Count
                objChildTShape = m_objTShapeToDrill.ChildShapes.Item(i)
                Debug.Print(objChildTShape.InstanceShape.Name)
                ' Lookups of missing components raise errors that are ignored here. The resets
                ' below stop a failed lookup from keeping the previous child's values.
                On Error Resume Next
                objChildSolidComp = Nothing
                objVar = Nothing
                bFound = False
                objChildSolidComp = objChildTShape.InstanceShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
                objVar = objChildTShape.InstanceShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                If Not (objVar Is Nothing) Then
                    ' Children whose variable name at index 1 is "Groove" are skipped as
                    ' candidates.
                    If objVar.Variable(EyeVariableComponentVariables.triName, 1).Value = "Groove" Then bFound = True
                End If
                ' Error trapping is restored, so failures in the interference test are not hidden.
                On Error GoTo 0
                If Not (objChildSolidComp Is Nothing) And Not (bFound) Then
                    If objChildSolidComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triIntersect Then
                        ' The sweep is switched to unite only for the interference test. Both
                        ' exits, a match at 55 or the normal path at 62, put it back to intersect.
                        objChildSolidComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triUnite
                        bRet = objTmpShape.Page.CheckInterference(objChildTShape, objTmpTShape)
                        If bRet Then
                            objChildSolidComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triIntersect
                            GetShapePosition(objChildTShape.InstanceShape, x, y, z)
                            ' Only X and Y are compared, within 1e-9, so a child at any Z still
                            ' matches.
                            If Abs(x - m_cSelEdge.PointX) < 0.000000001 And Abs(y - m_cSelEdge.PointY) < 0.000000001 Then
                                lIDToDrill = objChildTShape.InstanceShape.SystemID
                                Exit For
                            End If
                        End If
                        objChildSolidComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triIntersect
                    End If
                End If
            Next
        End If
        ' The probe is deleted whether or not a match was found.
        clsUtils.DeleteShape(objTmpShape)
        clsUtils = Nothing
        Return lIDToDrill
    End Function

    '--------------------------------------------------------------------------------------------
    'SET BEHAVIOR TO HIDE THE TEMP CYLINDER WHEN THE SCENE REOPEN
    'HIDE TRIGGERED BY THE BEHAVIOR
    '--------------------------------------------------------------------------------------------
    Private Sub SetShapeBehavior(ByVal objShape As Object)
        Dim objAddOnComp As Object
        Dim objBehComp As Object

        ' An existing component is reused, so repeated calls do not stack duplicate behaviors.
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        ' Double-click and update both run the add-on whose class ID is set below.
        objBehComp.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objBehComp.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = EyeEventActions.triExecuteAddOn
        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            objAddOnComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Add
        Else
            objAddOnComp = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        objAddOnComp.Variable(EyeAddOnComponentVariables.triClassID).Value = CLASS_ID
    End Sub
    '--------------------------------------------------------------------------------------------

    'SET IPRO SM DATA
    Private Sub SetSMData(ByVal objShape As Object)
        Dim objVariableComp As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVariableComp = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objVariableComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If
        'WRITE SM VARIABLE
        objVariableComp.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        ' This tag differs from "Groove", so shapes marked here are not skipped by the name check
        ' in GetIDAssociatedHollowCylinder.
        objVariableComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "SM Cylinder"
        ' The current m_lIDAssCylinder is stored in number slot 3 of the variable component.
        objVariableComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value = m_lIDAssCylinder

    End Sub

End Class
