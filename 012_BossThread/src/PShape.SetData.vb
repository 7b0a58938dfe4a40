' Stores the boss thread's settings in a variable component of the underlying shape. SetData finds
' or creates that component, then fills its name and number slots from the class's fields,
' addressing each slot only by its index.
Imports System.Math
Imports System.Windows.Forms
Imports DordaTra
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeVariableComponentVariables
Imports IPROMain.PartReader
Imports ICAOCommon.ErrorHandler

Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

    Private Sub SetData()
        Dim pAnotherThreadAttrsComp As Object

        ' Reuses the first existing variable component, so repeated calls overwrite one record
        ' instead of adding new ones. A component is added only when none exists yet.
        If m_objIShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            pAnotherThreadAttrsComp = m_objIShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            pAnotherThreadAttrsComp = m_objIShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        pAnotherThreadAttrsComp.Variable(triName, 0).Value = "IronPRO"
        pAnotherThreadAttrsComp.Variable(triName, 1).Value = "BossThread"

        ' Slot 6 pairs a number with a name. With a callout it holds 3 and the callout text;
        ' without one it holds 1 and an empty name.
        If m_bCallout = True Then
            pAnotherThreadAttrsComp.Variable(triNumber, 6).Value = 3
            pAnotherThreadAttrsComp.Variable(triName, 6).Value = m_strCallout
        Else
            pAnotherThreadAttrsComp.Variable(triNumber, 6).Value = 1
            pAnotherThreadAttrsComp.Variable(triName, 6).Value = ""
        End If

        ' Booleans are written through CInt, so in VB True is stored as -1 and False as 0.
        pAnotherThreadAttrsComp.Variable(triNumber, 2).Value = CInt(m_bIsImperial)
        pAnotherThreadAttrsComp.Variable(triNumber, 3).Value = m_iUnitLenght


        pAnotherThreadAttrsComp.Variable(triName, 7).Value = m_strThreadLabel
        pAnotherThreadAttrsComp.Variable(triNumber, 10).Value = m_dblD
        pAnotherThreadAttrsComp.Variable(triNumber, 11).Value = m_iThreadType
        pAnotherThreadAttrsComp.Variable(triName, 11).Value = m_strThreadDiam
        pAnotherThreadAttrsComp.Variable(triNumber, 12).Value = m_dblP
        pAnotherThreadAttrsComp.Variable(triNumber, 13).Value = m_intSm

        pAnotherThreadAttrsComp.Variable(triNumber, 15).Value = CInt(m_bPInCallout)
        pAnotherThreadAttrsComp.Variable(triNumber, 16).Value = CInt(m_bHInCallout)

        pAnotherThreadAttrsComp.Variable(triNumber, 17).Value = CInt(m_bUserPitch)
        pAnotherThreadAttrsComp.Variable(triNumber, 18).Value = m_iThreadMode

        ' Slot 20 holds the run-out shape's system id converted to Double, or 0 when there is no
        ' run-out shape.
        If Not m_objRunOutIShape Is Nothing Then
            pAnotherThreadAttrsComp.Variable(triNumber, 20).Value = CDbl(m_objRunOutIShape.systemid)
        Else
            pAnotherThreadAttrsComp.Variable(triNumber, 20).Value = 0
        End If
        pAnotherThreadAttrsComp.Variable(triNumber, 21).Value = iBossThreadType
        pAnotherThreadAttrsComp.Variable(triNumber, 22).Value = dblDiamCyl
        pAnotherThreadAttrsComp.Variable(triNumber, 23).Value = dblLenCyl
        pAnotherThreadAttrsComp.Variable(triNumber, 24).Value = dblDiamRout
        pAnotherThreadAttrsComp.Variable(triNumber, 25).Value = dblLenROut
        pAnotherThreadAttrsComp.Variable(triNumber, 26).Value = m_dblL
    End Sub
End Class
