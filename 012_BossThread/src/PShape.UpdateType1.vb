' Rebuilds the profile sketch of a boss with a thread from the current dimensions, then marks the
' thread surface and refreshes the shape. UpdateBossThreadType1 picks a path from the first
' profile and writes eleven sketch points in order. It then converts the thread position to
' centimetres, applies the surface finish, updates the shape, resets its size box and calls
' SetData. The taper helpers read and write the sweep angle with opposite signs, and the
' conversion helper turns page lengths into centimetres.
#If IRONCADV7 = 0 Then

Imports DordaTra
Imports ICAOCommon.ICUtilities
Imports BossThread.ES
Imports BossThread.PUtilities

Partial Public Class PShape : Implements ICAOCommon.IC2DProjectedThreads


    Public Sub UpdateBossThreadType1()
        Dim intCunt As Integer, objSketch As Object, objProfile As Object
        Dim objShape As Object
        Dim objShapeComponents As Object
        Dim dblzCoord As Double

        objSketch = Nothing
        objShapeComponents = m_objIShape.Components(DordaTra.EyeShapeComponentTypes.triProfile)
        objShape = objShapeComponents.Item(1)
        objProfile = objShape.Profile
        ' And binds tighter than Or, so the loop stops at the first path that is not construction,
        ' infinite or reference geometry, or at any path with more than six curves. If none
        ' qualifies, objSketch holds the last path checked.
        For intCunt = 1 To objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            objSketch = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(intCunt)
            If objSketch.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And
               objSketch.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And
               objSketch.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Or
               objSketch.NumberOfCurves > 6 Then Exit For
        Next

        ' objSketch stays Nothing only when the profile has no paths.
        If objSketch Is Nothing Then
            Exit Sub
        End If

        'OrigPoint=0,0,0
        objSketch.Variable(1, 0).Value = 0 'x
        objSketch.Variable(2, 0).Value = 0 'y

        'Point Left Upper
        objSketch.Variable(1, 1).Value = dblDiamCyl / 2
        objSketch.Variable(2, 1).Value = 0

        'Point Right Upper
        objSketch.Variable(1, 2).Value = dblDiamCyl / 2
        objSketch.Variable(2, 2).Value = dblLenCyl

        'Point Right Roundout
        objSketch.Variable(1, 3).Value = dblDiamRout / 2
        objSketch.Variable(2, 3).Value = dblLenCyl

        'Point Right rotate around
        objSketch.Variable(1, 4).Value = dblDiamRout / 2
        objSketch.Variable(2, 4).Value = dblLenCyl

        'Point right bottom
        objSketch.Variable(1, 5).Value = dblDiamRout / 2
        objSketch.Variable(2, 5).Value = dblLenCyl + dblLenROut

        'Point left bottom
        objSketch.Variable(1, 6).Value = dblDiamRout / 2
        objSketch.Variable(2, 6).Value = dblLenCyl + dblLenROut

        'Point Left thread
        objSketch.Variable(1, 7).Value = m_dblD / 2
        objSketch.Variable(2, 7).Value = dblLenCyl + dblLenROut

        ' A value of 0 gives a square thread end. Otherwise the end is chamfered by half the
        ' pitch: with D = 10 and P = 1.5, point 9 has x = 4.25 and point 8 stops 0.75 short of the
        ' end.
        If m_intSm = 0 Then
            'Point Left Upper incline
            objSketch.Variable(1, 8).Value = m_dblD / 2
            objSketch.Variable(2, 8).Value = dblLenCyl + dblLenROut + m_dblL

            'Point Left Upper incline
            objSketch.Variable(1, 9).Value = m_dblD / 2
            objSketch.Variable(2, 9).Value = dblLenCyl + dblLenROut + m_dblL

            'OrigPoint=0,0,0
            objSketch.Variable(1, 10).Value = 0 'x
            objSketch.Variable(2, 10).Value = dblLenCyl + dblLenROut + m_dblL

        Else
            'Point Left Upper incline
            objSketch.Variable(1, 8).Value = m_dblD / 2
            objSketch.Variable(2, 8).Value = dblLenCyl + dblLenROut + m_dblL - m_dblP / 2

            'Point Left Upper incline
            objSketch.Variable(1, 9).Value = m_dblD / 2 - m_dblP / 2
            objSketch.Variable(2, 9).Value = dblLenCyl + dblLenROut + m_dblL

            'OrigPoint=0,0,0
            objSketch.Variable(1, 10).Value = 0 'x
            objSketch.Variable(2, 10).Value = dblLenCyl + dblLenROut + m_dblL

        End If
        Dim dblxCoordSurf As Double, dblyCoordSurf As Double
        dblxCoordSurf = Utils.PageUnitsToCent(m_objPartSelected.page, m_dblD / 2)
        dblyCoordSurf = dblxCoordSurf
        ' The z coordinate is the middle of the thread length, so the finish mark sits halfway
        ' along the thread.
        dblzCoord = Utils.PageUnitsToCent(m_objPartSelected.page, dblLenCyl + dblLenROut + m_dblL / 2)
        SetSurfaceFinishThread(m_objIShape, dblyCoordSurf, dblyCoordSurf, dblzCoord, m_dblD, m_dblP)

        m_objIShape.Update
        m_objIShape.ResetSizeBox

        SetData()
    End Sub

    Private Function convertToCentimeters(dblValue As Double) As Double
        Dim objUnitUtils As New ICAOCommon.UnitUtils
        Dim lngType As Long

        lngType = objUnitUtils.GetPageLengthUnits(m_objPage)
        ' The value is taken to be in the page's length units and is converted from those into
        ' centimetres.
        convertToCentimeters = objUnitUtils.ConvertUnits(m_objPage, dblValue, lngType, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
    End Function

    Private Sub setTaperReshape(ByVal objShape As Object, dAngle As Double)
        Dim objTaperReshape As Object

        objTaperReshape = objShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)

        ' The angle is stored negated. getTaperReshape returns its absolute value, so setting 5
        ' stores -5 and reads back as 5.
        objTaperReshape.Variable(DordaTra.EyeSolidComponentVariables.triAngle).Value = -dAngle

    End Sub

    Private Function getTaperReshape(ByVal objShape As Object) As Double
        Dim objTaperReshape As Object, dAngle As Double

        objTaperReshape = objShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)

        dAngle = System.Math.Abs(objTaperReshape.Variable(DordaTra.EyeSolidComponentVariables.triAngle).Value)
        ' Angles of 0.0001 or less count as no taper and return exactly 0.
        If dAngle > 0.0001 Then
            getTaperReshape = dAngle
        Else
            getTaperReshape = 0.0#
        End If

    End Function


End Class
#End If
