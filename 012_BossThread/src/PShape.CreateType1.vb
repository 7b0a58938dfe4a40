Imports DordaTra
Imports ICAOCommon
Imports System.Runtime.InteropServices

Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Builds the boss thread as a turned shape: it orients the shape to the stored center and
    ''' direction, draws a stepped half-profile that is revolved, then adds surface finish,
    ''' behaviors and data before refreshing the part and page.
    ''' </summary>
    Public Sub CreateBossThreadType1()

        Dim nvcNormVec As New ICVector4d
        Dim nvcCentVec As New ICVector4d
        Dim nmtxSinglePartTrsfMatrix As New ICMatrix4d
        Dim nvcInsertCenPtVec As New ICVector4d
        Dim nvcInsertDirVec As New ICVector4d

        Dim dblX As Double
        Dim dblY As Double
        Dim dblZ As Double
        Dim dblAngle As Double

        Dim dblSFCenX As Double

        Dim dblLineDia As Double
        Dim dblLength As Double
        nvcNormVec.SetPosition(0, 0, 1)
        nvcCentVec.SetPosition(0.0, 0.0, 0.0)
        nvcInsertCenPtVec.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
        nvcInsertDirVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)
        ' The rotation carries the local origin and the +Z axis onto the insert center and insert
        ' direction, so the profile's length axis follows the stored direction.
        nmtxSinglePartTrsfMatrix.SetRotationFromPtAndVecToPtAndVec(nvcCentVec, nvcNormVec, _
                                                                   nvcInsertCenPtVec, nvcInsertDirVec)
        ' The matrix is reduced to an axis and an angle because the shape rotation is set in that
        ' form.
        nmtxSinglePartTrsfMatrix.GetAxisAndAngle(dblX, dblY, dblZ, dblAngle)

        Dim objCompOfSldObjsCol As Object = m_objPartSelected.Components(EyeShapeComponentTypes.triHistory)

        ' The turn shape is added to the first history component of the selected part and kept in
        ' m_objIShape for later use.
        Dim shapestocomp As Object = objCompOfSldObjsCol.Item(1)
        Dim shapescoll As Object = shapestocomp.Shapes(EyeShapeTypes.triTurnShape)
        Dim ishapeObj As Object = shapescoll.Add
        ishapeObj.name = "BossThread"
        m_objIShape = ishapeObj

        ' set Position and Rotations
        Utils.SetShapePosition(ishapeObj, m_dCenterX, m_dCenterY, m_dCenterZ)
        Utils.SetShapeRotation(ishapeObj, dblX, dblY, dblZ, dblAngle)
        Utils.SetShapeAnchorRotation(ishapeObj, 0, 0, 0, 0)
        ' The size box spans the outer radius D/2 in both cross directions and the thread length
        ' L.
        Utils.InitializeSizebox(ishapeObj, m_dblD / 2, m_dblD / 2, m_dblL)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' creating profile of boss thread type 1

        Dim profileobj, linesobj As Object

        profileobj = ishapeObj.Components(EyeShapeComponentTypes.triProfile).Item(1).profile
        linesobj = profileobj.Components(EyeShapeComponentTypes.triPath).Add
        ' The profile starts on the turning axis at (0, 0): X is the radius and Y runs along the
        ' length.
        linesobj.SetStartPoint(0, 0)

        ' The steps are radius dblDiamCyl/2 over dblLenCyl, then dblDiamRout/2 over dblLenROut,
        ' then the thread radius D/2 over L.
        linesobj.AddLineTo(dblDiamCyl / 2, 0)
        linesobj.AddLineTo(dblDiamCyl / 2, dblLenCyl)
        linesobj.AddLineTo(dblDiamRout / 2, dblLenCyl)
        linesobj.AddLineTo(dblDiamRout / 2, dblLenCyl + dblLenROut)
        linesobj.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut)
        ' A nonzero m_intSm chamfers the free end by P/2 on both edges; for example, D=10 and
        ' P=1.5 run from radius 5 at top-0.75 to radius 4.25 at the top.
        If (m_intSm = 0) Then
            linesobj.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL)
            linesobj.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL)
            linesobj.AddLineTo(0, dblLenCyl + dblLenROut + m_dblL)
        Else
            linesobj.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL - m_dblP / 2)
            linesobj.AddLineTo((m_dblD / 2) - (m_dblP / 2), dblLenCyl + dblLenROut + m_dblL)
            linesobj.AddLineTo(0, dblLenCyl + dblLenROut + m_dblL)
        End If

        linesobj.AddFilletAt(4, 0.9)
        linesobj.AddFilletAt(6, 0.9)

        ishapeObj.Update()
        ishapeObj.ResetSizeBox()

        '///////////////////////////////////
        '  set surface finish

        ' extrusion
        Dim extrusioncompobj As Object = ishapeObj.Components(EyeShapeComponentTypes.triSweep).Item(1)
        Dim facevarobj As Object = extrusioncompobj.Variable(EyeSolidComponentVariables.triActivatedEditHandles)
        facevarobj.Value = EyeActivatedEditHandles.triNoEditHandles

        ' The finish mark is placed at the thread radius and halfway along the threaded part, so
        ' lengths of 5, 2 and L=20 give 17 before unit conversion.
        dblSFCenX = Utils.PageUnitsToCent(m_objPartSelected.page, m_dblD / 2)
        dblLineDia = dblSFCenX
        dblLength = Utils.PageUnitsToCent(m_objPartSelected.page, (dblLenCyl + dblLenROut + m_dblL / 2))

        SetSurfaceFinishThread(ishapeObj, dblSFCenX, dblLineDia, dblLength, m_dblD, m_dblP)

        ishapeObj.Update()
        ishapeObj.ResetSizeBox()

        ''''''''''''''''''''''''''''''''''''''''''''''''
        '' for SwittType
        SetShapeBehavior(ishapeObj)
        SetMoveBehavior(ishapeObj)


        Me.SetData()

        ' The part is refreshed before its page.
        m_objPartSelected.update()
        m_objPartSelected.page.update()
    End Sub

End Class
