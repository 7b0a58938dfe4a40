' Builds or updates a boss thread extrude shape, and optionally a run-out turn shape beneath it,
' on the selected part. updateBossThreadShape first empties the path list of the thread's profile,
' then takes one of four branches depending on whether a run-out is wanted and whether a run-out
' shape already exists. Each new placement is derived from a rotation that takes the +Z axis at
' the origin onto the stored center and direction, read back as an axis and angle. Each branch
' then rebuilds the thread through CreaBossThread, SetData and setTaperReshape. Any exception
' makes the function return False, and steps already taken are not undone.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports CX_ICAOCommon
Imports DordaTra
Imports ICAOCommon

Partial Public Class PShape
    Implements IC2DProjectedThreads


    Public Function updateBossThreadShape() As Boolean
        Dim objProfile As Object
        ' Without a run-out, G2 and the run-out length are zeroed, so values from an earlier
        ' run-out are not carried into later steps that read them.
        If m_bCreateRunOut = False Then
            m_dG2 = 0.0
            m_dLenRunOut = 0.0
        End If

        Try
            If Not (m_objIShape Is Nothing) Then
                'get profile of the boss
                objProfile = m_objIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).profile
                ' The loop bound is evaluated once, before any removal, and each pass removes
                ' Item(1), so the collection ends up empty. Indexing by i instead would skip
                ' entries as the list shrinks.
                If objProfile.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
                    For i As Integer = 1 To objProfile.Components(EyeShapeComponentTypes.triPath).Count
                        objProfile.Components(EyeShapeComponentTypes.triPath).Remove(objProfile.Components(EyeShapeComponentTypes.triPath).Item(1))
                    Next
                End If
            End If
            ' Run-out requested but not built yet: the run-out shape is created first, and the
            ' thread is placed on top of it.
            If m_bCreateRunOut And m_objRunOutIShape Is Nothing Then
                'create run out shape
                Dim cenPtVec As ICVector4d
                Dim tmpcenVec As ICVector4d
                Dim m4 As ICMatrix4d
                Dim ICenPt As ICVector4d
                Dim IDirVec As ICVector4d

                cenPtVec = New ICVector4d
                tmpcenVec = New ICVector4d
                m4 = New ICMatrix4d
                ICenPt = New ICVector4d
                IDirVec = New ICVector4d

                ' Builds a transform from a frame at the origin pointing along +Z to the stored
                ' center and direction. Only the rotation is used, as axis and angle, because
                ' positions are set separately.
                cenPtVec.SetPosition(0.0, 0.0, 1.0)
                tmpcenVec.SetPosition(0.0, 0.0, 0.0)
                ICenPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                IDirVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)

                m4.SetRotationFromPtAndVecToPtAndVec(tmpcenVec, cenPtVec, ICenPt, IDirVec)

                Dim dX As Double
                Dim dY As Double
                Dim dZ As Double
                Dim dA As Double
                m4.GetAxisAndAngle(dX, dY, dZ, dA)

                Dim run
                run = m_objPartSelected.Components(EyeShapeComponentTypes.triHistory).Item(1)
                ' The run-out is added as a turn shape under the part's first history component,
                ' the same place a new thread shape is added.
                m_objRunOutIShape = run.Shapes(EyeShapeTypes.triTurnShape).Add
                m_objRunOutIShape.name = "RunOut"
                SetShapePosition(m_objRunOutIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                SetShapeRotation(m_objRunOutIShape, dX, dY, dZ, dA)
                SetShapeAnchorRotation(m_objRunOutIShape, 0.0, 0.0, 0.0, 0.0)

                ' The run-out geometry is rebuilt and given its behaviors before the thread is
                ' positioned relative to it.
                updateRunOutShape()
                SetShapeBehavior(m_objRunOutIShape)
                SetMoveBehavior(m_objRunOutIShape)
                m_objPartSelected.update()
                m_objPartSelected.page.update()

                ' An existing thread shape is reused. Only a newly created one gets its anchor
                ' position reset to the origin.
                If m_objIShape Is Nothing Then
                    m_objIShape = run.Shapes(EyeShapeTypes.triExtrudeShape).Add
                    SetShapeAnchorPosition(m_objIShape, 0.0, 0.0, 0.0)
                End If
                ' The name joins the thread label and the value of m_dblD with no separator
                ' between them.
                m_objIShape.name = "BossThread " & m_strThreadLabel & m_dblD

                SetShapeAnchorRotation(m_objIShape, 0.0, 0.0, 0.0, 0.0)
                SetShapePosition(m_objIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                SetShapeRotation(m_objIShape, dX, dY, dZ, dA)
                ' The thread sits at the run-out's center and rotation, then is shifted along Z by
                ' the run-out length converted to centimeters, so it begins past the run-out.
                m_objIShape.shift(0, 0, convertToCentimeters(m_dLenRunOut), False)

                CreaBossThread()
                SetRunOutData()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)
                m_objIShape.update()
                m_objIShape.page.update()
                SetShapeBehavior(m_objIShape)

                SetMoveBehavior(m_objIShape)
                m_objPartSelected.update()
                m_objPartSelected.page.update()
            ElseIf m_bCreateRunOut And Not (m_objRunOutIShape Is Nothing) Then

                ' The run-out is refreshed first, so that its position is current before the
                ' thread's center is derived from it.
                updateRunOutShape()
                SetRunOutData()

                Dim tmpvec As ICVector4d
                Dim cenPtVec As ICVector4d
                Dim tmpcenVec As ICVector4d
                Dim m4 As ICMatrix4d
                Dim ICenPt As ICVector4d
                Dim IDirVec As ICVector4d
                Dim dX As Double
                Dim dY As Double
                Dim dZ As Double
                Dim dA As Double
                Dim dNewX As Double
                Dim dNewY As Double
                Dim dNewZ As Double
                Dim IShapeCenter As ICVector4d

                cenPtVec = New ICVector4d
                tmpcenVec = New ICVector4d
                m4 = New ICMatrix4d
                ICenPt = New ICVector4d
                IDirVec = New ICVector4d

                cenPtVec.SetPosition(0.0, 0.0, 1.0)
                tmpcenVec.SetPosition(0.0, 0.0, 0.0)
                ICenPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                IDirVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)

                m4.SetRotationFromPtAndVecToPtAndVec(tmpcenVec, cenPtVec, ICenPt, IDirVec)

                m4.GetAxisAndAngle(dX, dY, dZ, dA)

                tmpvec = New ICVector4d
                tmpvec.SetPosition(dX, dY, dZ)

                ' The thread's move control is set to no-move while it is repositioned.
                ' SetMoveBehavior restores it further down.
                ResetMoveBehavior(m_objIShape)
                GetShapePosition(m_objRunOutIShape, dNewX, dNewY, dNewZ)
                IShapeCenter = New ICVector4d
                ' The run-out length along Z is rotated about the boss axis by the boss angle, then
                ' added to the run-out position to give the new thread center.
                IShapeCenter.SetPosition(0.0, 0.0, m_dLenRunOut)
                ' Example: with an angle of 0 the offset stays (0, 0, m_dLenRunOut), so the thread
                ' center lies directly above the run-out position along Z.
                IShapeCenter.RotateAboutArbitraryAxis(tmpvec, dA)

                SetShapePosition(m_objIShape, dNewX + IShapeCenter.X, dNewY + IShapeCenter.Y, dNewZ + IShapeCenter.Z)
                SetShapeRotation(m_objIShape, dX, dY, dZ, dA)
                ' The run-out shape gets the same move-control value as the thread. It is applied
                ' here, after the thread has been placed.
                SetMoveBehavior(m_objRunOutIShape)

                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)


                SetShapeBehavior(m_objIShape)
                SetMoveBehavior(m_objIShape)
                m_objPartSelected.update()
                m_objPartSelected.page.update()

            ElseIf Not m_bCreateRunOut And Not (m_objRunOutIShape Is Nothing) Then
                'delete run out shape
                Dim dPosx, dPosy, dPosz As Double
                ' Before the run-out is deleted, the thread takes over its position, so the thread
                ' moves back to where the run-out began.
                GetShapePosition(m_objRunOutIShape, dPosx, dPosy, dPosz)
                SetShapePosition(m_objIShape, dPosx, dPosy, dPosz)

                Dim cSceneUtils As New SceneUtils
                cSceneUtils.DeleteShape(m_objRunOutIShape)
                cSceneUtils = Nothing
                ' Clearing the reference makes the next call treat the run-out as absent and take
                ' the create branch if a run-out is requested again.
                m_objRunOutIShape = Nothing

                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)


                m_objIShape.update()
                m_objIShape.page.update()
                SetMoveBehavior(m_objIShape)
                m_objPartSelected.update()
                m_objPartSelected.page.update()
            ElseIf Not m_bCreateRunOut And m_objRunOutIShape Is Nothing Then
                Dim cenPtVec As ICVector4d
                Dim tmpcenVec As ICVector4d
                Dim m4 As ICMatrix4d
                Dim ICenPt As ICVector4d
                Dim IDirVec As ICVector4d
                Dim dX As Double
                Dim dY As Double
                Dim dZ As Double
                Dim dA As Double

                cenPtVec = New ICVector4d
                tmpcenVec = New ICVector4d
                m4 = New ICMatrix4d
                ICenPt = New ICVector4d
                IDirVec = New ICVector4d


                ' An existing thread shape keeps its current position and rotation in this branch.
                ' Only its profile, data and taper are rebuilt.
                If m_objIShape Is Nothing Then
                    cenPtVec.SetPosition(0.0, 0.0, 1.0)
                    tmpcenVec.SetPosition(0.0, 0.0, 0.0)
                    ICenPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                    IDirVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)

                    m4.SetRotationFromPtAndVecToPtAndVec(tmpcenVec, cenPtVec, ICenPt, IDirVec)

                    m4.GetAxisAndAngle(dX, dY, dZ, dA)

                    Dim run
                    run = m_objPartSelected.Components(EyeShapeComponentTypes.triHistory).Item(1)
                    m_objIShape = run.Shapes(EyeShapeTypes.triExtrudeShape).Add
                    SetShapePosition(m_objIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                    SetShapeRotation(m_objIShape, dX, dY, dZ, dA)
                    SetShapeAnchorRotation(m_objIShape, 0.0, 0.0, 0.0, 0.0)
                    SetShapeAnchorPosition(m_objIShape, 0.0, 0.0, 0.0)
                End If

                m_objIShape.name = "BossThread " & m_strThreadLabel & m_dblD
                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)


                m_objIShape.update()
                m_objIShape.page.update()
            End If
            ' Reached only when every step of the chosen branch completed without an exception.
            updateBossThreadShape = True

        Catch ex As Exception
            updateBossThreadShape = False
        End Try
    End Function

    ''' <summary>
    ''' Finds the shape's first UI behavior component, or adds one if there is none. It sets the
    ''' move control to 4, then shifts the shape by +1 and -1 along X, which leaves its net position
    ''' unchanged.
    ''' </summary>
    Private Sub SetMoveBehavior(ByVal objShape As Object)
        Dim objBehavior As Object
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        objBehavior.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = 4
        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Same pattern as SetMoveBehavior, but it sets the no-move value. The paired shifts again
    ''' cancel out, so the shape's position is unaffected.
    ''' </summary>
    Private Sub ResetMoveBehavior(ByVal objShape As Object)
        Dim objBehavior As Object
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            objBehavior = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        objBehavior.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triNoMove
        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)
    End Sub


End Class
