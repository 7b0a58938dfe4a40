' Builds and refreshes the geometry of a threaded boss and its run-out inside the partial PShape
' class. CreaBossThread brings the stored dimensions into page units, sizes the box, draws a
' circular profile, then applies the surface finish and end chamfers chosen by m_intSm.
' updateRunOutShape empties the run-out profile's path sections and calls CreaRunOut to redraw
' them before updating the shape and its page. getBossThreadShape and getRunOutShape scan the
' history component of m_objPartSelected for a shape of the matching kind and system id.
Imports DordaTra
Imports ICAOCommon
Imports System.Math
Partial Public Class PShape
    Implements IC2DProjectedThreads


    ''' <summary>
    ''' Returns True only when CreaRunOut succeeds. If CreaRunOut returns False, the result keeps
    ''' its default of False, and any exception also yields False.
    ''' </summary>
    Private Function updateRunOutShape() As Boolean
        Try
            Dim objShape As Object
            objShape = m_objRunOutIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).profile
            'discard existing sections
            If objShape.Components(EyeShapeComponentTypes.triPath).Count > 0 Then
                ' Count is read once when the loop starts, and each pass removes the current first
                ' item, so shifting indexes do not matter. For example, three sections means item
                ' 1 is removed three times, leaving none.
                For i As Integer = 1 To objShape.Components(EyeShapeComponentTypes.triPath).Count
                    objShape.Components(EyeShapeComponentTypes.triPath).Remove(objShape.Components(EyeShapeComponentTypes.triPath).Item(1))
                Next
            End If
            'create new profile
            If CreaRunOut() = True Then
                m_objRunOutIShape.update()
                m_objRunOutIShape.page.update()
                updateRunOutShape = True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when no shape in the history passes both the boss-thread test and the id
    ''' check. The 1-based scan stops at the first match.
    ''' </summary>
    Private Function getBossThreadShape(ByVal iID As Integer) As Object
        getBossThreadShape = Nothing
        Dim objShapeBase As Object
        objShapeBase = m_objPartSelected.Components(EyeShapeComponentTypes.triHistory).Item(1)
        For iIndex As Integer = 1 To objShapeBase.Shapes.count
            Dim objShapeGroove As Object
            objShapeGroove = objShapeBase.Shapes.item(iIndex)
            If IsBossThreadIShape(objShapeGroove) Then
                If objShapeGroove.systemid = iID Then
                    getBossThreadShape = objShapeGroove
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same scan as getBossThreadShape, filtered by IsRunOutIShape instead.
    ''' </summary>
    Private Function getRunOutShape(ByVal iID As Integer) As Object
        getRunOutShape = Nothing
        Dim objShapeBase As Object
        objShapeBase = m_objPartSelected.Components(EyeShapeComponentTypes.triHistory).Item(1)
        For iIndex As Integer = 1 To objShapeBase.Shapes.count
            Dim objShapeGroove As Object
            objShapeGroove = objShapeBase.Shapes.item(iIndex)
            If IsRunOutIShape(objShapeGroove) Then
                If objShapeGroove.systemid = iID Then
                    getRunOutShape = objShapeGroove
                    Exit For
                End If
            End If
        Next

    End Function
    '----------------------------------------------
    Private Function CreaBossThread() As Boolean
        ' There is no Try block, so errors reach the caller, and the function returns True
        ' whenever it completes.
        Dim objUnit As UnitUtils = New ICAOCommon.UnitUtils
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double

        Dim dEdge As Double
        Dim dG2 As Double
        Dim dd As Double
        Dim dL As Double
        Dim dp As Double
        Dim dRunOut As Double

        Dim objShapeProfile As Object
        Dim objShapeSolid As Object
        Dim objShapeSection As Object
        'convert unit to page's unit
        If Not m_bIsImperial Then
            dd = m_dblD
            dG2 = m_dG2
            dp = m_dblP
            dEdge = m_dblEdge
            dRunOut = m_dLenRunOut
            If m_bIsEnglisUnit Then 'imperial
                dp = Utils.InchesToPageUnits(m_objPage, (1 / m_dblP))
            End If

        Else
            dd = objUnit.ConvertUnits(m_objPage, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
            dG2 = objUnit.ConvertUnits(m_objPage, m_dG2, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
            dp = objUnit.ConvertUnits(m_objPage, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
            dEdge = objUnit.ConvertUnits(m_objPage, m_dblEdge, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
            dRunOut = objUnit.ConvertUnits(m_objPage, m_dLenRunOut, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)


        End If
        ' Length has its own switch, m_iUnitLenght = 1, which is independent of m_bIsImperial.
        If m_iUnitLenght = 1 Then
            dL = objUnit.ConvertUnits(m_objPage, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
        Else
            dL = m_dblL
        End If

        'initialize boxsize
        Utils.InitializeSizebox(m_objIShape, dd / 2, dd / 2, dL - dRunOut)
        objShapeProfile = m_objIShape.Components(EyeShapeComponentTypes.triProfile).Item(1).profile
        Dim dTurn As Double
        ' The profile diameter shrinks in proportion to pitch. For example, with dd = 10, dTurn =
        ' 0.5 and dp = 2, dR is 9 and the circle radius is 4.5.
        dTurn = objUnit.ConvertUnits(m_objPage, 0.1, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
        Dim dR As Double
        dR = dd - dTurn * dp
        'draw profile
        objShapeSection = objShapeProfile.Components(EyeShapeComponentTypes.triPath).Add
        objShapeSection.SetStartPoint(0, 0)
        ' The profile is a single circle centred on the origin with radius dR/2.
        objShapeSection.AddEllipse(0, 0, dR / 2)

        'đặt vị trí boxsize
        dx = Utils.PageUnitsToCent(m_objPartSelected.page, dd / 2)
        dy = dx
        dz = Utils.PageUnitsToCent(m_objPartSelected.page, (dL - dRunOut) / 2)
        m_objIShape.Update()
        m_objIShape.ResetSizeBox()

        objShapeSolid = m_objIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles on the sweep component are switched off before the surface finish is
        ' applied.
        objShapeSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value() = EyeActivatedEditHandles.triNoEditHandles

        SetSurfaceFinishThread(m_objIShape, dx, dy, dz, dd, dp)


        Dim objBoxSize As Object
        objBoxSize = m_objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        objBoxSize.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value() = 0
        objBoxSize.Variable(EyeSizeboxComponentVariables.triDisplayType).Value() = EyeSizeboxDisplayTypes.triHandles

        ' Update and ResetSizeBox run again so the size box handle settings take effect before the
        ' chamfers are set.
        m_objIShape.Update()
        m_objIShape.ResetSizeBox()
        'thut phan ren
        Select Case m_intSm
            Case 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopLeft).Value() = 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopRight).Value() = 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotLeft).Value() = 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotRight).Value() = 0
            Case 1  'Chi lam su
                ' For example, dp = 1.5 gives top chamfers of 0.75.
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopLeft).Value() = dp / 2
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopRight).Value() = dp / 2
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotLeft).Value() = 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotRight).Value() = 0
            Case 2  ' daC_lam_su
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopLeft).Value() = 0
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopRight).Value() = 0
                ' For example, dd = 8 on an edge dEdge = 10 gives -0.5 and -1.
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotLeft).Value() = (dd - dEdge) / 4
                ' The bottom-right chamfer is always twice the bottom-left one.
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotRight).Value() = (dd - dEdge) / 2
            Case 3  'C.Lam_su
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopLeft).Value() = dp / 2
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferTopRight).Value() = dp / 2
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotLeft).Value() = (dd - dEdge) / 4
                objShapeSolid.Variable(EyeSolidComponentVariables.triChamferBotRight).Value() = (dd - dEdge) / 2
        End Select
        Return True
    End Function
End Class
