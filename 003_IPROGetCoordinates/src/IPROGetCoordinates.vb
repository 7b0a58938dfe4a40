' Handles a drag-drop pick in the host CAD application. OnDragDropGetCoordinates checks the
' licence, then AddPickedPoint works out the picked point's local and scene coordinates and adds
' them as a row to a coordinates dialog. The hook's fastener-parent matrix is turned into matrices
' by GetMatrix4dFromArray and passed to setPositionInScene, which leaves the scene position,
' rotation axis and angle in instance fields that AddPickedPoint reads next. The dialog and an
' optional marker arrow are Shared, so one of each is kept across instances. createArrow builds
' the arrow once and afterwards only moves and rotates it, and Terminate deletes it and drops the
' dialog reference.
Imports interop.ICApiIronCAD
Imports DordaTra
Imports Infragistics.Win.UltraWinGrid
Imports System.Windows.Forms

''' <summary>
''' COM registration attributes: the ProgId and fixed Guid let the host create this class by name,
''' and ClassInterfaceType.None exposes no automatic class interface.
''' </summary>
<System.Runtime.InteropServices.ProgId("IPROGetCoordinates.IPROGetCoordinates")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.Guid("39FF799A-37F1-4706-AAFB-AEB4E68F3672")> _
Public Class IPROGetCoordinates
    Private m_bDisplayArrow As Boolean
    ''' <summary>
    ''' Setting the flag shows or hides an existing arrow at once by toggling its suppression and
    ''' refreshing its page. With no arrow yet, the flag only decides whether AddPickedPoint creates
    ''' one.
    ''' </summary>
    Public Property DisplayArrow() As Boolean
        Get
            Return m_bDisplayArrow
        End Get
        Set(ByVal value As Boolean)
            m_bDisplayArrow = value

            If Not m_objShapeArrow Is Nothing Then
                m_objShapeArrow.suppressed = Not m_bDisplayArrow
                m_objShapeArrow.page.update()
            End If
        End Set
    End Property

    Private m_objPage As Object
    Private m_iPrecision As Integer
    ''' <summary>
    ''' Number of decimal places, read from the application's dialog precision on each pick and used
    ''' to round every coordinate written to the grid.
    ''' </summary>
    Public ReadOnly Property DialogPrecision() As Object
        Get
            Return m_iPrecision
        End Get
    End Property

    ''' <summary>
    ''' Shared across instances: the first instance to pick creates the dialog and is set as its
    ''' IPROGetCoords, and later instances add rows to the same dialog.
    ''' </summary>
    Private Shared m_cDlg As dlgCoords
    Private Shared m_objShapeArrow As Object
    ''' <summary>
    ''' Written by setPositionInScene and read by AddPickedPoint straight afterwards: the picked
    ''' frame's scene position, rotation axis and rotation angle.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    Private m_cVecRotation As ICAOCommon.ICVector4d
    Private m_dRotAngle As Double

    ''' <summary>
    ''' Drops the Shared dialog reference and deletes the Shared arrow from the scene, so the next
    ''' pick creates a new dialog and arrow.
    ''' </summary>
    Public Sub Terminate()
        m_cDlg = Nothing
        Dim cSceneUtil As New ICAOCommon.SceneUtils

        If Not m_objShapeArrow Is Nothing Then
            cSceneUtil.DeleteShape(m_objShapeArrow)
        End If

        m_objShapeArrow = Nothing
        cSceneUtil = Nothing
    End Sub

    Public Sub OnDragDropGetCoordinates(ByVal pDragDropHook As Object)
        Dim bCanContinue As Boolean
        Dim cLicenseUtils As New IPROMain.IPROLic
        Dim pApplication As Object
        Dim pZApp As IZBaseApp
        Dim lRet As Long = 0
        Dim lRetVal As Long = 0

        bCanContinue = False

        ' The base app object is looked up under ZIronCADApp first, then ZInovateApp. Failures are
        ' swallowed, so pZApp may stay Nothing, and AddPickedPoint then adds no row.
        pApplication = pDragDropHook.application
        pZApp = Nothing
        Try
            pZApp = CType(pApplication.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try
        Try
            If pZApp Is Nothing Then pZApp = CType(pApplication.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception

        End Try
        ' In add-in mode only a Full licence lets the pick go on. Otherwise the licence file in
        ' the application folder is checked, and the pick continues only if the difference of the
        ' two returned values matches the expected constant.
        If cLicenseUtils.IsIronCADAddinVersion() = True Then
            cLicenseUtils.SilentMode = False
            Select Case cLicenseUtils.VerifyIronCADAddInLicense(CType(pZApp, Object))
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bCanContinue = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bCanContinue = True
            End Select
        Else
            cLicenseUtils.SilentMode = False
            lRet = cLicenseUtils.verifyLicense(Utils.GetAppFolder() + "\IronPROXT.lic", "", lRetVal)

            If lRet - lRetVal <> 15061985 Then
                bCanContinue = False
            Else
                bCanContinue = True
            End If
        End If

        cLicenseUtils = Nothing

        If bCanContinue = False Then
            Exit Sub
        End If

        AddPickedPoint(pDragDropHook, pZApp)
    End Sub

    Private Sub AddPickedPoint(ByVal pDragDropHook As Object, ByVal pZApp As IZBaseApp)
        Dim pApplication As Object = pDragDropHook.application
        m_objPage = pDragDropHook.Page
        m_objPage.ClearSelectedItems()

        m_iPrecision = m_objPage.application.dialogprecision

        '######################
        If Not pZApp Is Nothing Then
            Dim pActiveDoc As IZSceneDoc = pZApp.ActiveDoc

            ' The right button picks the hit part's centre of gravity instead of the surface
            ' point.
            Dim bIsRightButton As Boolean = pDragDropHook.RightButtonDown()

            m_cVecPosition = New ICAOCommon.ICVector4d
            m_cVecRotation = New ICAOCommon.ICVector4d

            ' GetFastenerParent fills these 16 values with the part's matrix into its parent and
            ' returns the parent. If it fails, varRet stays Nothing, the tsid call below throws
            ' inside its Try, and cMatrixToScene keeps the master matrix alone.
            Dim arrFpPit(15) As Double
            Dim cMatrixMaster As New ICAOCommon.ICMatrix4d

            Dim varRet As Object = Nothing
            Try
                varRet = pDragDropHook.GetFastenerParent(arrFpPit)
            Catch ex As Exception

            End Try

            cMatrixMaster = GetMatrix4dFromArray(arrFpPit, pDragDropHook.Page())

            ' The master matrix carries the part only into its parent; the parent's transform to
            ' global carries the point on into the scene.
            Dim cMatrixToScene As New ICAOCommon.ICMatrix4d
            cMatrixToScene.Copy(cMatrixMaster)
            Try
                Dim pParent As IZSceneElement = CType(pActiveDoc, IZSceneDocUtility).GetElementById(varRet.tsid())
                cMatrixToScene.MultiplySelfByMatrix(GetMatrix4dFromArray(CType(pParent.GetTransformToGlobal().Data, Double()), pDragDropHook.Page()))
            Catch ex As Exception

            End Try

            Dim dX, dY, dZ As Double

            ' Left button: the hit element's pick point is used, or the hook's first hit point
            ' when no element was hit.
            If Not bIsRightButton Then
                If Not pDragDropHook.HitElement() Is Nothing Then
                    dX = pDragDropHook.HitElement.PickPointX()
                    dY = pDragDropHook.HitElement.PickPointY()
                    dZ = pDragDropHook.HitElement.PickPointZ()
                Else
                    dX = pDragDropHook.HitPointX(0)
                    dY = pDragDropHook.HitPointY(0)
                    dZ = pDragDropHook.HitPointZ(0)
                End If

                setPositionInScene(pDragDropHook, dX, dY, dZ, cMatrixToScene)
            Else
                If Not pDragDropHook.HitElement() Is Nothing Then
                    Dim objPart As Object
                    objPart = pDragDropHook.HitElement.Part(False)
                    dX = objPart.AnalysisData.CenterOfGravityX()
                    dY = objPart.AnalysisData.CenterOfGravityY()
                    dZ = objPart.AnalysisData.CenterOfGravityZ()
                    ' The centre of gravity is given in the part's parent frame; the inverse of the
                    ' master matrix brings it into the part's own frame, where the pick point lies.
                    Dim cMtxToPart As New ICAOCommon.ICMatrix4d, cVecCoG As New ICAOCommon.ICVector4d
                    cMtxToPart.Copy(cMatrixMaster) : cMtxToPart.Invert()
                    cVecCoG.SetPosition(dX, dY, dZ)
                    cMtxToPart.MultiplyByPoint(cVecCoG).GetPosition(dX, dY, dZ)
                Else
                    dX = pDragDropHook.HitPointX(0)
                    dY = pDragDropHook.HitPointY(0)
                    dZ = pDragDropHook.HitPointZ(0)
                End If
                setPositionInScene(pDragDropHook, dX, dY, dZ, cMatrixToScene)
            End If

            Dim strElmPath As String = ""
            ' When an element was hit, its face id is matched against the body's faces. If that
            ' face is spherical, the sphere centre multiplied by 1000 replaces the local point and
            ' the scene position is computed again. The loop stops at the first matching face, and
            ' any error keeps the earlier result.
            If Not pDragDropHook.HitElement() Is Nothing Then
                Dim lID As Long
                lID = pDragDropHook.HitElement.PersID
                Dim pBObject As Object

                pBObject = pDragDropHook.HitElement.Part(True)

                strElmPath = Utils.GetShapePathName(pBObject.instanceshape)
                Dim lTsid As Long = pBObject.tsid()

                Dim pSceneDocUtility As IZSceneDocUtility = pActiveDoc
                Dim pElement As IZElement = pSceneDocUtility.GetElementById(lTsid)
                Dim pSceneElement As IZSceneElement = pElement
                Dim pMathUtility As IZMathUtility = pZApp
                Dim pPart As IZPart
                pPart = pElement

                Dim pBody As IZBody
                pBody = pPart.GetBody(True)


                Dim laFaces As Object
                laFaces = pBody.GetFaceIds()

                Dim bIsSphere As Boolean
                Dim bSuccess As Boolean = False
                Dim pMthPt As IZMathPoint = Nothing
                Dim dRadius As Double = 0
                bIsSphere = False

                Try
                    For i As Integer = 0 To UBound(laFaces)
                        If lID = laFaces(i) Then
                            Dim icBody As interop.ICApiIronCAD.IZBodyFace = pBody

                            If icBody.Type(laFaces(i)) = eZSurfaceType.Z_SURFACE_SPHERE Then
                                icBody.GetSphereData(laFaces(i), bIsSphere, pMthPt, dRadius)
                                dX = pMthPt.X * 1000
                                dY = pMthPt.Y * 1000
                                dZ = pMthPt.Z * 1000
                                setPositionInScene(pDragDropHook, dX, dY, dZ, cMatrixToScene)
                            End If

                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            ' The dialog is created only once and shown modeless, owned by the application's main
            ' window through its handle; later picks reuse it.
            If m_cDlg Is Nothing Then
                m_cDlg = New dlgCoords
                m_cDlg.IPROGetCoords = Me
                Dim lHandle As Integer = pApplication.hwnd
                Dim parent As New Win32HWNDWrapper(New IntPtr(lHandle))
                m_cDlg.Show(parent)

            End If

            Dim dataRowUlt As Infragistics.Win.UltraWinDataSource.UltraDataRow = m_cDlg.UltraDataSource.Rows.Add()
            ' The grid row at this index is taken to be the row just added to the data source, so
            ' both lists must stay in the same order.
            Dim intRowCount As Integer = m_cDlg.UltraDataSource.Rows.Count - 1

            ' Global columns come from setPositionInScene. Local columns hold the point in the
            ' part's frame: the pick point, the converted centre of gravity or the sphere centre.
            ' All are rounded to the dialog precision, e.g. 12.34567 becomes 12.346 with precision
            ' 3.
            dataRowUlt.Item("GX") = Math.Round(m_cVecPosition.X, m_iPrecision)
            dataRowUlt.Item("GY") = Math.Round(m_cVecPosition.Y, m_iPrecision)
            dataRowUlt.Item("GZ") = Math.Round(m_cVecPosition.Z, m_iPrecision)
            dataRowUlt.Item("LX") = Math.Round(dX, m_iPrecision)
            dataRowUlt.Item("LY") = Math.Round(dY, m_iPrecision)
            dataRowUlt.Item("LZ") = Math.Round(dZ, m_iPrecision)
            dataRowUlt.Item("ELM") = strElmPath

            'Save vectors for rotation, normalized vectors
            m_cDlg.GridCoords.Rows(intRowCount).Tag = m_cVecRotation.X.ToString.Replace(",", ".") + ";" + m_cVecRotation.Y.ToString.Replace(",", ".") + ";" + _
                m_cVecRotation.Z.ToString.Replace(",", ".") + ";" + m_dRotAngle.ToString.Replace(",", ".")

            ' The tag stores "axisX;axisY;axisZ;angle", with commas turned into dots so a
            ' culture's decimal comma cannot be mistaken for a separator. The new row is then made
            ' active and selected.
            m_cDlg.GridCoords.Rows(intRowCount).Activated = True
            m_cDlg.GridCoords.Rows(intRowCount).Selected = True

            ' The arrow marks the new scene position and orientation only while DisplayArrow is
            ' on.
            If m_bDisplayArrow Then
                createArrow(m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
            End If

        End If
        '#############################
    End Sub


    '############################################################## Creates cone
    Sub createArrow(ByVal dPosX As Double, ByVal dPosY As Double, ByVal dPosZ As Double, ByVal dRotX As Double, _
                    ByVal dRotY As Double, ByVal dRotZ As Double, ByVal dRotAngle As Double)
        Dim dLU, dH, dL As Double
        Dim dScale As Double
        Dim dFOV As Double


        dFOV = m_objPage.ActivePane.Camera.FieldOfView()
        m_objPage.ActivePane.Camera.FieldOfView = dFOV

        ' Arrow size follows the camera scale; the field of view read above is replaced by scale /
        ' 0.9 in the sizing.
        dScale = m_objPage.ActivePane.Camera.Scale()
        dFOV = dScale / 0.9


        ' With scale 1: dFOV ≈ 1.111, dLU = 1.01 / 2.111 ≈ 0.478, and dH = 120 × 0.488 ≈ 58.6.
        ' Scales above 90 multiply dH by 5. Then dL equals dH, and dLU becomes a quarter of it (≈
        ' 14.7).
        dLU = (dScale + 0.01) / (dFOV + 1)
        dH = 120 * (dLU + 0.01)

        If dScale > 90 Then dH = dH * 5
        dL = dH
        dLU = dH / 4
        ' Built only when no arrow exists, so its size is fixed by the camera scale at the first
        ' call; later calls only rotate and move it.
        If m_objShapeArrow Is Nothing Then
            Dim pUtils As New ICAOCommon.SceneUtils, m_objShpHistory
            m_objShpHistory = pUtils.GetShapeHistory(m_objPage.shape)

            Dim objLines, objComponent, objAux


            ' Added to the page shape's history as a compound shape holding the arrow profile, and
            ' coloured magenta.
            m_objShapeArrow = m_objShpHistory.Shapes(EyeShapeTypes.triCompoundShape).Add()
            m_objShapeArrow.Name = "TMPShapeArrow"

            CreateIShapeArrow(m_objShapeArrow, dLU, dL)

            'Apply color
            objLines = m_objShapeArrow.Components(EyeShapeComponentTypes.triShapeFinish)
            objComponent = objLines.Item(1)
            objAux = objComponent.SurfaceFinish
            objAux.SurfaceColor = RGB(255, 0, 255)

        End If
        ' Rotation is applied before position. Both come from setPositionInScene's axis, angle and
        ' scene point.
        Utils.SetShapeRotation(m_objShapeArrow, dRotX, dRotY, dRotZ, dRotAngle)
        Utils.SetShapePosition(m_objShapeArrow, dPosX, dPosY, dPosZ)

        m_objShapeArrow.update()
        m_objPage.update()
    End Sub

    ''' <summary>
    ''' Adds a turn shape at the origin inside the compound's history, draws its closed profile and
    ''' returns the turn shape.
    ''' </summary>
    Private Function CreateIShapeArrow(ByVal objPart As Object, ByVal dblH As Double, ByVal dblL As Double)
        Dim objEdge
        Dim objLine

        Dim objEdgeLine, objSlotProfile, objComponent

        objEdge = objPart.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objEdgeLine = objEdge.Shapes(EyeShapeTypes.triTurnShape).Add()
        objEdgeLine.Name = "TMPShape-Arrow"
        Utils.SetShapePosition(objEdgeLine, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objEdgeLine, 0, 0, 0)
        objComponent = objEdgeLine.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objSlotProfile = objComponent.Profile
        Utils.SetShapePosition(objSlotProfile, 0, 0, 0)

        objLine = objSlotProfile.Components(EyeShapeComponentTypes.triPath).Add()
        objLine.SetStartPoint(0, 0)

        ' The profile runs from the tip at (0,0) out to dblH at height 3·dblH, in to dblH/2, then
        ' up a shaft to 3·dblL + dblH and back to the axis. This gives a cone head on a thinner
        ' shaft. With sizes from scale 1 (dblH ≈ 14.7, dblL ≈ 58.6), the head ends at ≈ 44 and the
        ' shaft at ≈ 190.
        objLine.AddLineTo(dblH, dblH * 3)
        objLine.AddLineTo(dblH / 2, dblH * 3)
        objLine.AddLineTo(dblH / 2, dblL * 3 + dblH)
        objLine.AddLineTo(0, dblL * 3 + dblH)
        objLine.AddLineTo(0, 0)

        'Modifying synchronized dim
        Dim objFilletComponents
        objFilletComponents = objEdgeLine.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are switched off, so the temporary arrow shows no drag handles.
        objFilletComponents.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        objEdgeLine.Update()
        objEdgeLine.ResetSizeBox()


        Return objEdgeLine
    End Function

    ''' <summary>
    ''' Reads the 16 values row by row into a 4x4 matrix, so elements 12 to 14 form the translation
    ''' row; mtx must hold at least 16 values. The page passed in sets the target page units.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim mtxResults(3, 3) As Double
        Dim cUnit As New ICAOCommon.UnitUtils
        Dim cICMtr4d As New ICAOCommon.ICMatrix4d

        cUnit.Page = objPage


        mtxResults(0, 0) = mtx(0)
        mtxResults(0, 1) = mtx(1)
        mtxResults(0, 2) = mtx(2)
        mtxResults(0, 3) = mtx(3)
        mtxResults(1, 0) = mtx(4)
        mtxResults(1, 1) = mtx(5)
        mtxResults(1, 2) = mtx(6)
        mtxResults(1, 3) = mtx(7)
        mtxResults(2, 0) = mtx(8)
        mtxResults(2, 1) = mtx(9)
        mtxResults(2, 2) = mtx(10)
        mtxResults(2, 3) = mtx(11)
        ' Only the translation row is converted from millimetres to page units, e.g. 25.4 becomes
        ' 1 in inches. The rotation terms and the last element are copied unchanged.
        mtxResults(3, 0) = cUnit.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        mtxResults(3, 1) = cUnit.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        mtxResults(3, 2) = cUnit.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        mtxResults(3, 3) = mtx(15)

        cICMtr4d.SetMatrix(mtxResults)

        GetMatrix4dFromArray = cICMtr4d
    End Function

    ''' <summary>
    ''' Builds the rigid transform that carries the origin and +Z axis onto the given point and the
    ''' hit surface normal, then composes it with mtxIC to place that frame in the scene. Its
    ''' translation and axis-angle rotation overwrite the shared position and rotation fields.
    ''' </summary>
    Private Sub setPositionInScene(ByVal hook As Object, ByVal dPX As Double, ByVal dPY As Double, ByVal dPZ As Double, ByVal mtxIC As ICAOCommon.ICMatrix4d)
        Dim cVecInitT As New ICAOCommon.ICVector4d
        Dim x As Double, y As Double, z As Double
        Dim dX As Double, dY As Double, dZ As Double
        Dim dAngle As Double
        Dim cVecFin As ICAOCommon.ICVector4d
        Dim cVecInit As ICAOCommon.ICVector4d

        cVecInitT.SetPosition(dPX, dPY, dPZ)

        cVecFin = New ICAOCommon.ICVector4d
        ' The normal is read at index ShapePath.Count, while AddPickedPoint reads hit points at
        ' index 0. Normalising it keeps only its direction.
        cVecFin.SetPosition(hook.HitNormalX(hook.ShapePath.Count), hook.HitNormalY(hook.ShapePath.Count), hook.HitNormalZ(hook.ShapePath.Count))
        cVecFin.Normalize()

        cVecInit = New ICAOCommon.ICVector4d
        cVecInit.SetPosition(0, 0, 1)

        Dim cInit As New ICAOCommon.ICVector4d
        cInit.SetPosition(0, 0, 0)
        Dim cMtx As New ICAOCommon.ICMatrix4d
        cMtx.SetRotationFromPtAndVecToPtAndVec(cInit, cVecInit, cVecInitT, cVecFin)

        ' mtxIC (the part's frame to the scene) takes the point-and-normal transform into global
        ' coordinates. The axis and angle read below are what the arrow and the row tag use.
        cMtx.MultiplySelfByMatrix(mtxIC)

        cMtx.GetTranslation(x, y, z)
        cMtx.GetAxisAndAngle(dX, dY, dZ, dAngle)
        'Check change epsilon
        If mtxIC.IsMatrixEqual(cMtx) Then
            Dim cVecPunInit As ICAOCommon.ICVector4d

            ' When the composed matrix equals mtxIC within its tolerance, the position comes from
            ' mapping the point through mtxIC directly, not from the composed translation. The
            ' rotation read above is kept.
            cVecPunInit = mtxIC.MultiplyByPoint(cVecInitT)
            cVecPunInit.GetPosition(x, y, z)
        End If

        ' AddPickedPoint writes these values to the grid and passes them to createArrow.
        m_cVecPosition.SetPosition(x, y, z)
        m_cVecRotation.SetPosition(dX, dY, dZ)
        m_dRotAngle = dAngle
    End Sub

End Class
