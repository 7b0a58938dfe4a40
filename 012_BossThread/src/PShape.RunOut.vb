' Builds the run-out solid of the thread shape and sets up how a shape responds to user events.
' CreaRunOut draws a closed profile path in the run-out shape's profile, refreshes the shape and
' turns off edit handles on its sweep. SetShapeBehavior makes double-click and update events run
' the add-on identified by CLASS_ID.
Imports System
Imports ICAOCommon

Imports DordaTra

Partial Public Class PShape
    Implements IC2DProjectedThreads

    ''' <summary>
    ''' Sets the sizebox before drawing, then updates and resets it afterwards; always returns True.
    ''' </summary>
    Private Function CreaRunOut() As Boolean
        Dim objProfile As Object
        Dim objSketch As Object
        Dim objSolid As Object

        Utils.InitializeSizebox(m_objRunOutIShape, m_dblD / 2, m_dblD / 2, m_dLenRunOut)

        objProfile = m_objRunOutIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).profile

        Dim dPitch As Double = m_dblP * 0.1
        ' Tan(PI/4) is 1, so dH equals the radial step; for example, D=10 and a run-out diameter
        ' of 8 give dH=1.
        Dim dH As Double = (m_dblD - m_dDiamRunOut) / 2 * System.Math.Tan(Math.PI / 4)

        ' The path starts on the axis and runs out radially. It arcs up by m_dR to the run-out
        ' radius, climbs to m_dLenRunOut-dH, slopes out to (D-dPitch)/2 at full length, then
        ' returns to the axis.
        objSketch = objProfile.Components(EyeShapeComponentTypes.triPath).Add()
        objSketch.SetStartPoint(0, 0)
        objSketch.AddLineTo(m_dDiamRunOut / 2 + m_dR, 0)
        objSketch.AddArcTo(m_dDiamRunOut / 2, m_dR, 0.2)
        objSketch.AddLineTo(m_dDiamRunOut / 2, m_dLenRunOut - dH)
        objSketch.AddLineTo((m_dblD - dPitch) / 2, m_dLenRunOut)
        objSketch.AddLineTo(0, m_dLenRunOut)
        ' Rounds vertex 4 of the path with radius m_dR.
        objSketch.AddFilletAt(4, m_dR)

        m_objRunOutIShape.Update()
        m_objRunOutIShape.ResetSizeBox()

        objSolid = m_objRunOutIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        Return True

    End Function

    Private Sub SetShapeBehavior(ByVal objIShape As Object)
        Dim objIBehavior As Object
        ' Reuses the first existing behavior component or adds one, so repeated calls do not stack
        ' duplicates.
        If objIShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            objIBehavior = objIShape.Components(EyeShapeComponentTypes.triUIBehavior).Add()
        Else
            objIBehavior = objIShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        objIBehavior.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = 4
        objIBehavior.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triExecuteAddOn
        objIBehavior.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = EyeEventActions.triExecuteAddOn

        Dim objIAddOn As Object
        If objIShape.Components(EyeShapeComponentTypes.triAddOn).Count = 0 Then
            objIAddOn = objIShape.Components(EyeShapeComponentTypes.triAddOn).Add()
        Else
            objIAddOn = objIShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        End If
        ' Links the shape to the add-on that the events above execute.
        objIAddOn.Variable(EyeAddOnComponentVariables.triClassID).Value = CLASS_ID
    End Sub

End Class
