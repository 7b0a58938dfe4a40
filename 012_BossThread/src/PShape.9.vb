Imports System.Math
Imports System.Windows.Forms
Imports DordaTra
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeVariableComponentVariables
Imports IPROMain.PartReader
Imports ICAOCommon.ErrorHandler

Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Writes the thread settings into a value component on m_objIShape, which must be set
    ''' beforehand.
    ''' </summary>
    Private Sub SetData()
        Dim pAnotherThreadAttrsComp As Object

        ' Reuses the first value component when one exists, so calling this again overwrites the
        ' stored settings instead of adding another set.
        If m_objIShape.Components(EyeShapeComponentTypes.eyeValueComps).Count = 0 Then
            pAnotherThreadAttrsComp = m_objIShape.Components(EyeShapeComponentTypes.eyeValueComps).Add
        Else
            pAnotherThreadAttrsComp = m_objIShape.Components(EyeShapeComponentTypes.eyeValueComps).Item(1)
        End If

        ' String slots 0 and 1 tag this component as holding boss thread data.
        pAnotherThreadAttrsComp.Variable(eyeVariableString, 0).Value = "IronPRO"
        pAnotherThreadAttrsComp.Variable(eyeVariableString, 1).Value = "BossThread"

        If m_bCallout = True Then
            ' Numeric slot 6 is 3 with a callout and 1 without; the callout text is cleared when
            ' it is off.
            pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 6).Value = 3
            pAnotherThreadAttrsComp.Variable(eyeVariableString, 6).Value = m_strCallout
        Else
            pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 6).Value = 1
            pAnotherThreadAttrsComp.Variable(eyeVariableString, 6).Value = ""
        End If

        ' CInt(True) is -1 in Visual Basic, so flags are stored as -1 or 0 and should be read back
        ' as nonzero or zero.
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 2).Value = CInt(m_bIsImperial)
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 3).Value = m_iUnitLenght


        pAnotherThreadAttrsComp.Variable(eyeVariableString, 7).Value = m_strThreadLabel
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 10).Value = m_dblD
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 11).Value = m_iThreadType
        pAnotherThreadAttrsComp.Variable(eyeVariableString, 11).Value = m_strThreadDiam
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 12).Value = m_dblP
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 13).Value = m_intSm

        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 15).Value = CInt(m_bPInCallout)
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 16).Value = CInt(m_bHInCallout)

        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 17).Value = CInt(m_bUserPitch)
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 18).Value = m_iThreadMode

        If Not m_objRunOutIShape Is Nothing Then
            ' Links the run-out shape by its systemid; 0 is written when there is no run-out
            ' shape.
            pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 20).Value = CDbl(m_objRunOutIShape.systemid)
        Else
            pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 20).Value = 0
        End If
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 21).Value = iBossThreadType
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 22).Value = dblDiamCyl
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 23).Value = dblLenCyl
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 24).Value = dblDiamRout
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 25).Value = dblLenROut
        pAnotherThreadAttrsComp.Variable(eyeVariableNumeric, 26).Value = m_dblL
    End Sub
End Class
