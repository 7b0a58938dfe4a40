' Handles drops, double-clicks and catalogue-entry creation for library parts in the host scene,
' and inserts, replaces and connects the resulting elements. Each public entry point first
' resolves the host application object, returns early unless the host's open-dialog check succeeds
' and a licence check passes, then hands over to a private routine. That routine records the page,
' parent shape, position, rotation and over-drop connector in fields and opens dlgInsert with a
' reference back to this instance. The dialog then calls InsertElement, ReplaceElement and the
' attachment methods, which all read those fields. Per-shape data (library path, temp-shape flag,
' attachment ids) lives in the shape's first variable component, in fixed name and number slots.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports ICAOCommon.UnitUtils
Imports interop.ICApiIronCAD

<ProgId("IPROInsert.IPROInsert")> _
<ClassInterface(ClassInterfaceType.None)> _
<Guid("BEE030EB-1C35-4778-831C-62D5E864DAD4")> _
Public Class IPROInsert

#Region "Variables Definition"

    ''' <summary>
    ''' Host API root, resolved again by every public entry point before anything else runs;
    ''' InsertElement, ReplaceElement, CatalogMgr access and element lookup by id all go through it.
    ''' </summary>
    Private m_cIZBase As IZBaseApp
    ''' <summary>
    ''' Copied from the hook's RightButtonDown on each insert drop.
    ''' </summary>
    Private m_bDropRight As Boolean
    ''' <summary>
    ''' Rotation angle that goes with the axis in m_cVecRotation; zero for edge, vertex and
    ''' empty-space drops, taken from the face frame or from the existing shape otherwise.
    ''' </summary>
    Private m_dRotAngle As Double

    ''' <summary>
    ''' Page of the current drop or double-click; shapes are created on it, it supplies page units
    ''' for conversions, and it is updated after inserts.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Element created by the last insert, or the element under edit; it is the slave side in every
    ''' connector call.
    ''' </summary>
    Private m_cIZElement As IZElement
    ''' <summary>
    ''' Library file for the dialog: filled by IsTempShape, CreateCatalogEntry or the shape's name
    ''' variable, and replaced by the element's external link path when one exists.
    ''' </summary>
    Private m_strFileName As String
    ''' <summary>
    ''' Set to True once a non-empty external link path is found; nothing here sets it back to
    ''' False.
    ''' </summary>
    Private m_bIsLinked As Boolean
    ''' <summary>
    ''' Element that was hit by the drop (the master side of a connection); Nothing when no part was
    ''' hit or its id could not be resolved.
    ''' </summary>
    Private m_cIZElementOverDrop As IZElement
    ''' <summary>
    ''' Connector index on m_cIZElementOverDrop; -1 means no master connector was found.
    ''' </summary>
    Private m_iIdxOverDropAttachPoint As Integer
    ''' <summary>
    ''' Connector index on the inserted element; -1 means not chosen yet, in which case
    ''' InsertElement picks one with GetClosedAttachment.
    ''' </summary>
    Private m_iIdxSlaveAttachPoint As Integer
    ''' <summary>
    ''' Shape that new elements are placed under; a systemid of 0 sends InsertElement to a top-level
    ''' scene import, anything else to AddChildFromExternalFile on it.
    ''' </summary>
    Private m_objShapeParent As Object

    ''' <summary>
    ''' Insert position in page units; it is also the reference point for both nearest-connector
    ''' searches.
    ''' </summary>
    Private m_cVecPosition As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Rotation axis passed to SetShapeRotation together with m_dRotAngle.
    ''' </summary>
    Private m_cVecRotation As ICAOCommon.ICVector4d
    Private m_cVecNormal As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Face-drop position kept apart from m_cVecPosition, which the dialog path can change later.
    ''' </summary>
    Private m_cVecInitialPosition As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Parent transform from GetFastenerParent, or identity when that call fails; setPositionOnFace
    ''' combines it with the face frame.
    ''' </summary>
    Private m_cMtrxParent As ICAOCommon.ICMatrix4d
    ''' <summary>
    ''' Same value as the Guid attribute above; written onto every inserted and temporary shape as
    ''' its behaviour.
    ''' </summary>
    Private Const CLASS_ID As String = "{BEE030EB-1C35-4778-831C-62D5E864DAD4}"

#End Region

#Region "Public Properties"

    Public ReadOnly Property IZBase() As IZBaseApp
        Get
            Return m_cIZBase
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public ReadOnly Property IZElement() As IZElement
        Get
            Return m_cIZElement
        End Get
    End Property

    Public ReadOnly Property IsLinked() As Boolean
        Get
            Return m_bIsLinked
        End Get
    End Property

#End Region

#Region "Public Insert Functions"

    ''' <summary>
    ''' Entry point for a drop that should create a catalogue entry; all checks must pass before the
    ''' dialog opens in catalogue mode.
    ''' </summary>
    Public Sub OnDragDropCreateCatalogEntry(ByVal pDragDropHook As Object)

        Dim bLicensed As Boolean = False
        Dim cIPROLic As New IPROMain.IPROLic
        Dim objApp As Object
        Dim cGetIcDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        Dim lActivationKey As Long = 0
        Dim lLicenseKey As Long = 0
        Dim iProcessID As Integer

        Dim bLicensedIC17 As IPROMain.IPROLic.LicenseAddinType

        ' Each late-bound lookup sits in its own Try so a host that lacks ZIronCADApp still gets
        ' the ZInovateApp attempt.
        objApp = pDragDropHook.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objApp.ZIronCADApp
        Catch objE As Exception
        End Try

        Try
            If m_cIZBase Is Nothing Then m_cIZBase = objApp.ZInovateApp
        Catch objE As Exception
        End Try

        ' If both lookups failed, m_cIZBase is Nothing here and this call throws out of the
        ' method.
        iProcessID = m_cIZBase.GetProcessID
        cGetIcDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Returns without doing anything while the host process reports open dialogs.
        If cGetIcDialogs.AreAllDialogsClosed(iProcessID) = False Then Exit Sub

        ' Add-in builds accept a Network or Full licence type; any other result leaves bLicensed
        ' False.
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            bLicensedIC17 = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
            Select Case bLicensedIC17
                Case IPROMain.IPROLic.LicenseAddinType.Network
                    bLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIPROLic.SilentMode = False
            ' File-based check: the licence counts as valid only when the returned activation key
            ' minus the out value lLicenseKey equals the fixed constant on the next line.
            lActivationKey = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicenseKey)
            If lActivationKey - lLicenseKey <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If
        If bLicensed = False Then Exit Sub
        ShowCatalogEntryDialog(pDragDropHook)

    End Sub

    ''' <summary>The catalogue-entry drop behind its licence check: the dialog in catalogue mode.</summary>
    Private Sub ShowCatalogEntryDialog(ByVal pDragDropHook As Object)

        Dim objApp As Object

        ' m_objPage is stored here because CreateCatalogEntry later builds its temporary shape on
        ' this page.
        Dim dlgInsert As New dlgInsert
        objApp = pDragDropHook.application
        m_objPage = pDragDropHook.Page

        Dim lhWnd As Integer = objApp.hwnd
        Dim lhCurrentWindow As New Win32HWNDWrapper(lhWnd)

        dlgInsert.OnEdit = False
        ' Catalogue mode: no LibraryFileName is passed, so the dialog is expected to call
        ' CreateCatalogEntry with a file.
        dlgInsert.OpenToCreateCatalogEntry = True
        dlgInsert.IPROInsert = Me
        dlgInsert.Show(lhCurrentWindow)

    End Sub

    ''' <summary>
    ''' Same host lookup, dialog and licence checks as OnDragDropCreateCatalogEntry, then the insert
    ''' flow; DropHook also reaches this method after removing a dropped temporary shape.
    ''' </summary>
    Public Sub OnDragDropInsertElement(ByVal pDragDropHook As Object)

        Dim bLicensed As Boolean = False
        Dim cIPROLic As New IPROMain.IPROLic
        Dim objApp As Object
        Dim cGetIcDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        Dim lActivationKey As Long = 0
        Dim lLicenseKey As Long = 0
        Dim iProcessID As Integer

        Dim bLicensedIC17 As IPROMain.IPROLic.LicenseAddinType

        objApp = pDragDropHook.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objApp.ZIronCADApp
        Catch objE As Exception
        End Try

        Try
            If m_cIZBase Is Nothing Then m_cIZBase = objApp.ZInovateApp
        Catch objE As Exception
        End Try

        iProcessID = m_cIZBase.GetProcessID
        cGetIcDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        If cGetIcDialogs.AreAllDialogsClosed(iProcessID) = False Then Exit Sub

        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            bLicensedIC17 = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
            Select Case bLicensedIC17
                Case IPROMain.IPROLic.LicenseAddinType.Network
                    bLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lActivationKey = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicenseKey)
            If lActivationKey - lLicenseKey <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If
        If bLicensed = False Then Exit Sub
        InsertAtDrop(pDragDropHook)

    End Sub

    ''' <summary>The insert drop behind its licence check: parent, position, master connector, then the dialog.</summary>
    Private Sub InsertAtDrop(ByVal pDragDropHook As Object)

        Dim objApp As Object

        ' Vectors are recreated on every drop so nothing carries over from an earlier insert or
        ' edit.
        m_cVecPosition = New ICAOCommon.ICVector4d
        m_cVecRotation = New ICAOCommon.ICVector4d
        m_cVecNormal = New ICAOCommon.ICVector4d
        m_cVecInitialPosition = New ICAOCommon.ICVector4d

        m_bDropRight = pDragDropHook.RightButtonDown
        m_objPage = pDragDropHook.Page

        ' Default parent is the page's top shape; a selected group shape (first selected item
        ' only) takes its place.
        m_objShapeParent = pDragDropHook.Page.shape
        If pDragDropHook.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
            If pDragDropHook.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1).Type = DordaTra.EyeShapeTypes.triGroupShape Then
                m_objShapeParent = pDragDropHook.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
            End If
        End If


        ' Row-major identity in 16 values; GetFastenerParent fills it on success, and on failure
        ' it stays identity, so m_cMtrxParent is then the identity.
        Dim arMtrx() As Double = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
        m_cMtrxParent = New ICAOCommon.ICMatrix4d
        Try
            ' When this call succeeds, it overrides the parent chosen above and fills arMtrx. When
            ' it throws, the earlier parent stays and arMtrx keeps its identity values.
            m_objShapeParent = pDragDropHook.GetFastenerParent(arMtrx)
        Catch objE As Exception
        End Try

        ' Entries 12 to 14 are the translation row; GetMatrix4dFromArray converts them from
        ' millimetres to page units.
        m_cMtrxParent = GetMatrix4dFromArray(arMtrx, pDragDropHook.Page)

        ' Face hits get a full position and rotation from the face normal; edge, vertex and all
        ' other hits take the first hit point with no rotation.
        If pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeFace Then
            m_cVecPosition.X = pDragDropHook.HitElement.PointX
            m_cVecPosition.Y = pDragDropHook.HitElement.PointY
            m_cVecPosition.Z = pDragDropHook.HitElement.PickPointZ
            ' setPositionOnFace overwrites the position set just above with the value derived from
            ' the face frame and parent matrix.
            setPositionOnFace(pDragDropHook, m_cMtrxParent)
        ElseIf pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeEdge Or
            pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeVertex Then
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        Else
            m_cVecPosition.X = pDragDropHook.HitPointX(1)
            m_cVecPosition.Y = pDragDropHook.HitPointY(1)
            m_cVecPosition.Z = pDragDropHook.HitPointZ(1)
            m_cVecRotation.SetPosition(0, 0, 0)
            m_dRotAngle = 0
        End If

        ' Both indexes are reset before the search, so a drop on empty space leaves no master
        ' connector and the dialog shows none.
        m_iIdxOverDropAttachPoint = -1
        m_iIdxSlaveAttachPoint = -1

        If pDragDropHook.HitElement IsNot Nothing Then
            ' The hit element's part is used for connector matching; VerifyAttachments measures
            ' its connectors against m_cVecPosition, so the position has to be set before this
            ' call.
            Dim objSrcElm As Object = pDragDropHook.HitElement.part(True)
            If objSrcElm IsNot Nothing Then
                VerifyAttachments(objSrcElm)
            End If
        End If

        Dim dlgInsert As New dlgInsert
        objApp = pDragDropHook.application

        Dim lhWnd As Integer = objApp.hwnd
        Dim lhCurrentWindow As New Win32HWNDWrapper(lhWnd)

        dlgInsert.OnEdit = False
        ' m_strFileName here comes from IsTempShape when the drop started as a catalogue temporary
        ' shape.
        dlgInsert.LibraryFileName = m_strFileName
        dlgInsert.IPROInsert = Me
        dlgInsert.Show(lhCurrentWindow)

    End Sub

    ''' <summary>
    ''' Called when a shape carrying this class id is dropped; a temporary catalogue shape is turned
    ''' into a normal insert, and any other shape is adopted in place.
    ''' </summary>
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)

        ' IsTempShape also writes the stored library path into m_strFileName, which InsertAtDrop
        ' passes on to the dialog.
        If IsTempShape(objShape, m_strFileName) Then
            Dim objSU As New ICAOCommon.SceneUtils
            objSU.DeleteShape(objShape)
            OnDragDropInsertElement(pDragDropHook)
            Exit Sub
        End If

        Dim bLicensed As Boolean = False
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lActivationKey As Long = 0
        Dim lLicenseKey As Long = 0
        Dim objApp As Object
        Dim iProcessID As Integer
        Dim cGetIcDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        Dim bLicensedIC17 As IPROMain.IPROLic.LicenseAddinType

        objApp = objShape.application
        m_cIZBase = Nothing
        Try
            m_cIZBase = objApp.ZIronCADApp
        Catch objE As Exception
        End Try

        Try
            If m_cIZBase Is Nothing Then m_cIZBase = objApp.ZInovateApp
        Catch objE As Exception
        End Try

        iProcessID = m_cIZBase.GetProcessID
        cGetIcDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Unlike the other entry points, a blocked drop also deletes the shape that was just
        ' dropped.
        If cGetIcDialogs.AreAllDialogsClosed(iProcessID) = False Then
            Dim cSU As New ICAOCommon.SceneUtils
            cSU.DeleteShape(objShape)
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            bLicensedIC17 = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
            Select Case bLicensedIC17
                Case IPROMain.IPROLic.LicenseAddinType.Network
                    bLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lActivationKey = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicenseKey)
            If lActivationKey - lLicenseKey <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If

        If bLicensed = True Then

            ' The licensed path has no dialog: the dropped shape itself becomes the element, and
            ' only its attachment data and link info are refreshed.
            m_cIZElement = Utils.XformShapeToIZElement(objShape)
            m_iIdxOverDropAttachPoint = -1
            m_iIdxSlaveAttachPoint = -1

            ' Clears stored attachment data (element 0, both indexes -1) so a shape that was not
            ' dropped onto a part keeps no old connection.
            SetAttachmentInfo(objShape, 0, -1, -1)

            If pDragDropHook.HitElement IsNot Nothing Then
                Dim objSrcElm As Object = pDragDropHook.HitElement.part(True)
                If objSrcElm IsNot Nothing Then
                    ' Only the drop point is set here, because VerifyAttachments measures
                    ' connector distances against it.
                    m_cVecPosition = New ICAOCommon.ICVector4d
                    m_cVecPosition.SetPosition(pDragDropHook.HitPointX(1), pDragDropHook.HitPointY(1), pDragDropHook.HitPointZ(1))
                    VerifyAttachments(objSrcElm)
                    ' Stores only the master connector; the slave index stays -1 because no slave
                    ' is picked on this path.
                    SetAttachmentInfo(objShape, m_cIZElementOverDrop.Id, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
                End If
            End If

            ' When the element links to an external file, that path replaces m_strFileName and the
            ' element is marked linked; failures leave both unchanged.
            Try
                If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim asmElm As IZAssembly = m_cIZElement
                    Dim strInfo As String = asmElm.GetExternallyLinkedInfo(True)
                    If strInfo <> "" Then
                        m_strFileName = strInfo
                        m_bIsLinked = True
                    End If
                Else
                    Dim prtElm As IZPart = m_cIZElement
                    Dim strInfo As String = prtElm.GetExternallyLinkedInfo(True)
                    If strInfo <> "" Then
                        m_strFileName = strInfo
                        m_bIsLinked = True
                    End If
                End If
            Catch objE As Exception

            End Try

            ' Starts a 150 ms Windows Forms timer whose handler stops it at the first tick.
            Dim objTimer As New Timer
            AddHandler objTimer.Tick, AddressOf OnTimedEvent
            objTimer.Interval = 150
            objTimer.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Turns the timer off on its first tick, so it fires only once.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        Dim objSrc As Timer = source
        objSrc.Enabled = False
    End Sub
    ''' <summary>
    ''' Double-click entry point; x and Y are not used.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim bLicensed As Boolean = False
        Dim cIPROLic As New IPROMain.IPROLic
        Dim lActivationKey As Long = 0
        Dim lLicenseKey As Long = 0

        Dim objApp As Object = objPart.application
        Dim iProcessID As Integer
        Dim cGetIcDialogs As IPROGetICOpenDialogs.GetICOpenWindows

        Dim bLicensedIC17 As IPROMain.IPROLic.LicenseAddinType

        m_cIZBase = Nothing
        Try
            m_cIZBase = objApp.ZIronCADApp
        Catch objE As Exception
        End Try

        Try
            If m_cIZBase Is Nothing Then m_cIZBase = objApp.ZInovateApp
        Catch objE As Exception
        End Try

        iProcessID = m_cIZBase.GetProcessID
        cGetIcDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        If cGetIcDialogs.AreAllDialogsClosed(iProcessID) = False Then Exit Sub

        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            bLicensedIC17 = cIPROLic.VerifyIronCADAddInLicense(m_cIZBase)
            Select Case bLicensedIC17
                Case IPROMain.IPROLic.LicenseAddinType.Network
                    bLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            ' This file-based check runs with SilentMode True, while the other entry points use
            ' False.
            cIPROLic.SilentMode = True
            lActivationKey = cIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicenseKey)
            If lActivationKey - lLicenseKey <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If
        If bLicensed = False Then Exit Sub
        EditElement(objPart)

    End Sub

    ''' <summary>The double-click behind its licence check: reads the shape back and opens the dialog in edit mode.</summary>
    Private Sub EditElement(ByVal objPart As Object)

        Dim objApp As Object

        Try
            m_cIZElement = Utils.XformShapeToIZElement(objPart)
            ' Takes the library path from the shape's name variable before any link path replaces
            ' it.
            m_strFileName = GetLibraryPathName(objPart)

            Dim iElementId As Integer = 0
            m_cIZElementOverDrop = Nothing
            ' Restores the connection saved by SetAttachmentInfo; an element id of 0 (the cleared
            ' value) leaves the over-drop element Nothing.
            GetAttachmentInfo(objPart, iElementId, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
            If iElementId > 0 Then
                Try
                    ' If the stored element can no longer be found, the error is swallowed and
                    ' m_cIZElementOverDrop stays Nothing.
                    Dim cIZSceneDoc As IZSceneDoc = m_cIZBase.ActiveDoc
                    Dim cIZSceneDocUtil As IZSceneDocUtility = cIZSceneDoc
                    m_cIZElementOverDrop = cIZSceneDocUtil.GetElementById(iElementId)
                    Debug.Print(m_cIZElementOverDrop.Name)
                Catch objE As Exception

                End Try
            End If

            Dim cSU As New ICAOCommon.SceneUtils
            ' Parent is read back from the scene so a later replace or insert lands under the same
            ' parent.
            m_objShapeParent = cSU.GetShapeParent(objPart)

            m_objPage = objPart.page
            Try
                If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim asmElm As IZAssembly = m_cIZElement
                    Dim strInfo As String = asmElm.GetExternallyLinkedInfo(True)
                    If strInfo <> "" Then
                        m_strFileName = strInfo
                        m_bIsLinked = True
                    End If
                Else
                    Dim prtElm As IZPart = m_cIZElement
                    Dim strInfo As String = prtElm.GetExternallyLinkedInfo(True)
                    If strInfo <> "" Then
                        m_strFileName = strInfo
                        m_bIsLinked = True
                    End If
                End If
            Catch objE As Exception

            End Try

            Dim dScaleX As Double, dScaleY As Double, dScaleZ As Double
            Dim dPosX As Double, dPosY As Double, dPosZ As Double

            ' Position and rotation are taken from the existing shape so that a replacement keeps
            ' its place.
            Utils.GetShapePosition(objPart, dPosX, dPosY, dPosZ)
            ' The out values named dScale* hold the rotation axis; they go into m_cVecRotation
            ' next to the angle.
            Utils.GetShapeRotation(objPart, dScaleX, dScaleY, dScaleZ, m_dRotAngle)
            m_cVecPosition = New ICAOCommon.ICVector4d
            m_cVecRotation = New ICAOCommon.ICVector4d
            m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
            m_cVecRotation.SetPosition(dScaleX, dScaleY, dScaleZ)

            Dim dlgInsert As New dlgInsert
            objApp = objPart.application

            Dim lHwnd As Integer = objApp.hwnd
            Dim lHCurrentWindow As New Win32HWNDWrapper(lHwnd)

            ' Edit mode; any failure in this method is swallowed and no dialog appears.
            dlgInsert.OnEdit = True
            dlgInsert.LibraryFileName = m_strFileName
            dlgInsert.IPROInsert = Me
            dlgInsert.Show(lHCurrentWindow)

        Catch objE As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Imports strFileName at the stored position and rotation and tags the new shape; returns the
    ''' new element, or Nothing when the file is missing or any step throws.
    ''' </summary>
    Public Function InsertElement(ByVal strFileName As String, ByVal bLinked As Boolean) As IZElement

        Dim retElement As IZElement = Nothing

        If System.IO.File.Exists(strFileName) = True Then
            Dim cIZBaseSetups As IZBaseAppSetups = m_cIZBase
            ' Host silent mode is forced on for the import and restored after the Try, so it is
            ' reset even when the import fails.
            Dim bSilentMode As Boolean = cIZBaseSetups.SilentMode
            cIZBaseSetups.SilentMode = True
            Try
                ' A parent with systemid 0 is taken as the scene root: the file is imported into
                ' the active document rather than added to an assembly.
                If m_objShapeParent.systemid = 0 Then
                    Dim pScene As IZSceneDoc = m_cIZBase.ActiveDoc
                    m_cIZElement = pScene.ImportModel(strFileName, bLinked)
                    ' Settings are applied to the instanceshape of the shape wrapper for the new
                    ' element.
                    Dim objInstance As Object = Utils.XformIZElementToTShape(m_objPage, m_cIZElement)
                    Utils.SetShapePosition(objInstance.instanceshape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                    Utils.SetShapeRotation(objInstance.instanceshape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
                    Utils.SetShapeBehavior(objInstance.instanceshape, CLASS_ID)
                    ' Writing the path also resets the stored element id and master index to 0;
                    ' the attachment block below writes them again when a connection is made.
                    SetLibraryPathName(objInstance.instanceshape, strFileName)
                    retElement = m_cIZElement

                    ' Connects only when a master connector was found and the new element has
                    ' connectors; the slave index chosen here is kept in the field for the dialog.
                    If m_cIZElementOverDrop IsNot Nothing Then
                        Debug.Print(m_cIZElementOverDrop.Name)
                        If m_iIdxOverDropAttachPoint >= 0 Then
                            Dim cConnMgr As IZConnectorMgr = m_cIZElement
                            If cConnMgr.GetConnectorsCount() > 0 Then
                                ' With no slave chosen yet, the closest compatible connector is
                                ' used; if none matches, no connection is made and the index stays
                                ' -1.
                                If m_iIdxSlaveAttachPoint < 0 Then m_iIdxSlaveAttachPoint = GetClosedAttachment()
                                If m_iIdxSlaveAttachPoint >= 0 Then
                                    SetAttachmentInfo(objInstance.instanceshape, m_cIZElementOverDrop.Id, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
                                    ' Final argument False positions the element at the connector
                                    ' without creating a constraint; ApplyConstraintToAttachments
                                    ' does that step.
                                    SetConnector.setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, False)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' The parent is cast to an assembly and the file added as its child; if the
                    ' parent has no element, nothing is inserted and Nothing is returned.
                    Dim objParentElm As IZElement = Utils.XformShapeToIZElement(m_objShapeParent)
                    If objParentElm IsNot Nothing Then
                        Dim asmElm As IZAssembly = objParentElm
                        m_cIZElement = asmElm.AddChildFromExternalFile(strFileName, bLinked)
                        Dim objInstance As Object = Utils.XformIZElementToTShape(m_objPage, m_cIZElement)
                        Utils.SetShapePosition(objInstance.instanceshape, m_cVecPosition.X, m_cVecPosition.Y, m_cVecPosition.Z)
                        Utils.SetShapeRotation(objInstance.instanceshape, m_cVecRotation.X, m_cVecRotation.Y, m_cVecRotation.Z, m_dRotAngle)
                        Utils.SetShapeBehavior(objInstance.instanceshape, CLASS_ID)
                        SetLibraryPathName(objInstance.instanceshape, strFileName)
                        retElement = m_cIZElement

                        If m_cIZElementOverDrop IsNot Nothing Then
                            If m_iIdxOverDropAttachPoint >= 0 Then
                                Dim cConnMgr As IZConnectorMgr = m_cIZElement
                                If cConnMgr.GetConnectorsCount() > 0 Then
                                    If m_iIdxSlaveAttachPoint < 0 Then m_iIdxSlaveAttachPoint = GetClosedAttachment()
                                    If m_iIdxSlaveAttachPoint >= 0 Then
                                        SetAttachmentInfo(objInstance.instanceshape, m_cIZElementOverDrop.Id, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
                                        SetConnector.setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' A single page refresh covers both branches.
                m_objPage.update()
            Catch objE As Exception
            End Try
            cIZBaseSetups.SilentMode = bSilentMode
        End If

        Return retElement

    End Function

    ''' <summary>
    ''' Swaps m_cIZElement for the contents of strFileName at the same position, rotation and
    ''' parent; returns the new element, or Nothing with the old element still in place.
    ''' </summary>
    Public Function ReplaceElement(ByVal strFileName As String, ByVal bLinked As Boolean) As IZElement

        Dim retElement As IZElement = Nothing

        If System.IO.File.Exists(strFileName) Then

            ' Starts and at once stops an interactor from the selection manager; failures here are
            ' ignored and do not stop the replace.
            Try
                Dim pScene As IZSceneDoc = m_cIZBase.ActiveDoc
                Dim pSelMgr As IZSelectionMgr = pScene.SelectionMgr
                If pSelMgr IsNot Nothing Then
                    Dim cInteractor As IZInteractor = pSelMgr.CreateInteractor()
                    If cInteractor IsNot Nothing Then
                        cInteractor.Start()
                        cInteractor.Stop()
                        cInteractor = Nothing
                    End If
                End If
            Catch objE As Exception
            End Try

            Dim objShape As Object
            Try
                ' Uses m_cVecPosition and m_cVecRotation, which must already exist from
                ' InsertAtDrop or EditElement; otherwise SetPosition throws and Nothing is
                ' returned.
                objShape = Utils.XformIZElementToTShape(m_objPage, m_cIZElement)
                If objShape IsNot Nothing Then
                    Dim objShapeParent As Object = objShape.parent
                    Try
                        ' A parent with a positive tsid is replaced by its instanceshape; if
                        ' reading tsid throws, the raw parent is used.
                        If objShapeParent.tsid > 0 Then
                            m_objShapeParent = objShapeParent.instanceshape
                        Else
                            m_objShapeParent = objShapeParent
                        End If
                    Catch objE As Exception
                        m_objShapeParent = objShapeParent
                    End Try

                    Dim dScaleX As Double, dScaleY As Double, dScaleZ As Double
                    Dim dPosX As Double, dPosY As Double, dPosZ As Double

                    Utils.GetShapePosition(objShape.instanceshape, dPosX, dPosY, dPosZ)
                    Utils.GetShapeRotation(objShape.instanceshape, dScaleX, dScaleY, dScaleZ, m_dRotAngle)
                    m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
                    m_cVecRotation.SetPosition(dScaleX, dScaleY, dScaleZ)

                    ' InsertElement overwrites m_cIZElement, so the old element is kept here for
                    ' removal or rollback.
                    Dim cIZOldElement As IZElement = m_cIZElement
                    retElement = InsertElement(strFileName, bLinked)
                    If retElement IsNot Nothing Then
                        ' Old element is removed only after the new one exists, so a failed insert
                        ' never leaves the scene without either.
                        cIZOldElement.Remove()
                        m_objPage.update()
                    Else
                        m_cIZElement = cIZOldElement
                    End If
                End If

            Catch objE As Exception
            End Try

        End If

        Return retElement

    End Function

    ''' <summary>
    ''' Fills both combos with connectors as value index, text "(i)  name_type", current choice
    ''' first; returns False, with both combos cleared, when no master element exists or something
    ''' throws.
    ''' </summary>
    Public Function PopulateUltraComboWithAttachments(ByVal cComboMaster As Infragistics.Win.UltraWinEditors.UltraComboEditor, ByVal cComboSlave As Infragistics.Win.UltraWinEditors.UltraComboEditor) As Boolean

        Dim retVal As Boolean = False

        Try
            cComboMaster.Items.Clear()
            cComboSlave.Items.Clear()

            If m_cIZElementOverDrop IsNot Nothing Then
                Dim cConnMgr As IZConnectorMgr = m_cIZElementOverDrop
                ' The current master index goes first; e.g. with connectors 0 to 3 and index 2,
                ' the order is 2, 0, 1, 3.
                Dim strName As String = Me.GetAttachmentName(cConnMgr.GetConnectorNameByIndex(m_iIdxOverDropAttachPoint))
                Dim strType As String = Me.GetAttachmentType(cConnMgr.GetConnectorNameByIndex(m_iIdxOverDropAttachPoint))
                cComboMaster.Items.Add(m_iIdxOverDropAttachPoint, "(" & m_iIdxOverDropAttachPoint & ")  " & strName & "_" & strType)

                For i As Integer = 0 To cConnMgr.GetConnectorsCount() - 1
                    If i <> m_iIdxOverDropAttachPoint Then
                        strName = Me.GetAttachmentName(cConnMgr.GetConnectorNameByIndex(i))
                        strType = Me.GetAttachmentType(cConnMgr.GetConnectorNameByIndex(i))
                        cComboMaster.Items.Add(i, "(" & i & ")  " & strName & "_" & strType)
                    End If
                Next

                ' Same listing for the inserted element, current slave index first.
                cConnMgr = m_cIZElement
                Dim strNameS As String = Me.GetAttachmentName(cConnMgr.GetConnectorNameByIndex(m_iIdxSlaveAttachPoint))
                Dim strTypeS As String = Me.GetAttachmentType(cConnMgr.GetConnectorNameByIndex(m_iIdxSlaveAttachPoint))
                cComboSlave.Items.Add(m_iIdxSlaveAttachPoint, "(" & m_iIdxSlaveAttachPoint & ")  " & strNameS & "_" & strTypeS)
                For i As Integer = 0 To cConnMgr.GetConnectorsCount() - 1
                    If i <> m_iIdxSlaveAttachPoint Then
                        strNameS = Me.GetAttachmentName(cConnMgr.GetConnectorNameByIndex(i))
                        strTypeS = Me.GetAttachmentType(cConnMgr.GetConnectorNameByIndex(i))
                        cComboSlave.Items.Add(i, "(" & i & ")  " & strNameS & "_" & strTypeS)
                    End If
                Next

                retVal = True
            End If
        Catch objE As Exception
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Dialog callback for a new master connector: updates the field, rewrites the shape's stored
    ''' ids, and moves the element; m_cIZElementOverDrop must not be Nothing.
    ''' </summary>
    Public Sub ChangeMasterAttachment(ByVal iMasterIdx As Integer, ByVal bApplyConstraint As Boolean)

        m_iIdxOverDropAttachPoint = iMasterIdx
        Dim objInstance As Object = Utils.XformIZElementToTShape(m_objPage, m_cIZElement)
        SetAttachmentInfo(objInstance.instanceshape, m_cIZElementOverDrop.Id, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
        SetConnector.setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, bApplyConstraint)

    End Sub

    ''' <summary>
    ''' Slave counterpart of ChangeMasterAttachment, with the same precondition.
    ''' </summary>
    Public Sub ChangeSlaveAttachment(ByVal iSlaveIdx As Integer, ByVal bApplyConstraint As Boolean)

        m_iIdxSlaveAttachPoint = iSlaveIdx
        Dim objInstance As Object = Utils.XformIZElementToTShape(m_objPage, m_cIZElement)
        SetAttachmentInfo(objInstance.instanceshape, m_cIZElementOverDrop.Id, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
        SetConnector.setConnectorPosition(m_cIZElementOverDrop, m_cIZElement, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint, bApplyConstraint)

    End Sub

    Public Sub ApplyConstraintToAttachments()

        If m_cIZElementOverDrop IsNot Nothing Then
            ' Both indexes must be valid; a -1 on either side creates no constraint.
            If m_iIdxOverDropAttachPoint >= 0 And m_iIdxSlaveAttachPoint >= 0 Then
                SetConnector.CreateConnectorConstraint(m_cIZElementOverDrop, m_cIZElement, m_iIdxOverDropAttachPoint, m_iIdxSlaveAttachPoint)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a temporary shape tagged with strFileName, adds it to the active catalogue, names the
    ''' entry, then deletes the shape from the scene; errors are swallowed.
    ''' </summary>
    Public Sub CreateCatalogEntry(ByVal strFileName As String)
        m_strFileName = strFileName
        Try
            ' Needs m_objPage from ShowCatalogEntryDialog, because the shape is built under that
            ' page.
            Dim objNewShape As Object = CreateTEMPShape()
            Utils.SetShapeBehavior(objNewShape, CLASS_ID)

            Dim cIZCatMgr As IZCatalogMgr = m_cIZBase.CatalogMgr
            Dim cIZCat As IZCatalog = cIZCatMgr.ActiveCatalog
            Dim cIZCatEntry As IZCatalogEntry = cIZCat.AddEntry(objNewShape)
            ' Entry name is the file's containing folder; e.g. a file in a folder named Valves
            ' gives an entry named Valves.
            Dim strNmeArr() As String = Split(IO.Path.GetDirectoryName(m_strFileName), IO.Path.DirectorySeparatorChar)
            cIZCatEntry.Name = strNmeArr(strNmeArr.Length - 1)

            Dim cSU As New ICAOCommon.SceneUtils
            cSU.DeleteShape(objNewShape)

        Catch objE As Exception
        End Try
    End Sub

#End Region

#Region "TempShape Functions"

    ''' <summary>
    ''' True when number slot 2 of the first variable component is nonzero (CreateTEMPShape writes 1
    ''' there); also copies name slot 2 into strFileName whenever a variable exists.
    ''' </summary>
    Private Function IsTempShape(ByVal objShape As Object, ByRef strFileName As String) As Boolean
        Dim rtnVal As Boolean = False

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            rtnVal = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            strFileName = objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
        End If

        Return rtnVal
    End Function

    ''' <summary>
    ''' Slot layout of the first variable component: name 2 is the library path, number 2 the temp
    ''' flag, number 3 the master element id, numbers 4 and 5 the master and slave connector
    ''' indexes.
    ''' </summary>
    Private Sub SetLibraryPathName(ByVal objShape As Object, ByVal strFileName As String)
        Dim cNewV As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            cNewV = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        Else
            cNewV = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).add
        End If
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = strFileName
        ' Clears element id and master index to 0, while the slave slot (5) is left as it was.
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = 0
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = 0
    End Sub

    ''' <summary>
    ''' Returns an empty string when the shape has no variable component.
    ''' </summary>
    Private Function GetLibraryPathName(ByVal objShape As Object) As String
        Dim rtnValue As String = ""

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim cNewV As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            rtnValue = cNewV.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
        End If

        Return rtnValue
    End Function

    ''' <summary>
    ''' Creates the variable component when missing, so it can be called on a fresh shape.
    ''' </summary>
    Private Sub SetAttachmentInfo(ByVal objShape As Object, ByVal iElementID As Integer, ByVal iMasterAttachmentID As Integer, ByVal iSlaveAttachmentID As Integer)
        Dim cNewV As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            cNewV = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        Else
            cNewV = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).add
        End If
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = iElementID
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = iMasterAttachmentID
        cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = iSlaveAttachmentID
    End Sub

    ''' <summary>
    ''' Leaves the ByRef arguments untouched and returns False when the shape has no variable
    ''' component; EditElement then keeps its defaults.
    ''' </summary>
    Private Function GetAttachmentInfo(ByVal objShape As Object, ByRef iElementID As Integer, ByRef iMasterAttachmentID As Integer, ByRef iSlaveAttachmentID As Integer) As Boolean
        Dim rtnValue As Boolean = False

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim cNewV As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            iElementID = cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
            iMasterAttachmentID = cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
            iSlaveAttachmentID = cNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
            rtnValue = True
        End If

        Return rtnValue
    End Function

#End Region

#Region "Private Rotate Functions"

    ''' <summary>
    ''' Copies the 16 values row by row into a 4x4 matrix; only the translation row (12 to 14) is
    ''' converted from millimetres to page units, and rotation and the last entry are copied as they
    ''' are.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double,
                                          ByVal objPage As Object) As ICAOCommon.ICMatrix4d

        Dim arMatrix(3, 3) As Double
        Dim cUtilsU As New ICAOCommon.UnitUtils
        Dim cTmpMtrx As New ICAOCommon.ICMatrix4d

        With cUtilsU
            .Page = objPage

            arMatrix(0, 0) = mtx(0)
            arMatrix(0, 1) = mtx(1)
            arMatrix(0, 2) = mtx(2)
            arMatrix(0, 3) = mtx(3)

            arMatrix(1, 0) = mtx(4)
            arMatrix(1, 1) = mtx(5)
            arMatrix(1, 2) = mtx(6)
            arMatrix(1, 3) = mtx(7)

            arMatrix(2, 0) = mtx(8)
            arMatrix(2, 1) = mtx(9)
            arMatrix(2, 2) = mtx(10)
            arMatrix(2, 3) = mtx(11)

            arMatrix(3, 0) = .ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            arMatrix(3, 1) = .ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            arMatrix(3, 2) = .ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            arMatrix(3, 3) = mtx(15)

            cTmpMtrx.SetMatrix(arMatrix)
        End With

        Return cTmpMtrx

    End Function

    ''' <summary>
    ''' Builds the frame that maps the origin and +Z onto the pick point and face normal, combines
    ''' it with the parent matrix, and stores the resulting position, axis and angle.
    ''' </summary>
    Private Sub setPositionOnFace(ByVal hook As Object,
                                  ByVal mtxIC As ICAOCommon.ICMatrix4d)

        Dim cPtCenter As New ICAOCommon.ICVector4d
        Dim dCenterX As Double = hook.HitElement.PickPointX
        Dim dCenterY As Double = hook.HitElement.PickPointY
        Dim dCenterZ As Double = hook.HitElement.PickPointZ
        cPtCenter.SetPosition(dCenterX, dCenterY, dCenterZ)

        Dim dNormalX As Double
        Dim dNormalY As Double
        Dim dNormalZ As Double
        Dim cPtNorm As ICAOCommon.ICVector4d
        Dim vecIC As ICAOCommon.ICVector4d
        Dim vecUZ As ICAOCommon.ICVector4d
        Dim vecStart As ICAOCommon.ICVector4d
        Dim mtxToIC As ICAOCommon.ICMatrix4d
        Dim mtxOut As ICAOCommon.ICMatrix4d

        ' The normal is read at the last ShapePath index.
        dNormalX = hook.HitNormalX(hook.ShapePath.Count)
        dNormalY = hook.HitNormalY(hook.ShapePath.Count)
        dNormalZ = hook.HitNormalZ(hook.ShapePath.Count)

        cPtNorm = New ICAOCommon.ICVector4d
        cPtNorm.SetPosition(dNormalX, dNormalY, dNormalZ)
        ' Normalised so the rotation depends only on the normal's direction; m_cVecNormal keeps
        ' this unit vector.
        cPtNorm.Normalize()
        m_cVecNormal.SetPosition(cPtNorm.X, cPtNorm.Y, cPtNorm.Z)

        vecUZ = New ICAOCommon.ICVector4d
        vecUZ.SetPosition(0, 0, 1)

        vecStart = New ICAOCommon.ICVector4d
        vecStart.SetPosition(0, 0, 0)
        mtxToIC = New ICAOCommon.ICMatrix4d
        mtxToIC.SetRotationFromPtAndVecToPtAndVec(vecStart, vecUZ, cPtCenter, cPtNorm)
        ' The frame is multiplied by the parent matrix, so position and axis are taken from the
        ' combined transform.
        mtxToIC.MultiplySelfByMatrix(mtxIC)
        Dim dPosX, dPosY, dPosZ, dAxisX, dAxisY, dAxisZ, dAngle As Double
        mtxToIC.GetTranslation(dPosX, dPosY, dPosZ)
        mtxToIC.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)

        ' When the combined matrix equals the parent matrix alone, the position is instead the
        ' pick point transformed by the parent matrix.
        If mtxIC.IsMatrixEqual(mtxToIC) Then
            Dim pPtNew As ICAOCommon.ICVector4d
            pPtNew = mtxIC.MultiplyByPoint(cPtCenter)
            pPtNew.GetPosition(dPosX, dPosY, dPosZ)
        End If

        ' Initial and current positions start equal; the rotation axis and angle come from the
        ' combined matrix in both cases.
        m_cVecInitialPosition.SetPosition(dPosX, dPosY, dPosZ)
        m_cVecPosition.SetPosition(dPosX, dPosY, dPosZ)
        m_cVecRotation.SetPosition(dAxisX, dAxisY, dAxisZ)
        m_dRotAngle = dAngle

    End Sub

    ''' <summary>
    ''' Sets m_cIZElementOverDrop to the hit part's element and picks its connector nearest to
    ''' m_cVecPosition; the index stays -1 when there are no connectors or the lookup fails.
    ''' </summary>
    Private Sub VerifyAttachments(ByVal objTShape As Object)

        m_iIdxOverDropAttachPoint = -1

        Try
            m_cIZElementOverDrop = Utils.XFormTShapeToIZElement(m_cIZBase.ActiveDoc, objTShape)
            Dim cConnMgrMaster As IZConnectorMgr = m_cIZElementOverDrop
            If cConnMgrMaster.GetConnectorsCount() > 0 Then

                ' Sentinel far above any real distance, so the first connector with a position
                ' always wins the first comparison.
                Dim dMinDist As Double = 1000000000000000000
                Dim cOut As ICAOCommon.ICVector4d
                Dim dCanDist As Double

                For i As Integer = 0 To cConnMgrMaster.GetConnectorsCount() - 1
                    cOut = GetConnectorPositionByIndex(m_cIZElementOverDrop, i)
                    If cOut IsNot Nothing Then
                        ' Euclidean distance in page units; e.g. connectors at 5 and 3 from the
                        ' drop give index 1, and on a tie the strict < keeps the lower index.
                        dCanDist = Math.Sqrt(Math.Pow(cOut.X - m_cVecPosition.X, 2) + Math.Pow(cOut.Y - m_cVecPosition.Y, 2) + Math.Pow(cOut.Z - m_cVecPosition.Z, 2))
                        If dCanDist < dMinDist Then
                            m_iIdxOverDropAttachPoint = i
                            dMinDist = dCanDist
                        End If
                    End If
                Next

            End If
        Catch objE As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Connector position in the element's parent (where the insert position lies), in project units:
    ''' the local connector transform is multiplied by the element-to-parent transform, and the
    ''' translation is converted from millimetres. Returns Nothing on any failure.
    ''' </summary>
    Private Function GetConnectorPositionByIndex(ByVal cIZElm As IZElement, ByVal iIndex As Integer) As ICAOCommon.ICVector4d

        Dim dPosX As Double
        Dim dPosY As Double
        Dim dPosZ As Double

        Dim pRetVector As ICAOCommon.ICVector4d = Nothing

        Try
            Dim pSceneElement As IZSceneElement = cIZElm
            Dim pElementXform As IZMathMatrix = pSceneElement.GetTransformToParent()

            Dim pConnMgr As IZConnectorMgr = cIZElm
            If iIndex <= pConnMgr.GetConnectorsCount() Then
                Dim cMtrxLocal As IZMathMatrix = pConnMgr.GetConnectorTransformByIndex(iIndex)
                If cMtrxLocal IsNot Nothing Then
                    cMtrxLocal.MultiplyBy(pElementXform)
                    cMtrxLocal.GetTranslation(dPosX, dPosY, dPosZ)
                    Dim cUtilsU As New ICAOCommon.UnitUtils
                    cUtilsU.Page = m_objPage
                    dPosX = cUtilsU.ConvertUnits(Nothing, dPosX, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    dPosY = cUtilsU.ConvertUnits(Nothing, dPosY, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    dPosZ = cUtilsU.ConvertUnits(Nothing, dPosZ, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    Dim cRetVector As New ICAOCommon.ICVector4d
                    cRetVector.SetPosition(dPosX, dPosY, dPosZ)
                    pRetVector = cRetVector
                End If
            End If
        Catch objE As Exception
        End Try

        Return pRetVector

    End Function

    ''' <summary>
    ''' Picks the inserted element's connector with the same name as the master and a compatible
    ''' type, nearest to m_cVecPosition; returns -1 when none qualifies.
    ''' </summary>
    Private Function GetClosedAttachment() As Integer

        Dim iRetClosedIndex As Integer = -1

        Dim cConnMgrMaster As IZConnectorMgr = m_cIZElementOverDrop
        Dim cConnMgrSlave As IZConnectorMgr = m_cIZElement

        ' Needs a valid m_iIdxOverDropAttachPoint; callers only reach this when it is >= 0.
        Dim strNameM As String = Me.GetAttachmentName(cConnMgrMaster.GetConnectorNameByIndex(m_iIdxOverDropAttachPoint))
        Dim strTypeM As String = Me.GetAttachmentType(cConnMgrMaster.GetConnectorNameByIndex(m_iIdxOverDropAttachPoint))

        Dim dMinDist As Double = 1000000000000000000
        Dim dCanDist As Double
        Dim cOut As ICAOCommon.ICVector4d
        Dim strNameS As String
        Dim strTypeS As String

        For i As Integer = 0 To cConnMgrSlave.GetConnectorsCount() - 1
            strNameS = Me.GetAttachmentName(cConnMgrSlave.GetConnectorNameByIndex(i))
            strTypeS = Me.GetAttachmentType(cConnMgrSlave.GetConnectorNameByIndex(i))

            If strNameM = strNameS Then
                ' Compatible types: master "N" accepts any slave type, two empty types match, and
                ' "M" pairs only with "F" and "F" only with "M".
                If (strTypeM = "N") Or (strTypeM = "" And strTypeS = "") Or (strTypeM = "M" And strTypeS = "F") Or (strTypeM = "F" And strTypeS = "M") Then
                    cOut = GetConnectorPositionByIndex(m_cIZElement, i)
                    If cOut IsNot Nothing Then
                        dCanDist = Math.Sqrt(Math.Pow(cOut.X - m_cVecPosition.X, 2) + Math.Pow(cOut.Y - m_cVecPosition.Y, 2) + Math.Pow(cOut.Z - m_cVecPosition.Z, 2))
                        If dCanDist < dMinDist Then
                            iRetClosedIndex = i
                            dMinDist = dCanDist
                        End If
                    End If
                End If
            End If
        Next

        Return iRetClosedIndex

    End Function

    ''' <summary>
    ''' Base name of a connector: text before "(" (the character just before it dropped as well),
    ''' then text before the first "_"; e.g. "Pipe_M (2)" gives "Pipe".
    ''' </summary>
    Private Function GetAttachmentName(ByVal strName As String) As String

        ' A "(" or "_" at position 0 is not treated as a separator, because the tests need an
        ' index greater than 0.
        Dim iIndx As Integer = strName.IndexOf("(")
        If iIndx > 0 Then
            strName = strName.Substring(0, iIndx - 1)
        End If

        iIndx = strName.IndexOf("_")
        If iIndx > 0 Then
            strName = strName.Substring(0, iIndx)
        End If

        Return strName

    End Function

    ''' <summary>
    ''' Returns the single character after the first "_", e.g. "Pipe_M" gives "M"; with no "_" past
    ''' the start, the whole input is returned unchanged.
    ''' </summary>
    Private Function GetAttachmentType(ByVal strName As String) As String

        Dim iIndx As Integer = strName.IndexOf("_")
        If iIndx > 0 Then
            strName = strName.Substring(iIndx + 1, 1)
        End If

        Return strName

    End Function

    ''' <summary>
    ''' Builds a compound group under the page's top shape containing a unit circular extrusion at
    ''' the origin, and marks the group as a temporary shape for m_strFileName.
    ''' </summary>
    Private Function CreateTEMPShape() As Object
        Dim cSU As New ICAOCommon.SceneUtils
        Dim objShape As Object = m_objPage.shape
        Dim objHistory As Object = cSU.GetShapeHistory(objShape)
        ' The group's history component (item 1) is where the extrusion is added.
        Dim objGroupShape As Object = objHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
        Dim objNewShapeHistory As Object = objGroupShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        Dim objNewShape As Object = objNewShapeHistory.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add

        ' Size box 1 x 1 x 1 with anchor at the centre of the base; the profile is a circle of
        ' radius 0.5 around the profile's own centre.
        Utils.InitializeSizebox(objNewShape, 1, 1, 1)
        Utils.SetShapePosition(objNewShape, 0, 0, 0)
        Utils.SetShapeRotation(objNewShape, 0, 0, 0, 0)
        Utils.SetShapeAnchorPosition(objNewShape, 0.5, 0.5, 0)
        objNewShape.name = "TEMP-Shape"
        Dim objProfile As Object = objNewShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        Dim objProfileShape As Object = objProfile.Profile
        Utils.SetShapePosition(objProfileShape, 0.5, 0.5, 0)
        Dim objNewPath As Object = objProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objNewPath.SetStartPoint(0, 0)
        objNewPath.AddEllipse(0, 0, 0.5)
        objNewShape.ResetSizeBox()

        ' These two values are what IsTempShape later reads to recognise the shape and recover the
        ' library path.
        Dim objNewV As Object = objGroupShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).add
        objNewV.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = m_strFileName
        objNewV.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = 1

        ' The group, not the extrusion, is returned, because the group carries the variables and
        ' the class behaviour.
        Return objGroupShape
    End Function

#End Region

End Class
