' Stores a groove's settings as name and number entries in a shape's variable component and reads
' them back. SetGrooveData finds or adds that component and writes each field into a fixed slot.
' GetGrooveData reads the same slots into the same fields, so both must keep the same slot map for
' a saved groove to be restored. The shape is passed as Object, so every member call on it is
' late-bound and resolved at run time.
Imports System
Imports CoreCom = DordaTra
Imports ICAOCommon

Partial Public Class Grooves
    Implements ICAOCommon.IC2DProjectedThreads


    ''' <summary>
    ''' When a variable component already exists, the first one is reused, so calling this again
    ''' overwrites the earlier values instead of adding a second set.
    ''' </summary>
    Private Sub SetGrooveData(ByVal objShape As Object)
        Dim objIPROVariableComponent As Object

        ' A shape with no variable component gets one added here, which lets GetGrooveData find
        ' data after the first save.
        If objShape.Components(CoreCom.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objIPROVariableComponent = objShape.Components(CoreCom.EyeShapeComponentTypes.triVariable).Add
        Else
            objIPROVariableComponent = objShape.Components(CoreCom.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        'This is a string variable, use the first type of variable, index is 2 for strings.
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 1).Value = "Groove"
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 2).Value = m_strCallout
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 3).Value = m_strStandard
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 4).Value = m_strGrooveLabel

        ' Number slots 1 to 6 hold the identifiers, type, direction and flags, and slots 10 to 16
        ' hold the dimensions.
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 1).Value = m_lStandardID
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 2).Value = m_iGrooveType
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 3).Value = m_lIDAssCylinder
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 4).Value = m_iDirection

        ' If these fields are Boolean, CInt stores True as -1 and False as 0, and reading back
        ' turns any nonzero value into True.
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 5).Value = CInt(m_bInner)
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 6).Value = CInt(m_bOnCounterPart)

        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 10).Value = m_D
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 11).Value = m_r
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 12).Value = m_t
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 13).Value = m_b
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 14).Value = m_c
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 15).Value = m_t1
        objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 16).Value = m_a
    End Sub

    ''' <summary>
    ''' Reads only the first variable component, which is the same one SetGrooveData writes.
    ''' </summary>
    Private Sub GetGrooveData(ByVal objShape As Object)
        Dim objIPROVariableComponent As Object

        ' With no variable component, the fields keep their current values, so a shape that was
        ' never saved leaves the groove unchanged.
        If objShape.Components(CoreCom.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objIPROVariableComponent = objShape.Components(CoreCom.EyeShapeComponentTypes.triVariable).Item(1)
            ' The fixed text in name slots 0 and 1 is not read back, so reading starts at slot 2.
            m_strCallout = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 2).Value
            m_strStandard = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 3).Value
            m_strGrooveLabel = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triName, 4).Value
            m_lStandardID = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 1).Value
            m_iGrooveType = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 2).Value
            m_lIDAssCylinder = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 3).Value
            m_iDirection = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 4).Value
            m_bInner = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 5).Value
            m_bOnCounterPart = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 6).Value

            ' The dimension slots must match the write order exactly; for example, slot 12 maps to
            ' m_t in both methods.
            m_D = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 10).Value
            m_r = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 11).Value
            m_t = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 12).Value
            m_b = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 13).Value
            m_c = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 14).Value
            m_t1 = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 15).Value
            m_a = objIPROVariableComponent.Variable(CoreCom.EyeVariableComponentVariables.triNumber, 16).Value
        End If


    End Sub

End Class
