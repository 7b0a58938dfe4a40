Imports ICAOCommon
Partial Public Class Grooves
    Implements ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' This builds a Form G groove with 17.5 degree flanks as a closed half-section, which is then
    ''' revolved and subtracted. It uses the m_ dimensions set before the call and overwrites
    ''' m_strCallout.
    ''' </summary>
    Private Function CreateFormaG(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim dblLr As Double

        '' create copies of all objects
        Dim objClone As Object
        
        Dim dblMJ As Double
        
        
        Dim dblM As Double
        
        Dim dblPib As Double
        
        Dim objProfileComp As Object
        Dim objProfile As Object
        Dim objRevolve As Object
        
        '
        '
        dblLr = m_b * 3
        ' for testing
        dblLr = 6

        ' The size box reaches dblLr beyond the nominal radius and m_b along the axis.
        InitializeSizebox(objHole, dblDiam / 2 + dblLr, dblDiam / 2 + dblLr, m_b)
        ' feature name
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout
        
        objProfileComp = objHole.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objProfileComp.Profile
        ' Remove all existing segments because they are parameterised
        ' i.e. they are full circles
        '
        If objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim lCount As Integer
            ' A VB For loop reads its upper bound once, so this runs the starting Count times.
            ' Each pass removes Item(1), which empties the collection. Indexing by lCount instead
            ' would skip items as the list shrinks.
            For lCount = 1 To objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                objClone = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)
                objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(objClone)
            Next
        End If
        SetShapePosition(objProfile, 0, 0, 0)
        ' 17.5 degrees in radians
        dblMJ = m_t / System.Math.Tan(0.30543261909900765)
        dblPib = m_t1 / System.Math.Tan(0.30543261909900765)
        ' All lines and the arc below are chained onto this one new segment, so they form a single
        ' profile.
        objClone = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

        ' the second termination point must make an ellipse
        ' by experimentation I found that the ellipt parameters
        ' are lengths offsets from the crossing point of the major and minor axes.
        If m_bInner = False Then
            ' The outside form starts dblLr outside the surface and ends on its start point, which
            ' closes the loop. Every axial coordinate is scaled by iDirection, so the sign of
            ' iDirection picks which way the groove runs.
            objClone.SetStartPoint(dblDiam / 2 + dblLr, 0)
            objClone.AddLineTo(dblDiam / 2 + m_c - m_t, 0)
            ' increment x direction
            objClone.AddLineTo(dblDiam / 2 + m_c - m_t - dblPib, -m_t1 * iDirection)
            ' increment y direction
            ' convert next points into ellipse end coordinates
            ' swap y with the x diameter in the x position
            ' swap x with the y diameter in the y position
            dblM = calcEllipticalRatioUsingRadius((dblDiam / 2 + m_c - m_t - dblPib), -m_t1 * iDirection, (dblDiam / 2 - m_t), (m_b - dblMJ) * iDirection, m_r)
            ' The bulge ratio is multiplied by iDirection so the arc stays on the groove side when
            ' the axial coordinates are mirrored.
            objClone.AddArcTo(dblDiam / 2 - m_t, (m_b - dblMJ) * iDirection, dblM * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * iDirection)
            ' The cut region continues along the surface to 3 * m_b beyond the groove.
            objClone.AddLineTo(dblDiam / 2, m_b * 3 * iDirection)
            objClone.AddLineTo(dblDiam / 2 + dblLr, m_b * 3 * iDirection)
            objClone.AddLineTo(dblDiam / 2 + dblLr, 0)
        Else
            ' The inside form mirrors the outside one radially. It starts and closes on the axis,
            ' so the cut region fills the bore.
            objClone.SetStartPoint(0, 0)
            objClone.AddLineTo(dblDiam / 2 - (m_c - m_t), 0)
            ' increment x direction
            objClone.AddLineTo(dblDiam / 2 - (m_c - m_t) + dblPib, m_t1 * iDirection)
            ' increment y direction
            ' convert next points into ellipse end coordinates
            ' swap y with the x diameter in the x position
            ' swap x with the y diameter in the y position
            dblM = calcEllipticalRatioUsingRadius(dblDiam / 2 - (m_c - m_t) + dblPib, m_t1 * iDirection, (dblDiam / 2 + m_t), (m_b - dblMJ) * iDirection, m_r)
            objClone.AddArcTo(dblDiam / 2 + m_t, (m_b - dblMJ) * iDirection, dblM * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * 3 * iDirection)
            objClone.AddLineTo(0, m_b * 3 * iDirection)
            objClone.AddLineTo(0, 0)
        End If

        ' By default, groove depth is set to the rib depth + t1
        ' if user needs to set a variable then he/she must set the post command
        ' The last component in a solid is the depth
        objRevolve = objHole.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        With objRevolve.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles)
            .Value = DordaTra.EyeActivatedEditHandles.triProfileEditHandles
        End With
        ' Remove makes the revolved profile cut material instead of adding a solid.
        With objRevolve.Variable(DordaTra.EyeSolidComponentVariables.triOperationType)
            .value = DordaTra.EyeShapeOperationTypes.triSubtract ' remove
        End With
        ' Update runs before ResetSizeBox, so the box is reset after the shape is rebuilt from the
        ' new profile.
        objHole.Update
        objHole.ResetSizeBox
        ' Every path that reaches this line returns True. Failed late-bound COM calls raise
        ' exceptions instead of returning False.
        CreateFormaG = True
    End Function
    ''' <summary>
    ''' This builds a Form H groove with 15 degree flanks. It follows the same steps and profile
    ''' layout as CreateFormaG.
    ''' </summary>
    Private Function CreateFormaH(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean

        Dim objClone As Object
        Dim objProfileComp As Object
        Dim objProfile As Object
        Dim objRevolve As Object
        
        Dim dblLr As Double
        
        Dim dblMJ As Double
        Dim dblM As Double
        Dim dblPib As Double
        
        
        '
        '
        dblLr = m_b * 3
        ' for testing
        dblLr = 6

        InitializeSizebox(objHole, dblDiam / 2 + dblLr, dblDiam / 2 + dblLr, m_b)
        ' feature name
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout
        objProfileComp = objHole.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objProfileComp.Profile
        ' Remove all existing segments because they are parameterised
        ' i.e. they are full circles
        '
        If objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count > 0 Then
            Dim lCount As Integer
            For lCount = 1 To objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                objClone = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)
                objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(objClone)
            Next
        End If
        SetShapePosition(objProfile, 0, 0, 0)
        ' 15 degrees in radians
        dblMJ = m_t / System.Math.Tan(0.2617993877991494)
        dblPib = m_t1 / System.Math.Tan(0.2617993877991494)
        objClone = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
    
        ' the second termination point must make an ellipse
        ' by experimentation I found that the ellipt parameters
        ' are lengths offsets from the crossing point of the major and minor axes.
        If m_bInner = False Then
            objClone.SetStartPoint(dblDiam / 2 + dblLr, 0)
            objClone.AddLineTo(dblDiam / 2 + m_c - m_t, 0)
            ' increment x direction
            objClone.AddLineTo(dblDiam / 2 + m_c - m_t - dblPib, -m_t1 * iDirection)
            ' increment y direction
            ' convert next points into ellipse end coordinates
            ' swap y with the x diameter in the x position
            ' swap x with the y diameter in the y position
            ' via previous page ellipse x-diam/y-diam = Cot theta
            ' where theta is the angle in the ellipse to the point x,y (x-diam/2,m_b)
            dblM = calcEllipticalRatioUsingRadius((dblDiam / 2 + m_c - m_t - dblPib), -m_t1 * iDirection, (dblDiam / 2 - m_t), (m_b - dblMJ) * iDirection, m_r)
            objClone.AddArcTo(dblDiam / 2 - m_t, (m_b - dblMJ) * iDirection, dblM * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * 3 * iDirection)
            objClone.AddLineTo(dblDiam / 2 + dblLr, m_b * 3 * iDirection)
            objClone.AddLineTo(dblDiam / 2 + dblLr, 0)
        Else
            objClone.SetStartPoint(0, 0)
            objClone.AddLineTo(dblDiam / 2 - (m_c - m_t), 0)
            ' increment x direction
            objClone.AddLineTo(dblDiam / 2 - (m_c - m_t) + dblPib, m_t1 * iDirection)
            ' increment y direction
            ' convert next points into ellipse end coordinates
            ' swap y with the x diameter in the x position
            ' swap x with the y diameter in the y position
            ' via previous page ellipse x-diam/y-diam = Cot theta
            ' where theta is the angle in the ellipse to the point x,y (x-diam/2,m_b)
            dblM = calcEllipticalRatioUsingRadius((dblDiam / 2 - (m_c - m_t) + dblPib), m_t1 * iDirection, (dblDiam / 2 + m_t), (m_b - dblMJ) * iDirection, m_r)
            objClone.AddArcTo(dblDiam / 2 + m_t, (m_b - dblMJ) * iDirection, dblM * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * iDirection)
            objClone.AddLineTo(dblDiam / 2, m_b * 3 * iDirection)
            objClone.AddLineTo(0, m_b * 3 * iDirection)
            objClone.AddLineTo(0, 0)
        End If
        ' By default, groove depth is set to the rib depth + t1
        ' if user needs to set a variable then he/she must set the post command
        ' The last component in a solid is the depth
        objRevolve = objHole.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        With objRevolve.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles)
            .Value = DordaTra.EyeActivatedEditHandles.triProfileEditHandles
        End With
        With objRevolve.Variable(DordaTra.EyeSolidComponentVariables.triOperationType)
            .value = DordaTra.EyeShapeOperationTypes.triSubtract ' remove
        End With
        objHole.Update
        objHole.ResetSizeBox
        CreateFormaH = True
    End Function
End Class
