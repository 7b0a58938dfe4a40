' Handles a drag-and-drop of a custom steel profile into a CAD scene and works out where the new
' part should sit. The entry point first stops if the host has a dialog open or the licence check
' fails. Otherwise the hook's hit element picks the placement path. A face hit aligns the part's
' local +Z with the face normal. An edge or vertex hit uses the raw hit point, and a hit on a
' steel part looks for the nearer end of its hosting extrusion and its closest connector. Either a
' dialog, given this object, or CreateComponentUsingDefaultSettings then reads the fields to build
' and position the part.
Imports interop.ICApiIronCAD
Imports IPROGetICOpenDialogs
Imports ICAOCommon
Imports DordaTra

''' <summary>
''' COM registration: the fixed Guid and ProgId let the host find this class, and
''' ClassInterfaceType.None means no class interface is generated for it.
''' </summary>
<System.Runtime.InteropServices.Guid("FFACE38D-BBA2-46A4-BE18-83ADA34A1503")> _
<System.Runtime.InteropServices.ProgId("SelreZo.Placement")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class Placement
    ''' <summary>
    ''' Parent under which the new part is created. It starts as the page's root shape, becomes the
    ''' first selected shape if that is a group, and becomes the result of GetFastenerParent when
    ''' that call succeeds.
    ''' </summary>
    Private m_objShapeParent As Object
    ''' <summary>
    ''' Part under the drop point, cleared on each drop and set only when
    ''' VerifyIfDroppedOnSteelComponent runs. It decides whether defaults edit an existing part or
    ''' build a new one, and whether placement goes through connectors.
    ''' </summary>
    Private m_objTPartOverDrop As Object
    ''' <summary>
    ''' Element form of the hit part, assigned only when the drop point is near one end of its host.
    ''' Its connectors are searched for the closest one.
    ''' </summary>
    Private m_cIZElmOverDrop As IZElement
    ''' <summary>
    ''' Position, rotation axis and face normal of the new part; the normal is written only on a
    ''' face drop.
    ''' </summary>
    Private m_cVecPosition As ICVector4d
    Private m_cVecRotation As ICVector4d
    Private m_cVecNormal As ICVector4d
    ''' <summary>
    ''' Angle about m_cVecRotation, as returned by GetAxisAndAngle.
    ''' </summary>
    Private m_dRotAngle As Double
    Private m_lSelectedCompID As Long
    Private m_objPage As Object
    ''' <summary>
    ''' Set only on a steel part, for whichever end of the host extrusion is nearer and within the
    ''' acceptance radius.
    ''' </summary>
    Private m_bAttachedToStart As Boolean
    Private m_bAttachedToEnd As Boolean
    Private m_bDropRight As Boolean
    ''' <summary>
    ''' Index of the connector on the hit part nearest the drop point, or -1 when none lies within
    ''' the acceptance radius.
    ''' </summary>
    Private m_iIdxOverDropAttachPoint As Int32
    Private m_iIdxLandingAttachPoint As Int32
    Private m_strOverDropAttachPoint As String
    Private m_strLandingAttachPoint As String
    ''' <summary>
    ''' Face pick point after combining with the parent matrix; only setPositionOnFace writes it.
    ''' </summary>
    Private m_cVecInitialPosition As ICVector4d
    ''' <summary>
    ''' Parent frame from GetFastenerParent, with its translation in page units; it stays a freshly
    ''' constructed matrix if that call throws.
    ''' </summary>
    Private m_cMtrxParent As ICMatrix4d

    Public Property OverDropAttachPointIndex() As Int32
        Get
            Return m_iIdxOverDropAttachPoint
        End Get
        Set(ByVal value As Int32)
            m_iIdxOverDropAttachPoint = value
        End Set
    End Property

    Public Property LandingAttachPointIndex() As Int32
        Get
            Return m_iIdxLandingAttachPoint
        End Get
        Set(ByVal value As Int32)
            m_iIdxLandingAttachPoint = value
        End Set
    End Property

    Public Property OverDropAttachPointName() As String
        Get
            Return m_strOverDropAttachPoint
        End Get
        Set(ByVal value As String)
            m_strOverDropAttachPoint = value
        End Set
    End Property

    Public Property LandingAttachPointName() As String
        Get
            Return m_strLandingAttachPoint
        End Get
        Set(ByVal value As String)
            m_strLandingAttachPoint = value
        End Set
    End Property

    Public ReadOnly Property DropUsingRight() As Boolean
        Get
            Return m_bDropRight
        End Get
    End Property

    Public ReadOnly Property AttachedToStart() As Boolean
        Get
            Return m_bAttachedToStart
        End Get
    End Property

    Public ReadOnly Property AttachedToEnd() As Boolean
        Get
            Return m_bAttachedToEnd
        End Get
    End Property

    Public ReadOnly Property TShapeOverDrop() As Object
        Get
            Return m_objTPartOverDrop
        End Get
    End Property

    Public ReadOnly Property IZElementOverDrop() As IZElement
        Get
            Return m_cIZElmOverDrop
        End Get
    End Property

    Public ReadOnly Property CompUniqueID() As Long
        Get
            Return m_lSelectedCompID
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

    Public ReadOnly Property VecNormal() As ICVector4d
        Get
            Return m_cVecNormal
        End Get
    End Property

    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property


    ''' <summary>
    ''' Entry point for the drop. It resolves the host application, returns quietly while any dialog
    ''' of the host process is open or the licence is refused, and otherwise passes the hook to
    ''' PlaceCustomSteel.
    ''' </summary>
    Public Sub OnDragDropCreateCustomSteel(ByVal pDragDropHook As Object)
        'VERIFY IF ADDINS AUTHORIZATION WAS APPROVED!
        Dim bLicense As Boolean
        Dim cLic As New IPROMain.IPROLic
        Dim llCode As Long = 0
        Dim llKey As Long = 0
        bLicense = False

        Dim cIronCADApp As Object
        Dim cDialogOpen As New GetICOpenWindows
        Dim iIronCadProcessID As Integer

        ' The application object may expose ZIronCADApp or ZInovateApp. Each lookup is wrapped so
        ' a missing member just leaves pCADApp Nothing and the next one is tried.
        cIronCADApp = pDragDropHook.application
        Dim pCADApp As IZBaseApp = Nothing
        Try
            pCADApp = cIronCADApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If pCADApp Is Nothing Then
                pCADApp = cIronCADApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' The process ID limits the open-dialog test to windows of this host process.
        iIronCadProcessID = pCADApp.GetProcessID
        If cDialogOpen.AreAllDialogsClosed(iIronCadProcessID) = False Then
            Exit Sub
        Else
            If cLic.IsIronCADAddinVersion Then ' this IF-THEN makes possible to hide/show in execution time the addin version of the dialog
                cLic.SilentMode = False
                ' Both Full and Trial results accept the licence; any other result leaves bLicense
                ' False.
                Select Case cLic.VerifyIronCADAddInLicense(pCADApp)
                    Case IPROMain.IPROLic.LicenseAddinType.Full
                        bLicense = True

                    Case IPROMain.IPROLic.LicenseAddinType.Trial
                        bLicense = True
                End Select
            Else
                cLic.SilentMode = False
                ' Standalone build: the licence file in the application folder is accepted only
                ' when the returned code minus llKey equals a fixed value.
                llCode = cLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", llKey)
                If (llCode - llKey) <> 15061985 Then
                    bLicense = False
                Else
                    bLicense = True
                End If
            End If

            If bLicense = False Then
                Exit Sub
            End If
        End If
        PlaceCustomSteel(pDragDropHook)
    End Sub

    ''' <summary>The drop's work behind its licence check: where the drop landed, then the dialog or the profile from saved defaults.</summary>
    Private Sub PlaceCustomSteel(ByVal pDragDropHook As Object)
        Dim cIronCADApp As Object
        Dim vButtonVal As Object

        ' New vectors on every drop, so no position, rotation or normal carries over from a
        ' previous drop.
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d
        m_cVecNormal = New ICVector4d
        m_cVecInitialPosition = New ICVector4d

        ' Right-button state, exposed through DropUsingRight.
        m_bDropRight = pDragDropHook.RightButtonDown
        m_objTPartOverDrop = Nothing
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape
        If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1).Type = EyeShapeTypes.triGroupShape Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If

        ' Sixteen elements (indexes 0 to 15) that GetFastenerParent fills with the parent's
        ' transform.
        Dim mtx(15) As Double
        m_cMtrxParent = New ICMatrix4d

        ' If either call throws, the exception is swallowed and the earlier parent choice and
        ' matrix stay in place.
        Try
            m_objShapeParent = pDragDropHook.GetFastenerParent(mtx)
            m_cMtrxParent = GetMatrix4dFromArray(mtx, pDragDropHook.Page)

        Catch ex As Exception

        End Try

        ' Face hit: these coordinates are provisional, because setPositionOnFace overwrites
        ' position, rotation and angle from the pick point and normal.
        If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace Then
            '  shape is being dragged 
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ

            setPositionOnFace(pDragDropHook, m_cMtrxParent)

        ElseIf pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Or _
                 pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeVertex Then
            ' Edge or vertex hit: the first hit point is used as it is, with no rotation.
            ' VerifyIfDroppedOnSteelComponent may then replace it when the part has no variable
            ' components.
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0.0#, 0.0#, 0.0#)
            m_dRotAngle = 0.0#
            VerifyIfDroppedOnSteelComponent(pDragDropHook)
        Else
            ' Any other hit, such as empty space, keeps the first hit point and leaves
            ' m_objTPartOverDrop Nothing.
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0.0#, 0.0#, 0.0#)
            m_dRotAngle = 0.0#
        End If

        ' DropBehavior 0 always opens the dialog, and 1 opens it only when no part was hit. Any
        ' other value builds from defaults, so value 1 on a steel part goes straight to
        ' CreateComponentUsingDefaultSettings.
        vButtonVal = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "0"))
        If vButtonVal = 0 Or (vButtonVal = 1 And m_objTPartOverDrop Is Nothing) Then
            Dim cDropCustomSteels As New dlgCustomSteels
            cIronCADApp = pDragDropHook.application
            Dim dImpHWND As Integer = cIronCADApp.hwnd

            ' The host's window handle is wrapped so the dialog is owned by the host window.
            ' Placement = Me gives the dialog the computed placement fields.
            Dim cwin32 As New Win32HWNDWrapper(dImpHWND)
            cDropCustomSteels.ICPage = pDragDropHook.Page
            cDropCustomSteels.OnEdit = False
            cDropCustomSteels.Placement = Me
            cDropCustomSteels.Show(cwin32)
        Else
            CreateComponentUsingDefaultSettings()
        End If

    End Sub

    ''' <summary>
    ''' mtx holds 16 values in row order. Row 3 (elements 12 to 14) is the translation and is
    ''' converted from millimetres to page units; every other element is copied unchanged. For
    ''' example, mtx(13) becomes m(3,1) after conversion.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim m(3, 3) As Double
        Dim cUpUtil As ICAOCommon.UnitUtils
        Dim mtxIC As New ICMatrix4d

        cUpUtil = New ICAOCommon.UnitUtils
        cUpUtil.Page = objPage

        m(0, 0) = mtx(0)
        m(0, 1) = mtx(1)
        m(0, 2) = mtx(2)
        m(0, 3) = mtx(3)
        m(1, 0) = mtx(4)
        m(1, 1) = mtx(5)
        m(1, 2) = mtx(6)
        m(1, 3) = mtx(7)
        m(2, 0) = mtx(8)
        m(2, 1) = mtx(9)
        m(2, 2) = mtx(10)
        m(2, 3) = mtx(11)
        ' Only the translation row is converted; the rotation terms and m(3,3) carry no length
        ' unit.
        m(3, 0) = cUpUtil.ConvertUnits(Nothing, mtx(12), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        m(3, 1) = cUpUtil.ConvertUnits(Nothing, mtx(13), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        m(3, 2) = cUpUtil.ConvertUnits(Nothing, mtx(14), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        m(3, 3) = mtx(15)

        mtxIC.SetMatrix(m)
        Return mtxIC
    End Function

    ''' <summary>
    ''' Face drop: builds a matrix from the origin with +Z and the pick point with the face normal,
    ''' combines it with the parent matrix, and stores its translation and axis/angle as the
    ''' placement.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object, ByVal mtxIC As ICMatrix4d)
        Dim ptxUp As Double
        Dim ptyUp As Double
        Dim ptzUp As Double
        Dim cPtInitialFace As ICVector4d
        Dim nxUp As Double
        Dim nyUp As Double
        Dim nzUp As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim xaxis As Double
        Dim yaxis As Double
        Dim zaxis As Double
        Dim angle As Double
        Dim cVecNormal As ICVector4d
        Dim cVecNormalUp As ICVector4d
        Dim m As ICMatrix4d
        Dim pt As ICVector4d

        cPtInitialFace = New ICVector4d

        ptxUp = hook.HitElement.PickPointX
        ptyUp = hook.HitElement.PickPointY
        ptzUp = hook.HitElement.PickPointZ
        cPtInitialFace.SetPosition(ptxUp, ptyUp, ptzUp)
        ' The normal is read at the last level of the shape path, the same index
        ' VerifyIfDroppedOnSteelComponent uses.
        nxUp = hook.HitNormalX(hook.ShapePath.Count)
        nyUp = hook.HitNormalY(hook.ShapePath.Count)
        nzUp = hook.HitNormalZ(hook.ShapePath.Count)

        cVecNormal = New ICVector4d
        cVecNormal.SetPosition(nxUp, nyUp, nzUp)
        ' Unit length is needed for the rotation, so for example (0,0,2) becomes (0,0,1).
        cVecNormal.Normalize()
        m_cVecNormal.SetPosition(cVecNormal.X, cVecNormal.Y, cVecNormal.Z)
        cVecNormalUp = New ICVector4d
        cVecNormalUp.SetPosition(0.0#, 0.0#, 1.0#)

        pt = New ICVector4d
        pt.SetPosition(0.0#, 0.0#, 0.0#)
        m = New ICMatrix4d
        m.SetRotationFromPtAndVecToPtAndVec(pt, cVecNormalUp, cPtInitialFace, cVecNormal)
        ' Combining with the parent matrix expresses the result in the frame the new part is
        ' created in.
        m.MultiplySelfByMatrix(mtxIC)

        m.GetTranslation(x, y, z)
        m.GetAxisAndAngle(xaxis, yaxis, zaxis, angle)
        ' When the combined matrix comes out equal to the parent matrix, the position is taken by
        ' transforming the pick point through the parent matrix instead. Axis and angle still come
        ' from m.
        If mtxIC.IsMatrixEqual(m) Then
            pt = mtxIC.MultiplyByPoint(cPtInitialFace)
            pt.GetPosition(x, y, z)
        End If

        ' The initial position is kept apart from m_cVecPosition, which
        ' VerifyIfDroppedOnSteelComponent may overwrite.
        m_cVecInitialPosition.SetPosition(x, y, z)
        m_cVecPosition.SetPosition(x, y, z)
        m_cVecRotation.SetPosition(xaxis, yaxis, zaxis)
        m_dRotAngle = angle
        VerifyIfDroppedOnSteelComponent(hook)
    End Sub

    ''' <summary>
    ''' Builds a matrix from a local translation and axis/angle, then multiplies in the
    ''' sizebox-to-parent transform of each ancestor up to and including the first shape whose
    ''' SystemID is 0. The ByRef arguments are overwritten with the result's translation and
    ''' axis/angle.
    ''' </summary>
    Private Function TransformLocalPosToGlobal(ByVal objShape As Object, ByRef dx As Double, ByRef dy As Double, _
                                                            ByRef dz As Double, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, _
                                                            ByRef drangle As Double) As ICMatrix4d

        Dim cVec As ICVector4d
        Dim cSceneUtils As New SceneUtils
        Dim objParent As Object
        Dim cICTempMtx As ICMatrix4d
        Dim cPartMtx As New ICMatrix4d
        Dim cICTempShape As ICShape

        cVec = New ICVector4d
        cVec.X = drx
        cVec.Y = dry
        cVec.Z = drz
        cPartMtx.SetRotationAboutArbitraryAxis(cVec, drangle, True)
        cPartMtx.SetTranslation(dx, dy, dz, False)
        cICTempShape = New ICShape
        cICTempShape.Shape = objShape
        objParent = objShape
        ' The start shape's own transform is applied only when its SystemID is already 0;
        ' otherwise the loop steps to its parent before reading any transform.
        Do
            If objParent.SystemID <> 0 Then
                objParent = cSceneUtils.GetShapeParent(objParent)
                cICTempShape.Shape = objParent
            End If
            cICTempMtx = cICTempShape.SizeboxToParentTransform
            cPartMtx.MultiplySelfByMatrix(cICTempMtx)
        Loop While objParent.SystemID <> 0

        cPartMtx.GetTranslation(dx, dy, dz)
        cPartMtx.GetAxisAndAngle(drx, dry, drz, drangle)

        Return cPartMtx
    End Function

    ''' <summary>
    ''' Width of the shape's first sizebox; together with GetSizeBoxL it sets the acceptance radius.
    ''' </summary>
    Private Function GetSizeBoxW(ByVal objIShape As Object) As Double
        Dim cICTempShape As Object

        cICTempShape = objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        Return CDbl(cICTempShape.Variable(EyeSizeboxComponentVariables.triWidth).Value)
    End Function

    Private Function GetSizeBoxL(ByVal objIShape As Object) As Double
        Dim cICTempShape As Object

        cICTempShape = objIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        Return CDbl(cICTempShape.Variable(EyeSizeboxComponentVariables.triLength).Value)

    End Function


    ''' <summary>
    ''' Records the hit part, then branches. A steel part with variable components gets attach flags
    ''' and a connector index. A part without variable components gets its position re-aligned to
    ''' the hit face. A part with variables that fails isAnIronPROSteel leaves only
    ''' m_objTPartOverDrop set.
    ''' </summary>
    Private Sub VerifyIfDroppedOnSteelComponent(ByVal hook As Object)

        Dim dDistStart As Double
        Dim dDistEnd As Double
        Dim dSizeBoxLen As Double
        Dim dAcceptableDist As Double
        Dim cVecPt As ICVector4d
        Dim pxs, pys, pzs, dVarSBVAL As Double
        Dim dHostX As Double
        Dim dHostY As Double
        Dim dHostZ As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim xaxis As Double
        Dim yaxis As Double
        Dim zaxis As Double
        Dim angle As Double
        Dim nxUp As Double
        Dim nyUp As Double
        Dim nzUp As Double

        Dim cVecNormal As ICVector4d
        Dim cVecNormalUp As ICVector4d
        Dim cMtxNormal As ICMatrix4d
        Dim cPtOrigin As ICVector4d
        Dim objHitElement As Object


        cVecPt = New ICVector4d
        pxs = hook.HitElement.PickPointX
        pys = hook.HitElement.PickPointY
        pzs = hook.HitElement.PickPointZ
        cVecPt.SetPosition(pxs, pys, pzs)

        ' The part from part(True) is kept for later steps even when neither branch below changes
        ' anything else.
        m_objTPartOverDrop = hook.HitElement.part(True)
        '***************************************************************************
        '   find first hosting shape
        '***************************************************************************
        If hook.HitElement.part(False).Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            If isAnIronPROSteel(hook.HitElement.part(False)) Then
                '***************************************************************************
                '   find the Sizebox used to parametrize this steel
                '***************************************************************************
                Dim iHostsCount As Integer
                Dim objHost As Object
                Dim objSizeBox As Object

                iHostsCount = 1
                objHost = Nothing
                ' Scans history shapes from index 1 up. The first unsuppressed extrude whose
                ' sizebox height exceeds 1 becomes the host, and dVarSBVAL keeps that height. With
                ' shapes [suppressed extrude, extrude of height 0.5, extrude of height 200], the
                ' third one is chosen. Running out of shapes returns with no attach data.
                Do While (True)

                    '******************************************************************************
                    '   accept to handle as Steel fastener HOSTED to SIZEBOX
                    '******************************************************************************
                    If (m_objTPartOverDrop.instanceshape.components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.count >= iHostsCount) Then
                        objHost = m_objTPartOverDrop.instanceshape.components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(iHostsCount)
                        If objHost.suppressed = False And objHost.type = EyeShapeTypes.triExtrudeShape Then
                            'found hosting shape !!!
                            objSizeBox = objHost.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                            dVarSBVAL = objSizeBox.Variable(EyeSizeboxComponentVariables.triHeight).Value
                            If dVarSBVAL > 1 Then Exit Do
                        End If
                        iHostsCount += 1
                    Else
                        '******************************************************************************
                        '   No Hosting shape found.
                        '******************************************************************************
                        Exit Sub
                    End If
                    '******************************************************************************
                Loop
                If objHost Is Nothing Then
                    '******************************************************************************
                    '   No Hosting shape found.
                    '******************************************************************************
                    Exit Sub
                End If
                ' The acceptance radius is twice the larger of width and length; width 50 and
                ' length 80 give 160.
                dDistStart = GetSizeBoxW(objHost) * 2
                dDistEnd = GetSizeBoxL(objHost) * 2
                If dDistStart > dDistEnd Then
                    dAcceptableDist = dDistStart
                Else
                    dAcceptableDist = dDistEnd
                End If
                ' The host start is its position, and the end is that position with the sizebox
                ' height added to Z only.
                GetShapePosition(objHost, dHostX, dHostY, dHostZ)
                dDistStart = Utils.CalcPointDistance(dHostX, dHostY, dHostZ, pxs, pys, pzs)
                dDistEnd = Utils.CalcPointDistance(dHostX, dHostY, dHostZ + dVarSBVAL, pxs, pys, pzs)

                m_iIdxOverDropAttachPoint = -1
                m_iIdxLandingAttachPoint = -1

                ' Only the nearer end is tested, and a tie goes to the end. With start 30 and end
                ' 170 away and radius 160, the start is attached.
                If dDistStart < dDistEnd Then
                    If dDistStart <= dAcceptableDist Then
                        m_bAttachedToStart = True
                        m_bAttachedToEnd = False
                    End If
                Else
                    If dDistEnd <= dAcceptableDist Then
                        m_bAttachedToEnd = True
                        m_bAttachedToStart = False
                    End If
                End If
                If m_bAttachedToStart = True Or m_bAttachedToEnd = True Then
                    ' find closest connector
                    m_cIZElmOverDrop = XformShapeToIZElement(m_objTPartOverDrop.instanceshape)
                    Dim cIZMasterConnMgr As IZConnectorMgr
                    cIZMasterConnMgr = m_cIZElmOverDrop
                    If (cIZMasterConnMgr.GetConnectorsCount > 0) Then
                        Dim dMinDistance As Double
                        Dim i As Integer
                        Dim dCurrDist As Double
                        Dim cVecConn As ICVector4d


                        ' The minimum search starts from a very large distance, and connectors
                        ' whose position is Nothing are skipped. Once connectors are searched, the
                        ' landing index is 0.
                        dMinDistance = 1.0E+18
                        m_iIdxOverDropAttachPoint = -1
                        m_iIdxLandingAttachPoint = 0
                        For i = 0 To cIZMasterConnMgr.GetConnectorsCount - 1
                            cVecConn = GetConnectorPositionByIndex(cIZMasterConnMgr, i)
                            If Not cVecConn Is Nothing Then
                                ' Straight-line distance between the connector position and the
                                ' pick point.
                                dCurrDist = System.Math.Sqrt(System.Math.Pow(cVecConn.X - cVecPt.X, 2) + System.Math.Pow(cVecConn.Y - cVecPt.Y, 2) + System.Math.Pow(cVecConn.Z - cVecPt.Z, 2))
                                If dCurrDist < dMinDistance Then
                                    m_iIdxOverDropAttachPoint = i
                                    dMinDistance = dCurrDist
                                End If
                            End If
                        Next

                        ' The closest connector is still dropped when it lies beyond the same
                        ' radius; with radius 160 and closest 200, the index stays -1.
                        If dMinDistance > dAcceptableDist Then
                            m_iIdxOverDropAttachPoint = -1
                        End If
                    End If
                End If
            End If
        Else
            '***************************************************************************
            '   this shape will follow the metal sheet where it will be dropped on.
            '***************************************************************************
            Dim ptxUp As Double
            Dim ptyUp As Double
            Dim ptzUp As Double

            ' Part without variables: position and rotation are rebuilt as in setPositionOnFace,
            ' from the pick point and the last-level normal combined with m_cMtrxParent. On an
            ' edge or vertex drop this replaces the raw hit point. m_cVecNormal and
            ' m_cVecInitialPosition are not touched here.
            objHitElement = hook.HitElement
            ptxUp = hook.HitElement.PickPointX
            ptyUp = hook.HitElement.PickPointY
            ptzUp = hook.HitElement.PickPointZ
            cVecPt.SetPosition(ptxUp, ptyUp, ptzUp)
            nxUp = hook.HitNormalX(hook.ShapePath.Count)
            nyUp = hook.HitNormalY(hook.ShapePath.Count)
            nzUp = hook.HitNormalZ(hook.ShapePath.Count)

            cVecNormal = New ICVector4d
            cVecNormal.SetPosition(nxUp, nyUp, nzUp)
            cVecNormal.Normalize()
            cVecNormalUp = New ICVector4d
            cVecNormalUp.SetPosition(0.0#, 0.0#, 1.0#)

            cPtOrigin = New ICVector4d
            cPtOrigin.SetPosition(0.0#, 0.0#, 0.0#)
            cMtxNormal = New ICMatrix4d
            cMtxNormal.SetRotationFromPtAndVecToPtAndVec(cPtOrigin, cVecNormalUp, cVecPt, cVecNormal)
            cMtxNormal.MultiplySelfByMatrix(m_cMtrxParent)
            cMtxNormal.GetTranslation(x, y, z)
            cMtxNormal.GetAxisAndAngle(xaxis, yaxis, zaxis, angle)
            Dim cPt As New ICVector4d
            ' Same fallback as in setPositionOnFace: an unchanged parent matrix means the pick
            ' point is transformed directly.
            If m_cMtrxParent.IsMatrixEqual(cMtxNormal) Then
                cPt = m_cMtrxParent.MultiplyByPoint(cVecPt)
                cPt.GetPosition(x, y, z)
            End If

            m_cVecPosition.SetPosition(x, y, z)
            m_cVecRotation.SetPosition(xaxis, yaxis, zaxis)
            m_dRotAngle = angle
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the connector has no transform or when any call throws. The translation
    ''' is converted from millimetres to page units.
    ''' </summary>
    Private Function GetConnectorPositionByIndex(ByVal cIZMasterConnMgr As interop.ICApiIronCAD.IZConnectorMgr, _
         ByVal iIndex As Int32) As ICVector4d

        Dim cIZTmpMtx As interop.ICApiIronCAD.IZMathMatrix
        Dim cVec As ICVector4d = Nothing
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim vecLoc As ICVector4d
        Try
            If iIndex <= cIZMasterConnMgr.GetConnectorsCount Then
                cIZTmpMtx = cIZMasterConnMgr.GetConnectorTransformByIndex(iIndex)
                If Not cIZTmpMtx Is Nothing Then
                    ' Only the connector's translation is used; its rotation is ignored.
                    cIZTmpMtx.GetTranslation(x, y, z)
                    Dim cUtils As New UnitUtils
                    cUtils.Page = m_objPage
                    x = cUtils.ConvertUnits(Nothing, x, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    y = cUtils.ConvertUnits(Nothing, y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    z = cUtils.ConvertUnits(Nothing, z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

                    vecLoc = New ICVector4d
                    vecLoc.SetPosition(x, y, z)
                    cVec = vecLoc
                End If
            End If

        Catch ex As Exception

        End Try
        Return cVec
    End Function

    ''' <summary>
    ''' When a part was hit and its wrapper has a ShapePart, that part's existing settings are kept
    ''' and only the tapers are adjusted for the attach end. Otherwise every setting comes from
    ''' saved defaults. updateComponent then creates the result.
    ''' </summary>
    Private Sub CreateComponentUsingDefaultSettings()
        Dim cCompToEdit As SelreZo
        Dim sActiveISName As String
        Dim dStartTaper As Double
        Dim lStartOrient As Integer

        If Not m_objTPartOverDrop Is Nothing Then
            cCompToEdit = New SelreZo(m_objTPartOverDrop.instanceshape)
            If Not cCompToEdit.ShapePart Is Nothing Then

                sActiveISName = cCompToEdit.ActiveIShapeName
                ' Attached at the start: connector 0 keeps both tapers, and any other index,
                ' including -1, clears them.
                If m_bAttachedToStart Then
                    If m_iIdxOverDropAttachPoint = 0 Then
                        ' do nothing, it is ok  
                    Else
                        cCompToEdit.StartTaperAngle = 0
                        cCompToEdit.EndTaperAngle = 0
                    End If
                End If
                If m_bAttachedToEnd Then
                    ' Attached at the end on connector 1: the tapers swap, and the end's
                    ' orientation is mirrored onto the new start. Start 30° LEFT with end 45°
                    ' RIGHT becomes start 45° LEFT with end 30° LEFT, because the old start
                    ' orientation moves to the end unmirrored.
                    If m_iIdxOverDropAttachPoint = 1 Then
                        dStartTaper = cCompToEdit.StartTaperAngle
                        lStartOrient = cCompToEdit.StartTaperOrientation
                        cCompToEdit.StartTaperAngle = cCompToEdit.EndTaperAngle
                        If cCompToEdit.EndTaperOrientation = EyeCustomShapeTaperOrientation.eCUSTOMSHAPETAPER_LEFT Then
                            cCompToEdit.StartTaperOrientation = EyeCustomShapeTaperOrientation.eCUSTOMSHAPETAPER_RIGHT

                        ElseIf cCompToEdit.EndTaperOrientation = EyeCustomShapeTaperOrientation.eCUSTOMSHAPETAPER_RIGHT Then
                            cCompToEdit.StartTaperOrientation = EyeCustomShapeTaperOrientation.eCUSTOMSHAPETAPER_LEFT
                        Else
                            cCompToEdit.StartTaperOrientation = cCompToEdit.EndTaperOrientation
                        End If
                        cCompToEdit.EndTaperAngle = dStartTaper
                        cCompToEdit.EndTaperOrientation = lStartOrient
                    Else
                        cCompToEdit.StartTaperAngle = 0
                        cCompToEdit.EndTaperAngle = 0

                    End If
                End If
                ' Attached at neither end: both tapers are cleared.
                If m_bAttachedToStart = False And m_bAttachedToEnd = False Then
                    cCompToEdit.StartTaperAngle = 0
                    cCompToEdit.EndTaperAngle = 0
                End If

            Else
                getSettings(cCompToEdit)
            End If
        Else

            cCompToEdit = New SelreZo
            getSettings(cCompToEdit)

        End If


        updateComponent(cCompToEdit)
        cCompToEdit = Nothing

    End Sub

    ''' <summary>
    ''' Creates the shape under m_objShapeParent. Only the IShape whose name matches
    ''' ActiveIShapeName, ignoring case, is left unsuppressed. The new shape is then positioned and
    ''' the page refreshed once.
    ''' </summary>
    Private Sub updateComponent(ByVal cCompToEdit As SelreZo)
        Dim newShape As Object
        Dim shape As Object
        Dim k As Integer

        newShape = cCompToEdit.Create(m_objShapeParent)

        If Not newShape Is Nothing Then
            If Not cCompToEdit.ActiveIShapeName Is Nothing Then
                If cCompToEdit.ActiveIShapeName <> "" Then
                    For k = 0 To cCompToEdit.ISHapeList.Count - 1
                        shape = cCompToEdit.ISHapeList.Item(k)
                        If shape.name.ToString.ToLower = cCompToEdit.ActiveIShapeName.ToLower Then
                            shape.suppressed = False
                        Else
                            shape.suppressed = True
                        End If
                    Next
                End If
            End If
            If Not m_objTPartOverDrop Is Nothing Then
                ' setConnectorPosition receives this object. When it returns False, the stored
                ' position and rotation are applied as for a free drop.
                If SetConnector.setConnectorPosition(m_objTPartOverDrop.instanceshape, newShape, Me) = True Then
                    'Do nothing coz the position has been set to connector 

                Else
                    SetShapePosition(newShape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                    SetShapeRotation(newShape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
                End If
            Else
                SetShapePosition(newShape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                SetShapeRotation(newShape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
            End If
            newShape.page.update()
        End If

    End Sub

    ''' <summary>
    ''' Fills a component from the add-in's saved Steels settings. An exception at any step stops
    ''' there and leaves later properties as they were.
    ''' </summary>
    Private Sub getSettings(ByVal cCompToEdit As SelreZo)

        Dim sPath As String
        Dim matfName As String
        Dim lenTemp As Double
        Dim decTemp As Integer

        Try

            cCompToEdit.ProfilGroup = GetSetting("IronPROXT-CustomSteels", "Steels", "Group", "")
            cCompToEdit.ProfilModelName = GetSetting("IronPROXT-CustomSteels", "Steels", "Element", "")
            ' AddToBOM defaults to 1, while the other flags default to 0.
            cCompToEdit.AddPrefixTOPartNumber = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", "0"))
            cCompToEdit.AddToBOM = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", "1"))
            cCompToEdit.PartNumberAuto = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "PNMode", "0"))
            cCompToEdit.PrefixPartNumber = GetSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", "")

            ' Length defaults to 100. A Decimals value of 7 keeps the length unrounded and leaves
            ' NumOfDecimalInLen unset. Any other value rounds, so 123.456 with 2 decimals becomes
            ' 123.46. A non-numeric Decimals value throws into the Catch.
            lenTemp = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "Length", "100"))
            decTemp = GetSetting("IronPROXT-CustomSteels", "Steels", "Decimals", "0")
            If decTemp = 7 Then
                decTemp = -1
                cCompToEdit.Length = lenTemp
            Else
                cCompToEdit.NumOfDecimalInLen = decTemp
                cCompToEdit.Length = Math.Round(lenTemp, decTemp)
            End If

            ' A taper is read only when its On flag is nonzero, with angle 45 and orientation 0 as
            ' defaults; otherwise angle and orientation are both 0.
            If Val(GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", "0")) <> 0 Then
                cCompToEdit.StartTaperAngle = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
                cCompToEdit.StartTaperOrientation = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", "0"))
            Else
                cCompToEdit.StartTaperOrientation = 0
                cCompToEdit.StartTaperAngle = 0

            End If

            If Val(GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", "0")) <> 0 Then
                cCompToEdit.EndTaperAngle = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")
                cCompToEdit.EndTaperOrientation = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", "0"))
            Else
                cCompToEdit.EndTaperOrientation = 0
                cCompToEdit.EndTaperAngle = 0

            End If

            cCompToEdit.CreateConnectors = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", "0"))
            cCompToEdit.PartNameUsingDescr = GetSetting("IronPROXT-CustomSteels", "Steels", "PartNameUsingDescr", "0")
            ' A trailing backslash makes the folder join cleanly with the file name. Density is
            ' then looked up in CustomProfiles.dat for the chosen material.
            sPath = GetMaterialFolder()
            If Not sPath.EndsWith("\") Then
                sPath = sPath + "\"
            End If
            cCompToEdit.Material = GetSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", "")
            cCompToEdit.FileMaterial = "CustomProfiles.dat"
            matfName = sPath & "CustomProfiles.dat"
            cCompToEdit.Density = GetMaterialDensity(matfName, cCompToEdit.Material)

        Catch ex As Exception

        End Try

    End Sub

End Class
