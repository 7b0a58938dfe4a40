' Handles a drag-and-drop that creates an O-ring in the scene. It checks that no dialog of the
' host process is open and works out a license state. It then resolves the parent shape and its
' matrix and reads the hit element, computing a position, a rotation axis and angle, an edge
' diameter and a solid-edge flag. Finally it opens the O-ring dialog modelessly and passes this
' instance, so the dialog reads those results through the read-only properties. setPositionOnEdge
' must run after the parent matrix is built, and it sets the part and diameter before getEdgeType
' reads them.
Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

'-------------------------------------------------------------------------------
' Base Add-in code.
'-------------------------------------------------------------------------------

<Guid("41FFE14B-E64A-11D4-85AB-00E08110F9CF"), ProgId("Orings.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement

#Region "Private Members"
    ''' <summary>
    ''' Starts as the page's scene shape each drop. A selected compound shape replaces it, and the
    ''' result of GetFastenerParent replaces it again when that call does not throw.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Reset to Nothing on each drop. Only a drop that reaches the end of setPositionOnEdge sets
    ''' it, and getEdgeType depends on it being set.
    ''' </summary>
    Private m_objPartOverDrop As Object
    ''' <summary>
    ''' Placement point handed to the dialog. On edge and face hits it ends in page units after the
    ''' parent matrix has been applied.
    ''' </summary>
    Private m_cVecPosition As ICVector4d
    ''' <summary>
    ''' Axis paired with m_dRotAngle; a zero vector together with a zero angle means no rotation.
    ''' </summary>
    Private m_cVecRotation As ICVector4d
    Private m_dRotAngle As Double
    Private m_dEdgeDiameter As Double
    Private m_objPage As Object
    Private m_bIsOnSolidEdge As Boolean
#End Region

#Region "Public Members"
    ''' <summary>
    ''' The dialog reads these properties after Show, so they reflect whatever the latest drop on
    ''' this instance computed.
    ''' </summary>
    Public ReadOnly Property EdgeDiameter() As Double
        Get
            Return m_dEdgeDiameter
        End Get
    End Property

    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objPartOverDrop
        End Get
    End Property

    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property


    Public ReadOnly Property VecPosition() As ICVector4d
        Get
            Return m_cVecPosition
        End Get
    End Property

    Public ReadOnly Property VecRotation() As ICVector4d
        Get
            Return m_cVecRotation
        End Get
    End Property

    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property

#End Region

#Region "Main code"
    '-------------------------------------------------------------------------------

    Public Sub OnDragDropCreateOring(ByVal pDragDropHook As Object)
        ' The license objects and the application lookup below run before any geometry is read, so
        ' a blocked drop changes none of the fields.
        Dim oIzBaseApp As IZBaseApp
        Dim lCurrentProcessID As Int32
        Dim lCurrentAddInProcessID As Int64 = 0
        Dim bIsThereAnActiveIpro As Boolean = False

        Dim cIProLicense As New IPROMain.IPROLic
        Dim lLicenseState As Int64 = 0
        Const lLic As Int64 = 15061985

        Dim fsApp As Object = pDragDropHook.application

        ' The IronCAD app object is tried first and the Inovate one second, and errors from both
        ' are swallowed. The process-ID call below therefore needs one of them to have returned an
        ' object.
        oIzBaseApp = Nothing
        Try
            oIzBaseApp = fsApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oIzBaseApp Is Nothing Then
                oIzBaseApp = fsApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        lCurrentProcessID = CInt(oIzBaseApp.GetProcessID())

        Dim cDialogDispVerifier As New IPROGetICOpenDialogs.GetICOpenWindows

        ' While any dialog of this process is open, the drop is ignored and no field is touched.
        If cDialogDispVerifier.AreAllDialogsClosed(lCurrentProcessID) = False Then
            Exit Sub
        End If

        ' On the add-in path only an NFR or a development license counts as active. Any other
        ' result leaves bIsThereAnActiveIpro False.
        If cIProLicense.IsIronCADAddinVersion() = True Then
            cIProLicense.SilentMode = False
            Select Case cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.NFRLicense
                    bIsThereAnActiveIpro = True
                Case IPROMain.IPROLic.LicenseAddinType.DevelopmentLicense
                    bIsThereAnActiveIpro = True
            End Select
        Else
            cIProLicense.SilentMode = True
            ' Outside the add-in path, the license file in the application folder is checked
            ' silently. The state counts as active only when the returned value minus the ID
            ' written back to lCurrentAddInProcessID equals the fixed constant.
            lLicenseState = cIProLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCurrentAddInProcessID)

            If (lLicenseState - lCurrentAddInProcessID) <> lLic Then
                bIsThereAnActiveIpro = False
            Else
                bIsThereAnActiveIpro = True
            End If
        End If

        cIProLicense = Nothing

        ' New vectors on every drop, so a value computed for an earlier drop cannot leak into this
        ' one through a shared vector.
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d
        m_objPartOverDrop = Nothing
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape

        'Store the part that is dropped on
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            ' Only a compound shape as the first selected item replaces the page's scene shape as
            ' parent.
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).Type = EyeShapeTypes.triCompoundShape Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If

        ' GetFastenerParent fills this 16-value array. If it throws, the array stays all zeros and
        ' the matrix built from it is all zeros as well.
        Dim mtxAddIn(15) As Double
        Dim mtxIC_As_Page As New ICMatrix4d
        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(mtxAddIn)
        Catch ex As Exception
        End Try
        mtxIC_As_Page = GetMatrix4dFromArray(mtxAddIn, pDragDropHook.Page)

        ' Edge and face hits go through geometry analysis. Any other hit uses the raw hit point
        ' with no rotation and a zero diameter.
        If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then

            ' Transform position of fastener to page units
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PointZ

            ' Only circle curves and cylinder or cone surfaces are accepted. Any other edge or
            ' face geometry shows the bad-selection dialog and returns without opening the O-ring
            ' dialog.
            If pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle Or pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
                ' Find the position, angle, and dxf of a round pin
                ' The position is the center of the hole
                ' The rotation axis it the cylinder axis
                ' The angle is 90 to the rotation axis
                ' The sign of the angle depends on the direction of the cylinder axis

                setPositionOnEdge(pDragDropHook, mtxIC_As_Page)

            Else
                Dim frmBadSelection As New dlgBadSelection
                frmBadSelection.ShowDialog()
                frmBadSelection.Dispose()
                Exit Sub
            End If

        Else
            ' The raw hit point at index 1 is kept without any matrix or unit conversion.
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)

            ' A zero vector with a zero angle gives the dialog an unrotated placement.
            m_cVecRotation.SetPosition(0, 0, 0)

            m_dRotAngle = 0 'In radians

            m_dEdgeDiameter = 0 'Value to tell it is not on edge
        End If


        Dim frmORings As New dlgORings


        Dim fsObj As Object
        fsObj = pDragDropHook.application
        Dim lHwnd As Integer
        ' The application window handle is wrapped so the dialog opens owned by the CAD window.
        lHwnd = fsObj.hwnd

        Dim wWin As New IPROMain.Win32HWNDWrapper(New IntPtr(lHwnd))
        frmORings.OnEdit = False
        frmORings.LicenseExpired = Not bIsThereAnActiveIpro
        ' The dialog keeps this instance and reads all placement results from it.
        frmORings.Placement = Me

        ' m_bIsOnSolidEdge is assigned only in setPositionOnEdge. On any other path it
        ' keeps its value from an earlier drop on this instance, or False on the first drop.
        frmORings.IsOnSolidEdge = m_bIsOnSolidEdge
        ' Show is modeless and returns at once. A later drop on the same instance overwrites the
        ' fields while this dialog may still be reading them.
        frmORings.Show(wWin)
    End Sub

    ''' <summary>
    ''' Copies the flat 16 values row by row into a 4x4 matrix. Only entries 12 to 14, the
    ''' translation row, are converted from millimetres to page units; the rotation rows and entry
    ''' 15 pass through unchanged. For example, with an inch page, 25.4 in entry 12 becomes 1.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d

        Dim dmtx(3, 3) As Double
        Dim oUtil As New UnitUtils
        Dim mtxRet As New ICMatrix4d

        ' Page must be assigned before ConvertUnits so the conversion knows the target page units.
        oUtil.Page = objPage

        dmtx(0, 0) = mtx(0)
        dmtx(0, 1) = mtx(1)
        dmtx(0, 2) = mtx(2)
        dmtx(0, 3) = mtx(3)
        dmtx(1, 0) = mtx(4)
        dmtx(1, 1) = mtx(5)
        dmtx(1, 2) = mtx(6)
        dmtx(1, 3) = mtx(7)
        dmtx(2, 0) = mtx(8)
        dmtx(2, 1) = mtx(9)
        dmtx(2, 2) = mtx(10)
        dmtx(2, 3) = mtx(11)

        'get translations in page units and place in 4x4 matrix in page units
        dmtx(3, 0) = oUtil.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dmtx(3, 1) = oUtil.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dmtx(3, 2) = oUtil.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dmtx(3, 3) = mtx(15)
        mtxRet.SetMatrix(dmtx)

        GetMatrix4dFromArray = mtxRet

    End Function


    ''' <summary>
    ''' Called only for circle, cylinder or cone hits on an edge or face. It takes the element's
    ''' centre and an axis from the hit normal and the element direction, builds a rotation that
    ''' carries origin and Z onto that centre and axis, composes it with the parent matrix, and
    ''' stores translation, axis and angle.
    ''' </summary>
    Private Sub setPositionOnEdge(ByVal hook As Object, ByVal mtxIC As ICMatrix4d)
        Dim dPointOnLine_X As Double
        Dim dPointOnLine_Y As Double
        Dim dPointOnLine_Z As Double
        Dim dI As Double
        Dim dJ As Double
        Dim dK As Double
        Dim dAngleBetween As Double
        Dim vecCylDir As ICVector4d
        Dim vecEdgeDir As ICVector4d
        Dim vecPartOverDrop As ICVector4d
        Dim mtxIronCAD As ICMatrix4d
        Dim vecAxis As ICVector4d
        Dim vecPointInRotation As ICVector4d
        Dim vecPosOnEdge As ICVector4d
        Dim vecOrigin As ICVector4d
        Dim bIsOnEdge As Boolean

        Dim obj As Object
        obj = hook.HitElement
        ' The clicked point is kept in vecPartOverDrop for getEdgeType. The vecPosOnEdge built
        ' from it here is replaced by the element's centre below.
        dPointOnLine_X = hook.HitElement.PickPointX
        dPointOnLine_Y = hook.HitElement.PickPointY
        dPointOnLine_Z = hook.HitElement.PickPointZ
        vecPosOnEdge = New ICVector4d
        vecPosOnEdge.SetPosition(dPointOnLine_X, dPointOnLine_Y, dPointOnLine_Z)
        vecPartOverDrop = New ICVector4d

        vecPartOverDrop.SetPosition(dPointOnLine_X, dPointOnLine_Y, dPointOnLine_Z)

        ' Tells getEdgeType whether to run its edge test (True) or its face test (False).
        bIsOnEdge = False

        'Take the center o the edge

        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Then
            bIsOnEdge = True
            dPointOnLine_X = obj.PointX
            dPointOnLine_Y = obj.PointY
            dPointOnLine_Z = obj.PointZ
        End If

        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            dPointOnLine_X = obj.PointX
            dPointOnLine_Y = obj.PointY
            dPointOnLine_Z = obj.PointZ
        End If


        ' From here on vecPosOnEdge holds the element's centre point, whether the hit was an edge
        ' or a face.
        vecPosOnEdge = New ICVector4d
        vecPosOnEdge.SetPosition(dPointOnLine_X, dPointOnLine_Y, dPointOnLine_Z)

        ' The hit normal is read at index ShapePath.Count, the last position in the shape path.
        dI = hook.HitNormalX(hook.ShapePath.Count)
        dJ = hook.HitNormalY(hook.ShapePath.Count)
        dK = hook.HitNormalZ(hook.ShapePath.Count)

        vecCylDir = New ICVector4d
        vecCylDir.SetPosition(dI, dJ, dK)

        ' Both vectors are normalized, so AngleBetween compares directions only.
        vecCylDir.Normalize()


        If hook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Then
            dI = obj.DirectionX
            dJ = obj.DirectionY
            dK = obj.DirectionZ
        ElseIf hook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Or hook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCone Then
            dI = obj.NormalX
            dJ = obj.NormalY
            dK = obj.NormalZ
        Else
            ' A solid face that is neither cylinder nor cone leaves here before position and
            ' rotation are set. The caller still opens the dialog with the hit-element position,
            ' a zero rotation vector, a zero angle and diameter, and no solid-edge state.
            m_dRotAngle = 0
            m_dEdgeDiameter = 0
            m_bIsOnSolidEdge = False
            Exit Sub
        End If

        vecEdgeDir = New ICVector4d
        vecEdgeDir.SetPosition(dI, dJ, dK)
        vecEdgeDir.Normalize()

        ' Any nonzero angle makes the element's own direction the axis. The hit normal is used
        ' only when the two directions are exactly parallel.
        dAngleBetween = vecCylDir.AngleBetween(vecEdgeDir)

        If dAngleBetween <> 0 Then
            vecAxis = vecEdgeDir
        Else
            vecAxis = vecCylDir
        End If
        'Calculation of the transform matrix

        vecPointInRotation = New ICVector4d
        ' Below 91 the reference direction is +Z, otherwise -Z. For example, a value of 180
        ' selects (0,0,-1), which flips the O-ring's orientation along the axis.
        If dAngleBetween < 91 Then
            vecPointInRotation.SetPosition(0, 0, 1)
        Else
            vecPointInRotation.SetPosition(0, 0, -1)
        End If

        vecOrigin = New ICVector4d
        vecOrigin.SetPosition(0, 0, 0)

        mtxIronCAD = New ICMatrix4d
        ' The rotation maps the origin with the reference direction onto the element centre with
        ' the chosen axis.
        mtxIronCAD.SetRotationFromPtAndVecToPtAndVec(vecOrigin, vecPointInRotation, vecPosOnEdge, vecAxis)
        ' Composing with the page-unit parent matrix carries the local placement into the parent's
        ' frame.
        mtxIronCAD.MultiplySelfByMatrix(mtxIC)

        'Transformación del matrix into position value
        Dim dfourx, dfoury, dfourz As Double
        Dim dfourrx, dfourry, dfourrz, dfourrangle As Double
        ' Translation and axis-angle are pulled out of the composed matrix because the dialog
        ' stores position, axis and angle separately.
        mtxIronCAD.GetTranslation(dfourx, dfoury, dfourz)
        mtxIronCAD.GetAxisAndAngle(dfourrx, dfourry, dfourrz, dfourrangle)

        ' Same value (or mirror) Keep position
        If mtxIC.IsMatrixEqual(mtxIronCAD) = True Then

            ' In that case the position becomes the centre transformed by the parent matrix, while
            ' the axis and angle from the composed matrix are kept.
            Dim vecPosPage As ICVector4d
            vecPosPage = mtxIC.MultiplyByPoint(vecPosOnEdge)
            vecPosPage.GetPosition(dfourx, dfoury, dfourz)

        End If

        m_cVecPosition.SetPosition(dfourx, dfoury, dfourz)

        m_cVecRotation.SetPosition(dfourrx, dfourry, dfourrz)

        m_dRotAngle = dfourrangle

        ' Twice the element's MajorRadius. getEdgeType uses half of this value as its distance
        ' tolerance.
        m_dEdgeDiameter = obj.MajorRadius * 2

        'Verification if the element is on a part
        m_objPartOverDrop = obj.part(False)

        ' Must run last, because getEdgeType reads m_objPartOverDrop and m_dEdgeDiameter set just
        ' above. It receives the clicked point, not the centre.
        m_bIsOnSolidEdge = getEdgeType(vecPartOverDrop, bIsOnEdge)
    End Sub


    ''' <summary>
    ''' Finds the body entity nearest a probe point converted to millimetres and classifies the
    ''' placement as on a solid edge. Any exception is swallowed, and the function then returns
    ''' whatever blnIsSolidEdge held at that moment, which is False if nothing had set it yet.
    ''' </summary>
    Private Function getEdgeType(ByVal cPntCenter As ICVector4d, ByVal bPlacedOnEdge As Boolean) As Boolean
        ' Will get str of closest face on Shape to Pnt
        Dim oBody As interop.ICApiIronCAD.IZBody
        Dim cVectorMid As New ICVector4d
        Dim pExpMathVector As interop.ICApiIronCAD.ZMathVector
        Dim oPointBase As interop.ICApiIronCAD.IZMathPoint
        Dim pPoint As interop.ICApiIronCAD.ZMathPoint
        Dim dDistance As Double
        Dim blnIsCylinder, blnIsSolidEdge As Boolean

        Dim dCylinderRadius As Double
        Dim expCylVectorDir As interop.ICApiIronCAD.ZMathVector
        Dim expCylPntCenter As interop.ICApiIronCAD.ZMathPoint

        pExpMathVector = Nothing
        pPoint = Nothing
        dDistance = 0#

        Try

            Dim lngEntityID, lngEntitySubIDEdge As Long
            Dim pnltType As eZEntityType

            If bPlacedOnEdge = False Then 'It means is on the face

                Dim oIzElement As IZElement
                oIzElement = Utils.XformShapeToIZElement(m_objPartOverDrop)

                Dim oIzPart As IZPart
                oIzPart = DirectCast(oIzElement, IZPart)
                oBody = oIzPart.GetBody(True)

                Dim oMathUtilities As IZMathUtility
                oMathUtilities = DirectCast(oIzElement.Application, IZMathUtility)
                oPointBase = oMathUtilities.CreateMathPoint(0)

                ' For a face hit the probe sits 95% of the radius away from the clicked point
                ' along X. For example, a diameter of 20 page units gives an offset of 9.5.
                cVectorMid.X = cPntCenter.X + m_dEdgeDiameter / 2 * 0.95
                cVectorMid.Y = cPntCenter.Y
                cVectorMid.Z = cPntCenter.Z

                oPointBase.X = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.X, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                oPointBase.Y = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                oPointBase.Z = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS)

                oBody.FindClosestToPoint(oPointBase, dDistance, pPoint, pnltType, lngEntitySubIDEdge, pExpMathVector)
                ' The sub-ID returned by the search is the ID used for the face and edge lookups
                ' below.
                lngEntityID = lngEntitySubIDEdge

                Debug.Print(pPoint.X * 1000 & "   " & pPoint.Y * 1000 & "   " & pPoint.Z * 1000 & "   Dist: " & dDistance * 1000)

                If pnltType = eZEntityType.Z_ENTITY_FACE Then
                    Dim lstFaces = oBody.GetFaceIds

                    Dim oBodyFace As IZBodyFace
                    oBodyFace = DirectCast(oBody, IZBodyFace)

                    ' On the face path the result becomes True only when the nearest face types as
                    ' a cylinder while GetCylinderData reports blnIsCylinder False.
                    If oBodyFace.Type(lngEntityID) = eZSurfaceType.Z_SURFACE_CYLINDER Then

                        oBodyFace.GetCylinderData(lngEntityID, blnIsCylinder, expCylPntCenter, expCylVectorDir, dCylinderRadius)
                        If blnIsCylinder = False Then blnIsSolidEdge = True

                    End If
                End If

            Else 'It means that the element is on a solid edge.

                Dim oIzElement2 As IZElement
                oIzElement2 = Utils.XformShapeToIZElement(m_objPartOverDrop)

                Dim oIzPart2 As IZPart
                oIzPart2 = DirectCast(oIzElement2, IZPart)
                oBody = oIzPart2.GetBody(True)

                Dim oMathUtilities2 As IZMathUtility
                oMathUtilities2 = DirectCast(oIzElement2.Application, IZMathUtility)
                oPointBase = oMathUtilities2.CreateMathPoint(0)

                cVectorMid.X = cPntCenter.X
                cVectorMid.Y = cPntCenter.Y
                cVectorMid.Z = cPntCenter.Z

                oPointBase.X = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.X, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                oPointBase.Y = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                oPointBase.Z = Utils.ConvertFromPageUnitToUnit(m_objPartOverDrop.page, cVectorMid.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS)

                oBody.FindClosestToPoint(oPointBase, dDistance, pPoint, pnltType, lngEntitySubIDEdge, pExpMathVector)
                lngEntityID = lngEntitySubIDEdge

                Debug.Print(pPoint.X * 1000 & "   " & pPoint.Y * 1000 & "   " & pPoint.Z * 1000 & "   Dist: " & dDistance * 1000)

                ' The distance comes back in millimetres. It is converted to page units and
                ' rounded to six decimals, so it can be compared with m_dEdgeDiameter.
                dDistance = Utils.ConvertUnit(m_objPartOverDrop.page, dDistance, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
                dDistance = Math.Round(dDistance, 6)


                If pnltType = eZEntityType.Z_ENTITY_FACE Then
                    Dim lstFaces = oBody.GetFaceIds
                    Dim oBodyFace As IZBodyFace
                    oBodyFace = DirectCast(oBody, IZBodyFace)

                    If oBodyFace.Type(lngEntityID) = eZSurfaceType.Z_SURFACE_PLANE Then

                        ' A plane counts only when the distance rounds to zero at three decimals.
                        ' For example, 0.0004 counts and 0.0006 does not.
                        If Math.Round(dDistance, 3) = 0 Then
                            blnIsSolidEdge = True
                        End If

                    Else
                        ' Any other face type counts when the distance is under the radius. For
                        ' example, with a diameter of 10, distances below 5 qualify.
                        If dDistance < m_dEdgeDiameter / 2 Then
                            blnIsSolidEdge = True
                        End If

                    End If
                ElseIf pnltType = eZEntityType.Z_ENTITY_EDGE Then
                    'if for after fails because is a sketch or wire
                    Dim IDFaces As Object = Nothing
                    ' When the nearest entity is an edge, its adjacent faces decide the result. If
                    ' no face IDs come back, the result stays False.
                    Dim oBodyEdge As IZBodyEdge = DirectCast(oBody, IZBodyEdge)
                    oBodyEdge.GetEdgeFaceIds(lngEntityID, IDFaces)

                    If IDFaces Is Nothing = False Then
                        Dim oBodyFace As IZBodyFace = DirectCast(oBody, IZBodyFace)

                        Dim i As Integer = 0

                        ' Only the first cylinder face among the adjacent faces is examined; the
                        ' loop then exits.
                        For i = 0 To (IDFaces.length - 1)
                            If (oBodyFace.Type(IDFaces(i)) = eZSurfaceType.Z_SURFACE_CYLINDER) Then
                                oBodyFace.GetCylinderData(IDFaces(i), blnIsCylinder, expCylPntCenter, expCylVectorDir, dCylinderRadius)
                                If blnIsCylinder = False Then blnIsSolidEdge = True
                                Exit For
                            End If
                        Next

                    End If

                ElseIf pnltType = eZEntityType.Z_ENTITY_VERTEX Then
                    ' A nearest vertex uses the same under-the-radius distance test as a non-plane
                    ' face.
                    If dDistance < m_dEdgeDiameter / 2 Then
                        blnIsSolidEdge = True
                    End If
                End If

            End If

        Catch ex As Exception
        End Try

        Return blnIsSolidEdge
    End Function

    ''' <summary>
    ''' Builds a matrix from the given axis, angle and translation and walks up the shape hierarchy,
    ''' multiplying by each SizeboxToParentTransform. It then writes the accumulated translation and
    ''' axis-angle back through the ByRef arguments and also returns the matrix.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double) As ICMatrix4d
        Dim m4dRefai As ICAOCommon.ICMatrix4d
        Dim sceneUtils As New ICAOCommon.SceneUtils
        Dim vecUp As New ICVector4d
        Dim shpLoop As Object
        Dim icShpLoop As ICAOCommon.ICShape

        m4dRefai = New ICAOCommon.ICMatrix4d
        vecUp.X = drx
        vecUp.Y = dry
        vecUp.Z = drz

        m4dRefai.SetRotationAboutArbitraryAxis(vecUp, drangle, True)
        m4dRefai.SetTranslation(dx, dy, dz, False)


        icShpLoop = New ICAOCommon.ICShape
        icShpLoop.Shape = objShape
        shpLoop = objShape

        ' Each pass first steps to the parent while the current shape's SystemID is nonzero, then
        ' applies that shape's transform. The loop ends after a shape with SystemID 0 has been
        ' applied, so a start shape with SystemID 0 applies only its own transform.
        Do
            If shpLoop.SystemID <> 0 Then
                shpLoop = sceneUtils.GetShapeParent(shpLoop)
                icShpLoop.Shape = shpLoop
            End If
            m4dRefai.MultiplySelfByMatrix(icShpLoop.SizeboxToParentTransform)
        Loop While shpLoop.SystemID <> 0

        m4dRefai.GetTranslation(dx, dy, dz)
        m4dRefai.GetAxisAndAngle(drx, dry, drz, drangle)

        Return m4dRefai
    End Function

#End Region


End Class

'-------------------------------------------------------------------------------
