' Builds and edits a helical compression spring as a compound shape in an IronCAD scene, and
' stores its dimensions, options and bill-of-materials data on that shape so they can be read
' back. The property setters keep related values consistent: diameters with one another, and each
' length with its deflection. Create or CreateInPart clears the shape's history, CreateComponent
' builds the ends, body and recesses through CreateHelix lofts or a plain tube in fast mode, and
' setBOMInformations writes the name, BOM fields, custom properties, material and stored
' variables. The constructor that takes a shape runs the reverse path: GetData reloads the
' variables, then GetBOMInformation reloads the BOM fields, custom properties and material.
' DblClick opens the editing dialog for an existing part once no host dialogs are open and a
' license check passes.
Namespace PROSprings
<System.Runtime.InteropServices.ProgId("PROSpring.SpringCompression"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), _
System.Runtime.InteropServices.Guid("F920B681-5C24-4724-B78E-AB773BB8DA24")> _
Public Class SpringCompression

    ''' <summary>
    ''' Same GUID as the class attribute, written in braces; SetSpringBehavior receives it for the
    ''' composite and for each loft the geometry methods create.
    ''' </summary>
    Private Const CLASS_ID As String = "{F920B681-5C24-4724-B78E-AB773BB8DA24}"

    ''' <summary>
    ''' The diameter setters keep Dd = D - Dw and De = D + Dw; SetData stores all four values and
    ''' GetData restores them.
    ''' </summary>
    Private m_Dw As Double
    Private m_D As Double
    Private m_Dd As Double
    Private m_De As Double
    ''' <summary>
    ''' SetData stores F1, F2 and Fn; Fc is held only in memory.
    ''' </summary>
    Private m_F1 As Double
    Private m_F2 As Double
    Private m_Fn As Double
    Private m_Fc As Double
    ''' <summary>
    ''' Lengths L1, L2 and Ln pair with deflections S1, S2 and Sn, and each setter keeps L + S = L0,
    ''' so L0 has to be set before any of them.
    ''' </summary>
    Private m_L0 As Double
    Private m_L1 As Double
    Private m_L2 As Double
    Private m_Lk As Double
    ''' <summary>
    ''' When ApplyCompression is set and Ln &gt; 0, the geometry is built to Ln instead of L0.
    ''' </summary>
    Private m_Ln As Double
    Private m_Lc As Double
    Private m_n As Double
    Private m_nt As Double
    Private m_R As Double
    ''' <summary>
    ''' Under compression, L0 divided by this value gives the turn count; otherwise it is the helix
    ''' rise per turn.
    ''' </summary>
    Private m_s As Double
    Private m_S1 As Double
    Private m_S2 As Double
    Private m_Sh As Double
    Private m_Sn As Double

    ''' <summary>
    ''' SetData does not write these, so they last only as long as this object.
    ''' </summary>
    Private m_Fndyn As Double
    Private m_Fndtol As Double
    Private m_Lndyn As Double
    Private m_Shdyn As Double

    ''' <summary>
    ''' When set, CreateComponent builds the body as a plain tube instead of a lofted helix.
    ''' </summary>
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean
    ''' <summary>
    ''' Negates the 45-degree helix step, so the coil winds the other way.
    ''' </summary>
    Private m_bReverseDir As Boolean
    ''' <summary>
    ''' An endless spring gets no end coils and no recesses.
    ''' </summary>
    Private m_bEndLess As Boolean
    Private m_bApplyCompression As Boolean
    Private m_bUseACIS As Boolean

    ''' <summary>
    ''' Set through IDTypeComponent or, in GetData, derived from the endless flag.
    ''' </summary>
    Private m_lIDType As Long
    ''' <summary>
    ''' Kept only when positive; setBOMInformations writes it multiplied by 1000 as the part's mass
    ''' density.
    ''' </summary>
    Private m_dblDensity As Double

    Private m_strCode As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_lngCompID As Long
    Private m_strPartNumber As String
    Private m_strDesCode As String
    Private m_strDataFile As String

    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' SetData stores this in number slot 34 and GetData reads it back.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean

    ''' <summary>
    ''' Title and value pairs for the custom properties. GetBOMInformation sizes the array, or
    ''' setBOMInformations gives it 26 entries when it is empty; entries 0 to 3 hold the wire, coil,
    ''' pitch and material properties.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    ''' <summary>
    ''' The compound shape being built or edited; every geometry and BOM method works on it.
    ''' </summary>
    Private m_objShapePart As Object

    ''' <summary>
    ''' Element view of the shape, resolved by setBOMInformations and GetBOMInformation; it is also
    ''' cast to the part, property manager and part-property interfaces.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement

    ''' <summary>
    ''' Unit of the stored dimensions: inches when True, millimetres otherwise. Each geometry method
    ''' converts from this unit to the page's system length units.
    ''' </summary>
    Private m_bIsImperial As Boolean

    Public Sub New()
        'empty constructor
    End Sub

    ''' <summary>
    ''' Loads a spring already in the scene: the stored variables come first, then the BOM data,
    ''' which also resolves m_cIZElement.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart

        'retrieve ICData
        Me.GetData(m_objShapePart)
        Me.GetBOMInformation()

    End Sub

    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property

    Public Property UseACIS() As Boolean
        Get
            Return m_bUseACIS
        End Get
        Set(Value As Boolean)
            m_bUseACIS = Value
        End Set
    End Property

    Public Property LeftDirection() As Boolean
        Get
            Return m_bReverseDir
        End Get
        Set(Value As Boolean)
            m_bReverseDir = Value
        End Set
    End Property

    Public Property Endless() As Boolean
        Get
            Return m_bEndLess
        End Get
        Set(Value As Boolean)
            m_bEndLess = Value
        End Set
    End Property

    ''' <summary>
    ''' Has an effect on geometry only when Ln is also greater than zero.
    ''' </summary>
    Public Property ApplyCompression() As Boolean
        Get
            Return m_bApplyCompression
        End Get
        Set(Value As Boolean)
            m_bApplyCompression = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Dw keeps the inner diameter Dd and moves D and De. With Dd 8 and Dw 2 (so D 10),
    ''' setting Dw to 3 gives D 11 and De 14. Zero or negative values are ignored.
    ''' </summary>
    Public Property dW() As Double
        Get
            Return m_Dw
        End Get
        Set(Value As Double)
            If Value > 0 Then
                m_Dw = Value
                m_D = m_Dd + m_Dw
                m_Dd = m_D - m_Dw
                m_De = m_D + m_Dw
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting D keeps Dw and derives the other two: D 10 with Dw 2 gives Dd 8 and De 12.
    ''' Non-positive values are ignored.
    ''' </summary>
    Public Property d() As Double
        Get
            Return m_D
        End Get
        Set(Value As Double)
            If Value > 0 Then
                m_D = Value
                m_Dd = m_D - m_Dw
                m_De = m_D + m_Dw
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter rebuilds Dd as D - Dw when the stored value is zero or negative, and keeps the
    ''' result. The setter has no range check and moves D and De: Dd 8 with Dw 2 gives D 10 and De
    ''' 12.
    ''' </summary>
    Public Property dD() As Double
        Get
            If m_Dd <= 0 Then m_Dd = m_D - m_Dw
            Return m_Dd
        End Get
        Set(Value As Double)
            m_Dd = Value
            m_D = m_Dd + m_Dw
            m_De = m_D + m_Dw
        End Set
    End Property

    ''' <summary>
    ''' Works like dD from the outside: setting De to 12 with Dw 2 gives D 10 and Dd 8. A
    ''' non-positive stored value is rebuilt as D + Dw on read.
    ''' </summary>
    Public Property De() As Double
        Get
            If m_De <= 0 Then m_De = m_D + m_Dw
            Return m_De
        End Get
        Set(Value As Double)
            m_De = Value
            m_D = m_De - m_Dw
            m_Dd = m_D - m_Dw
        End Set
    End Property

    Public Property F1() As Double
        Get
            Return m_F1
        End Get
        Set(Value As Double)
            m_F1 = Value
        End Set
    End Property

    Public Property F2() As Double
        Get
            Return m_F2
        End Get
        Set(Value As Double)
            m_F2 = Value
        End Set
    End Property

    Public Property Fn() As Double
        Get
            Return m_Fn
        End Get
        Set(Value As Double)
            m_Fn = Value
        End Set
    End Property

    Public Property Fc() As Double
        Get
            Return m_Fc
        End Get
        Set(Value As Double)
            m_Fc = Value
        End Set
    End Property

    Public Property L0() As Double
        Get
            Return m_L0
        End Get
        Set(Value As Double)
            m_L0 = Value
        End Set
    End Property

    ''' <summary>
    ''' A value is kept only when it is below L0, and S1 becomes L0 - L1: L0 50 with L1 40 gives S1
    ''' 10. While L0 is still 0, no positive length is accepted.
    ''' </summary>
    Public Property L1() As Double
        Get
            Return m_L1
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_L1 = Value
                m_S1 = m_L0 - m_L1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as L1: accepted only below L0, with S2 = L0 - L2.
    ''' </summary>
    Public Property L2() As Double
        Get
            Return m_L2
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_L2 = Value
                m_S2 = m_L0 - m_L2
            End If
        End Set
    End Property

    Public Property Lk() As Double
        Get
            Return m_Lk
        End Get
        Set(Value As Double)
            m_Lk = Value
        End Set
    End Property

    ''' <summary>
    ''' When Ln is unset or non-positive, reading it stores and returns L0, so an uncompressed
    ''' spring reads back its free length. Setting it needs a value below L0 and also updates Sn.
    ''' </summary>
    Public Property Ln() As Double
        Get
            If m_Ln <= 0 Then m_Ln = m_L0
            Return m_Ln
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_Ln = Value
                m_Sn = m_L0 - m_Ln
            End If
        End Set
    End Property

    Public Property Lc() As Double
        Get
            Return m_Lc
        End Get
        Set(Value As Double)
            m_Lc = Value
        End Set
    End Property

    Public Property n() As Double
        Get
            Return m_n
        End Get
        Set(Value As Double)
            m_n = Value
        End Set
    End Property

    Public Property nt() As Double
        Get
            Return m_nt
        End Get
        Set(Value As Double)
            m_nt = Value
        End Set
    End Property

    Public Property R() As Double
        Get
            Return m_R
        End Get
        Set(Value As Double)
            m_R = Value
        End Set
    End Property

    Public Property s() As Double
        Get
            Return m_s
        End Get
        Set(Value As Double)
            m_s = Value
        End Set
    End Property

    ''' <summary>
    ''' A deflection is kept only when it is below L0, and L1 becomes L0 - S1. A negative deflection
    ''' also passes the check and gives an L1 greater than L0.
    ''' </summary>
    Public Property S1() As Double
        Get
            Return m_S1
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_S1 = Value
                m_L1 = m_L0 - m_S1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors S1: accepted only below L0, with L2 = L0 - S2.
    ''' </summary>
    Public Property S2() As Double
        Get
            Return m_S2
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_S2 = Value
                m_L2 = m_L0 - m_S2
            End If
        End Set
    End Property

    Public Property Sh() As Double
        Get
            Return m_Sh
        End Get
        Set(Value As Double)
            m_Sh = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepted only below L0, and Ln becomes L0 - Sn: Sn 20 on L0 50 gives Ln 30.
    ''' </summary>
    Public Property Sn() As Double
        Get
            Return m_Sn
        End Get
        Set(Value As Double)
            If Value < m_L0 Then
                m_Sn = Value
                m_Ln = m_L0 - m_Sn
            End If
        End Set
    End Property

    Public Property Fndyn() As Double
        Get
            Return m_Fndyn
        End Get
        Set(Value As Double)
            m_Fndyn = Value
        End Set
    End Property

    Public Property Fndtol() As Double
        Get
            Return m_Fndtol
        End Get
        Set(Value As Double)
            m_Fndtol = Value
        End Set
    End Property

    Public Property Lndyn() As Double
        Get
            Return m_Lndyn
        End Get
        Set(Value As Double)
            m_Lndyn = Value
        End Set
    End Property

    Public Property Shdyn() As Double
        Get
            Return m_Shdyn
        End Get
        Set(Value As Double)
            m_Shdyn = Value
        End Set
    End Property

    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(Value As Boolean)
            m_bFastMode = Value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-positive value leaves the previous density in place.
    ''' </summary>
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(Value As Double)
            If Value > 0 Then m_dblDensity = Value
        End Set
    End Property

    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing until setBOMInformations or GetBOMInformation has run.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as a Double but stored as a Long through CLng, which rounds halves to even, so 1.5
    ''' and 2.5 both become 2.
    ''' </summary>
    Public Property IDTypeComponent() As Double
        Get
            Return m_lIDType
        End Get
        Set(Value As Double)
            m_lIDType = CLng(Value)
        End Set
    End Property

    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(Value As String)
            m_strMaterial = Value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(Value As String)
            m_strDesCode = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(Value As String)
            m_strDescr = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the getter hands out the live array; entries the caller
    ''' changes reach setBOMInformations.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

#Region "COM Only Public Functions"
    ''' <summary>
    ''' Editing entry point for a double-clicked spring. It finds the host application, checks that
    ''' no dialogs are open and that a license check passes, then shows dlgSprings in edit mode,
    ''' owned by the application window.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim dlgPST As dlgSprings = Nothing
        Dim objApp As Object

        Dim iHWND As Integer
        Dim hParent As Win32HWNDWrapper

        Dim mydialogs As IPROGetICOpenDialogs.GetICOpenWindows

        Dim licPST As New IPROMain.IPROLic

        Dim licStatus As Long
        Dim verifStatus As Long

        licStatus = 0
        verifStatus = 0

        'new license mode
        Dim bResult = False

        objApp = objPart.application

        'retrieving the Zcad App
        Dim zcadApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        ' The application object is tried first as ZIronCADApp and then as ZInovateApp; each
        ' failure is suppressed, and the first one that succeeds is used.
        Try
            zcadApp = objApp.ZIronCADApp
        Catch ex As Exception
            'suppressed error
        End Try

        Try
            If zcadApp Is Nothing Then
                zcadApp = objApp.ZInovateApp
            End If

        Catch ex As Exception
            'suppressed error
        End Try

        Dim procID As Integer = zcadApp.GetProcessID
        mydialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Returns without doing anything while any dialog of the host process is still open.
        If Not mydialogs.AreAllDialogsClosed(procID) Then
            Exit Sub
        End If

        ' The add-in build accepts a Full or Trial result, and the other build checks
        ' verifyLicense against licStatus. Any other outcome leaves bResult False and the dialog
        ' unopened.
        If licPST.IsIronCADAddinVersion Then
            licPST.SilentMode = False
            Select Case licPST.VerifyIronCADAddInLicense(zcadApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bResult = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bResult = True
            End Select
        Else
            'NEW CODE FOR LICENSE CHECK
            licPST.SilentMode = False
            verifStatus = licPST.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", licStatus)
            If verifStatus - licStatus <> 15061985 Then
                bResult = False
            Else
                bResult = True
            End If
        End If

        If Not bResult Then
            Exit Sub
        End If

        ' Stored before the dialog opens, so this object refers to the part being edited.
        Me.m_objShapePart = objPart

        dlgPST = New dlgSprings

        objApp = objPart.application
        ' The application's window handle is wrapped and becomes the dialog's owner.
        iHWND = CInt(objApp.hwnd)
        hParent = New Win32HWNDWrapper(New System.IntPtr(iHWND))

        ' Edit mode and the target part are set before Show is called.
        dlgPST.OnEdit = True
        dlgPST.PartToEdit = objPart

        dlgPST.Show(hParent)

    End Sub
#End Region

#Region "Create Functions"
    ''' <summary>
    ''' Adds a new compound shape to the parent's history and builds the spring in it. Only the new
    ''' shape is returned; the Boolean from CreateInPart is dropped.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim sUtil As New ICAOCommon.SceneUtils
        Dim objHistoryPart As Object
        Dim bResult As Boolean

        'retrieve history part
        objHistoryPart = sUtil.GetShapeHistory(objParent)

        'create new shape
        m_objShapePart = objHistoryPart.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
        bResult = CreateInPart(m_objShapePart)
        sUtil = Nothing

        Create = m_objShapePart

    End Function

    ''' <summary>
    ''' Builds the spring inside an existing shape. The shape's behaviour is reset and every shape
    ''' in its history is deleted; then the geometry, the spring behaviour and the BOM data are
    ''' applied in that order. Returns the result of setBOMInformations, which is True whenever that
    ''' method returns.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim i As Integer

        Dim strEvents() As String = Nothing
        ResetShapeBehavior(objShape)

        Dim objHistoryPart As Object
        Dim objShapes As Object
        Dim objHistoryShape As Object
        Dim iShapeCount As Integer

        m_objShapePart = objShape

        Dim sUti As Object
        sUti = New ICAOCommon.SceneUtils
        objHistoryPart = sUti.GetShapeHistory(objShape)
        objShapes = objHistoryPart.Shapes
        iShapeCount = objShapes.Count

        ' Deleting from the last index down keeps the remaining indices valid while items are
        ' removed.
        For i = iShapeCount To 1 Step -1
            objHistoryShape = objShapes.Item(i)
            If Not objHistoryShape Is Nothing Then
                sUti.DeleteShape(objHistoryShape)
            End If
        Next

        sUti = Nothing

        ' The geometry is built before SetSpringBehavior and the BOM write, so both act on the
        ' finished shape.
        Me.CreateComponent()
        m_objShapePart.Page.Update()

        'set behavoir for restore
        SetSpringBehavior(m_objShapePart, CLASS_ID)

        CreateInPart = setBOMInformations(m_objShapePart)

    End Function
#End Region

    ''' <summary>
    ''' Writes the name, BOM fields, custom properties, stored variables and material onto objShape,
    ''' which also becomes m_objShapePart. Returns True on completion; failures outside the material
    ''' block propagate to the caller.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim sPartComment As String = ""
        Dim sPartString As String = ""


        m_objShapePart = objShape


        Dim cIZPart As interop.ICApiIronCAD.IZPart
        Dim cPartPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim cPartProp As interop.ICApiIronCAD.IZPartProperty

        '--------
        'set BOM infos
        '--------

        'set part name
        Dim sPartName As String = m_strPartNumber
        ' The part name is the part number, or the description when PartNameUsingDescr is set. An
        ' empty name leaves the shape and its links unrenamed.
        If m_bSetPartNameUsingDescr Then
            sPartName = m_strDescr
        End If

        If sPartName <> "" Then
            'set name of occurrence
            m_objShapePart.name = sPartName

            'rename all occurrences
            Dim objLinks As Object
            ' Every link of the shape gets the same name, so all occurrences match.
            objLinks = m_objShapePart.Links
            If Not objLinks Is Nothing Then
                For i As Integer = 1 To objLinks.Count
                    objLinks.Item(i).Name = sPartName
                Next
            End If

        End If

        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)

        cIZPart = m_cIZElement
        cIZPart.BOMDescription = m_strDescr
        cIZPart.BOMPartNumber = m_strPartNumber
        cIZPart.IncludedInBOM = m_bAddToBOM

        ' An empty list gets 26 slots, so the four standard entries below have room.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(25)
        End If

        cPartPropMgr = m_cIZElement(True)
        ' The loop bound is read once, so the loop runs once per existing property and removes the
        ' entry at position 1 each time. This empties the list before the new properties are
        ' added.
        For i As Integer = 1 To cPartPropMgr.Count
            cPartPropMgr.RemoveAt(1)
        Next
        'fill new props
        cPartPropMgr.AddCustomProp(My.Resources.CUSTOM_WIREDIAM, m_Dw, True)
        cPartPropMgr.AddCustomProp(My.Resources.CUSTOM_COILDIAM, m_D, True)
        cPartPropMgr.AddCustomProp(My.Resources.CUSTOM_PITCH, m_s, True)
        cPartPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        ' Slots 0, 1, 2 and 3 always receive the four standard properties, in the order they are
        ' read back.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_WIREDIAM
        m_tDCustoms(0).strValue = m_Dw

        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_COILDIAM
        m_tDCustoms(1).strValue = m_D

        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_PITCH
        m_tDCustoms(2).strValue = m_s

        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(3).strValue = m_strMaterial

        ' Entries with a standard title are skipped because those were written above. Any other
        ' entry is written only when it has both a title and a value.
        If m_tDCustoms Is Nothing = False Then
            If m_tDCustoms.Length > 0 Then
                For i As Integer = 0 To m_tDCustoms.Length - 1
                    If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_WIREDIAM And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_COILDIAM And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PITCH And _
                        m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL Then

                        If m_tDCustoms(i).strTitle <> "" And m_tDCustoms(i).strValue <> "" Then
                            cPartPropMgr.AddCustomProp(CStr(m_tDCustoms(i).strTitle), CStr(m_tDCustoms(i).strValue), True)
                        End If
                    End If
                Next i
            End If
        End If

        ' Stores the dimensions and flags in the shape's variable component, using the slot layout
        ' shown in SetData.
        SetData(m_objShapePart)

        'Set Spring material
        Try         'Try to set material - (older API versions don't implement it)
            ' The current density is read before SetMaterialName so it can be written back when no
            ' density is set here. Any failure in this block is swallowed.
            cPartProp = m_cIZElement
            Dim tempDensity As Double = cPartProp.MassDensity
            Try
                ' Val reads the leading number of ApiVersion, so the material name is set only
                ' from version 10 on. A failure here still lets the density be written.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then cPartProp.SetMaterialName(m_strMaterial, False)
            Catch ex As Exception
            End Try
            ' A density of 7.85 is written as 7850.
            If m_dblDensity > 0 Then
                'Set density value
                cPartProp.MassDensity = m_dblDensity * 1000
            Else : cPartProp.MassDensity = tempDensity
            End If
        Catch ex As Exception
            'nothing to do
        End Try

        m_objShapePart.AuthoredState = m_bAuthoredState

        Return True

    End Function

#Region "Private Functions for BOM"

    'Retrieve funzion -----
    '----------------------
    Private Function GetBOMInformation() As Boolean
        ' Reads the BOM fields, custom properties and material from m_objShapePart into the
        ' fields. Returns False only when resolving the element or reading the BOM fields fails;
        ' failures in the custom-property and material reads are swallowed separately.
        Try
            Dim cIZPart As interop.ICApiIronCAD.IZPart
            Dim cPartPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
            Dim cPartProp As interop.ICApiIronCAD.IZPartProperty

            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)

            cIZPart = m_cIZElement

            'get Part information
            m_strDescr = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM

            'get custom information
            Try
                cPartPropMgr = m_cIZElement(True)
                ' The list always gets at least 26 slots. With more than 25 properties it gets
                ' Count + 6, so 30 properties give 36 slots, and unused slots keep empty titles.
                ReDim m_tDCustoms(25)
                If cPartPropMgr.Count > 25 Then
                    ReDim m_tDCustoms(cPartPropMgr.Count + 5)
                End If

                Dim strTitle As String = ""
                Dim objValue As Object = Nothing
                ' Each property is read by its 0-based index into the array slot with the same
                ' index.
                For i As Integer = 0 To cPartPropMgr.Count - 1
                    strTitle = ""
                    objValue = Nothing
                    cPartPropMgr.GetAt(i, strTitle, objValue)
                    m_tDCustoms(i).strTitle = strTitle
                    ' A property with no value is read as an empty string. The inner Try
                    ' keeps the BOM fields already read.
                    m_tDCustoms(i).strValue = Convert.ToString(objValue)

                Next i

            Catch ex As Exception
                'nothing to do
            End Try

            'get Material infos
            Try
                Dim bMatOverride As Boolean
                cPartProp = m_cIZElement
                ' Only the material name is kept; the override flag is discarded.
                cPartProp.GetMaterialName(m_strMaterial, bMatOverride)
            Catch ex As Exception
                'nothing to do
            End Try

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Components"

    ''' <summary>
    ''' Builds the spring in the shape's history in this order: bottom end, body, top end and two
    ''' recesses, then colour, name suffix and kernel. dPosZ carries the helix angle from one
    ''' segment to the next and dHeight carries the height reached; both are updated by reference,
    ''' so the segments join only when built in this order.
    ''' </summary>
    Private Sub CreateComponent()
        Dim dPosZ As Double

        'Real Height
        Dim dHeight As Double


        Dim objCommand As Object
        Dim objLoft As Object

        objCommand = m_objShapePart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        'Initial Position
        dPosZ = 0
        dHeight = 0

        ' An endless spring skips both end segments and the recesses.
        If Not m_bEndLess Then
            'Create end of spring
            objLoft = objCommand.Shapes(DordaTra.EyeShapeTypes.triLoftShape).Add

            ' Anchor and position are zeroed so the helix coordinates are relative to the part
            ' origin.
            SetShapeAnchorRotation(objLoft, 0, 0, 0, 0)
            SetShapeRotation(objLoft, 0, 0, 0, 0)
            SetShapeAnchorPosition(objLoft, 0, 0, 0)
            SetShapePosition(objLoft, 0, 0, 0)

            Me.CreateSpringEnd(objLoft, dPosZ, dHeight)

            SetSpringBehavior(objLoft, CLASS_ID)

            objLoft.Update()

        End If


        Dim dblHeightReal As Double
        Dim dblHeight As Double
        Dim dblFreeLengthReal As Double
        Dim dblDiameterReal As Double

        'set units 
        Dim sUnit As New ICAOCommon.UnitUtils
        ' The three lengths are converted from millimetres or inches, as the unit flag says, into
        ' the page's system units.
        If Not m_bIsImperial Then
            dblFreeLengthReal = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblHeight = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblDiameterReal = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        Else
            dblFreeLengthReal = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblHeight = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblDiameterReal = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        ' The target height is the compressed length Ln when compression is on and Ln is set, and
        ' the free length L0 otherwise.
        If m_bApplyCompression And m_Ln > 0 Then
            dblHeightReal = dblFreeLengthReal
        Else : dblHeightReal = dblHeight
        End If

        ' In fast mode the body is a tube starting at dHeight. dHeight is then set to the target
        ' height minus the bottom end's height, which is where the top end starts. For an endless
        ' spring dHeight is 0 and becomes the full target height.
        If m_bFastMode Then
            CreateSpringBodyFast(m_objShapePart, dHeight)
            dHeight = dblHeightReal - dHeight
        Else
            'Create main Spring body
            objLoft = objCommand.Shapes(DordaTra.EyeShapeTypes.triLoftShape).Add

            SetShapeAnchorRotation(objLoft, 0, 0, 0, 0)
            SetShapeRotation(objLoft, 0, 0, 0, 0)
            SetShapeAnchorPosition(objLoft, 0, 0, 0)
            SetShapePosition(objLoft, 0, 0, 0)

            ' On return, dHeight holds the body's top and dPosZ its last angle.
            Me.CreateSpringBody(objLoft, dPosZ, dHeight)

            SetSpringBehavior(objLoft, CLASS_ID)

            objLoft.Update()
        End If

        If Not m_bEndLess Then
            'Create end of spring
            objLoft = objCommand.Shapes(DordaTra.EyeShapeTypes.triLoftShape).Add

            SetShapeAnchorRotation(objLoft, 0, 0, 0, 0)
            SetShapeRotation(objLoft, 0, 0, 0, 0)
            SetShapeAnchorPosition(objLoft, 0, 0, 0)
            SetShapePosition(objLoft, 0, 0, 0)

            Me.CreateSpringEnd(objLoft, dPosZ, dHeight)

            SetSpringBehavior(objLoft, CLASS_ID)

            objLoft.Update()

            ' Subtracts a cylinder wider than the coil at each end, each with an extent of minus
            ' half a wire diameter. One sits at z 0 and the other half a wire diameter above the
            ' top, so the end coils are trimmed.
            Me.CreateRecess(m_objShapePart, 0, -dblDiameterReal / 2)
            Me.CreateRecess(m_objShapePart, dHeight + dblDiameterReal / 2, -dblDiameterReal / 2)

        End If


        ' Set composite's AuthoredState flag
        m_objShapePart.AuthoredState = m_bAuthoredState

        Dim sModString As String
        ' This suffix is added to the name while the spring is shown compressed and removed
        ' otherwise.
        sModString = My.Resources.SN_ON & My.Resources.SN_COMPRESSION

        ' A compressed spring turns red and gets the suffix once, because InStr checks for it
        ' first. An unloaded spring gets the light colour and loses the suffix.
        If m_bApplyCompression And m_Ln > 0 Then
            ' Color of under compression
            SetColorToPart(m_objShapePart, RGB(255, 0, 0))
            ' add ON STATIC in name
            If InStr(1, m_objShapePart.Name, sModString) = 0 Then
                m_objShapePart.Name = m_objShapePart.Name + sModString
            End If

        Else
            ' Color of unloaded
            SetColorToPart(m_objShapePart, &HC6D3E6)
            ' remove ON STATIC in name
            m_objShapePart.Name = Replace(m_objShapePart.Name, sModString, "")

        End If

        ' The kernel follows UseACIS, which GetData reads back from the shape's current kernel.
        If m_bUseACIS Then
            m_objShapePart.KernelType = DordaTra.EyeShapeKernelTypes.triACIS
        Else
            m_objShapePart.KernelType = DordaTra.EyeShapeKernelTypes.triParaSolid
        End If

        m_objShapePart.Page.Update()

    End Sub

    ''' <summary>
    ''' Builds one end coil above dblHeight. The pitch is the wire diameter plus one two-hundredth
    ''' of it, so adjacent turns almost touch, and the segment rises twelve eighth-turn steps, a
    ''' turn and a half. On return, dblHeight holds the top that CreateHelix actually reached and
    ''' dblAngle the final angle.
    ''' </summary>
    Private Sub CreateSpringEnd(ByVal objLoft As Object, ByRef dblAngle As Double, ByRef dblHeight As Double)
        Dim dblRadius As Double
        Dim dblSectionDiameter As Double
        Dim dblPosZEnd As Double
        Dim dblHeightEnd As Double
        Dim dblPitchEnd As Double
        Dim dblHeightMax As Double

        'Set units
        Dim sUnit As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        Else
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        objLoft.Name = "SpringEnd"

        ' Example with Dw 2: end pitch 2.01, step 0.25125, and a rise of 12 steps, 3.015.
        dblHeightEnd = dblSectionDiameter + dblSectionDiameter / 200
        dblPitchEnd = dblHeightEnd / 8
        dblPosZEnd = dblPitchEnd * 12
        dblHeightMax = dblPosZEnd + dblHeight

        ' The section centres lie on radius (D - Dw) / 2: D 10 with Dw 2 gives 4.
        CreateHelix(objLoft, dblRadius / 2 - dblSectionDiameter / 2, dblSectionDiameter, dblHeightEnd, dblHeight, dblHeightMax, dblAngle, m_bReverseDir)
        dblHeight = dblHeightMax
    End Sub

    ''' <summary>
    ''' Builds the main coil between the ends. The target height, held in dblPitch, is Ln or L0 less
    ''' one end rise, or less Dw when endless. The per-turn rise passed to CreateHelix, held in
    ''' dblFreeLength, is s, or under compression Ln divided by the turn count L0 / s rounded.
    ''' </summary>
    Private Sub CreateSpringBody(ByVal objLoft As Object, ByRef dblAngle As Double, ByRef dblHeight As Double)
        Dim dblRadius As Double
        Dim dblSectionDiameter As Double
        Dim dblPitch As Double
        Dim dblFreeLength As Double
        Dim dblPosZEnd As Double
        Dim dblHeightEnd As Double
        Dim dblPitchEnd As Double
        Dim dblUnderCompressionFreeLength As Double
        Dim dblUnderCompressionPitch As Double
        Dim intN As Integer

        Dim sUnit As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        objLoft.Name = "SpringBody"

        'Calculate spring geometry
        If m_bApplyCompression And m_Ln > 0 Then
            ' Example: L0 50, s 5 and Ln 30 give 10 turns at a rise of 3 each instead of 5. CInt
            ' rounds halves to even.
            intN = CInt(dblFreeLength / dblUnderCompressionPitch)
            dblPitch = dblUnderCompressionFreeLength
            dblFreeLength = dblUnderCompressionFreeLength / intN
        Else
            dblPitch = dblFreeLength
            dblFreeLength = dblUnderCompressionPitch
        End If

        If Not m_bEndLess Then
            ' Here the end rise uses Dw / 20: Dw 2 gives 2.1, a step of 0.2625 and a rise of 3.15,
            ' so an uncompressed spring with L0 50 gets a body target of 46.85.
            dblHeightEnd = dblSectionDiameter + dblSectionDiameter / 20
            dblPitchEnd = dblHeightEnd / 8
            dblPosZEnd = dblPitchEnd * 12
            dblPitch = dblPitch - dblPosZEnd
        Else
            dblPosZEnd = 0
            dblPitch = dblPitch - dblSectionDiameter
        End If

        ' The helix runs from dblHeight, the top of the bottom end, up to the target; dblHeight
        ' then takes the height actually reached.
        CreateHelix(objLoft, dblRadius / 2 - dblSectionDiameter / 2, dblSectionDiameter, dblFreeLength, dblHeight, dblPitch, dblAngle, m_bReverseDir)
        dblHeight = dblPitch
    End Sub

    ''' <summary>
    ''' Builds the body as a straight tube instead of a helix. The ring profile has outer diameter D
    ''' + Dw and inner diameter D - Dw, extruded from dPosZ: D 10 with Dw 2 gives 12 and 8.
    ''' </summary>
    Private Function CreateSpringBodyFast(ByVal objParent As Object, ByVal dPosZ As Double) As Object
        Dim dblRadius As Double
        Dim dblOSectionDiameter As Double
        Dim dblISectionDiameter As Double
        Dim dblPitch As Double
        Dim dblFreeLength As Double
        Dim dblPosZEnd As Double
        Dim dblHeightEnd As Double
        Dim dblPitchEnd As Double
        Dim dblUnderCompressionFreeLength As Double
        Dim dblUnderCompressionPitch As Double

        Dim Sphere As Object
        Dim Profile As Object
        Dim Circle1 As Object
        Dim Circle2 As Object
        Dim objCommand As Object

        Dim sUnit As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblOSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        Else
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblOSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        End If

        dblISectionDiameter = dblRadius + dblOSectionDiameter * 1

        'Calculate spring geometry
        If m_bApplyCompression And m_Ln > 0 Then
            dblPitch = dblUnderCompressionFreeLength
        Else
            dblPitch = dblFreeLength
        End If

        If Not m_bEndLess Then
            dblHeightEnd = dblOSectionDiameter + dblOSectionDiameter / 20
            dblPitchEnd = dblHeightEnd / 8
            dblPosZEnd = dblPitchEnd * 12
            ' The tube length is the target height less one end rise and the start height dPosZ.
            ' An endless spring starts at 0 and loses one wire diameter instead.
            dblFreeLength = dblPitch - dblPosZEnd - dPosZ
        Else
            dblPosZEnd = 0
            dblFreeLength = dblPitch - dblOSectionDiameter
        End If

        objCommand = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        'Create main Spring body
        Sphere = objCommand.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        Sphere.Name = "SpringBodyFast"
        SetShapeAnchorPosition(Sphere, 0, 0, 0)
        InitializeSizebox(Sphere, dblISectionDiameter, dblISectionDiameter, dblFreeLength)
        SetShapePosition(Sphere, 0, 0, dPosZ)
        Profile = Sphere.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
        ' The two concentric circles in one profile form the ring.
        Circle1 = Profile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        Circle1.SetStartPoint(0, 0)
        Circle1.AddEllipse(0, 0, dblISectionDiameter / 2)
        Circle2 = Profile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        Circle2.AddEllipse(0, 0, dblISectionDiameter / 2 - dblOSectionDiameter)
        ' Edit handles are switched off on the sweep; the recess does the same.
        Sphere.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1).Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        Sphere.Update()

        Sphere.ResetSizeBox()

        Return Sphere

    End Function

    ''' <summary>
    ''' Adds a cylinder of diameter D + 2 Dw at height dPosZ with extent dHeight, set to subtract
    ''' from the spring.
    ''' </summary>
    Private Function CreateRecess(ByVal objParent As Object, ByVal dPosZ As Double, ByVal dHeight As Double) As Object
        Dim dblOuterDiameter As Double
        Dim dblRadius As Double
        Dim dblSectionDiameter As Double
        Dim dblFreeLength As Double
        Dim dblUnderCompressionFreeLength As Double
        Dim dblUnderCompressionPitch As Double

        Dim objRecess As Object
        Dim objCommand As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objSweep As Object
        Dim objSolid As Object

        Dim sUnit As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dblRadius = sUnit.ConvertUnits(m_objShapePart.page, m_D, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblSectionDiameter = sUnit.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_L0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionFreeLength = sUnit.ConvertUnits(m_objShapePart.page, m_Ln, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dblUnderCompressionPitch = sUnit.ConvertUnits(m_objShapePart.page, m_s, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        dblOuterDiameter = dblRadius + dblSectionDiameter * 2

        objCommand = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        'Create recess body
        objRecess = objCommand.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        objRecess.Name = "Recess"
        SetShapeAnchorPosition(objRecess, 0, 0, 0)
        InitializeSizebox(objRecess, dblOuterDiameter, dblOuterDiameter, dHeight)
        SetShapePosition(objRecess, 0, 0, dPosZ)
        objSweep = objRecess.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objSweep.Profile
        objCircle = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objCircle.SetStartPoint(0, 0)
        objCircle.AddEllipse(0, 0, dblOuterDiameter / 2)
        objSolid = objRecess.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objSolid.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        ' The subtract operation makes the cylinder cut the coil instead of adding material.
        objSolid.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

        objRecess.Update()

        objRecess.ResetSizeBox()

        Return objRecess

    End Function

    ''' <summary>
    ''' Lofts circular sections along a helix, one section every 45 degrees (negative when
    ''' reversed), each rising dPitch / 8, so one full turn rises dPitch. The first section sits at
    ''' dHelixZ and sections are added until dHeightMax is reached. The last profile then goes one
    ''' step past the last inserted section, so the final height is at least the requested one and
    ''' less than one step above it. dHeightMax and dAngle return that height and angle, so the next
    ''' segment continues from there.
    ''' </summary>
    Private Function CreateHelix(ByVal objLoft As Object, ByVal dRadius As Double, ByVal dSectionDiameter As Double, ByVal dPitch As Double, ByVal dHelixZ As Double, ByRef dHeightMax As Double, ByRef dAngle As Double, ByVal bReversed As Boolean) As Object
        Dim dAngleStep As Double
        Dim dHelixStep As Double
        Dim dAngleRadians As Double
        Dim dXProfile As Double
        Dim dYProfile As Double

        Dim objProfile As Object
        Dim objCommand As Object
        Dim objLoftCommand As Object

        'Set Angle step
        dAngleStep = 45
        If bReversed Then dAngleStep = -45

        'Set the size box according to the radius
        InitializeSizebox(objLoft, dRadius * 2 + dSectionDiameter, dRadius * 2 + dSectionDiameter, dHeightMax)

        'Get the loft section command
        objCommand = objLoft.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)

        'Add initial profile
        Dim loftSect As Object
        'Loft arc
        loftSect = objCommand.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add

        Dim objSketch As Object
        objSketch = loftSect.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add


        ' Converts degrees to radians; the section centre lies on a circle of radius dRadius
        ' around the Z axis.
        dAngleRadians = Math.PI / 180 * dAngle

        dYProfile = dRadius * Math.Sin(dAngleRadians)
        dXProfile = dRadius * Math.Cos(dAngleRadians)

        'Draw the first initial circle
        drawCircle(loftSect, (dXProfile), (dYProfile), (dHelixZ), dSectionDiameter, dAngle)

        ' Create and initializes last profile
        objProfile = objCommand.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add
        ' The last profile is first placed at dHeightMax with the start angle; after the loop it
        ' is moved to its real place.
        objSketch = objProfile.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add

        drawCircle(objProfile, dXProfile, dYProfile, dHeightMax, dSectionDiameter, dAngle)

        'Add this part
        objLoftCommand = objLoft.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)

        'Loop the profile for all the steps
        Dim iStep As Integer = 2
        Dim objStep As Object
        Dim dHelixStep1 As Double

        ' Eight height steps per turn, matching the 45-degree angle step.
        dHelixStep = dPitch / 8
        dHelixStep1 = dHelixZ + dHelixStep

        Do
            ' Calculate the angle and step
            dAngle = dAngle + dAngleStep
            ' Angles wrap only above 360; a reversed spring runs into negative angles, which sine
            ' and cosine accept.
            If dAngle > 360 Then
                dAngle = dAngle - 360
            End If
            dAngleRadians = Math.PI / 180 * dAngle

            dYProfile = dRadius * Math.Sin(dAngleRadians)
            dXProfile = dRadius * Math.Cos(dAngleRadians)

            ' Each new section is inserted at position iStep, after the sections added so far.
            objStep = objLoftCommand.InsertSection(iStep)

            drawCircle(objStep, dXProfile, dYProfile, dHelixStep1, dSectionDiameter, dAngle)

            iStep += 1
            ' The test comes at the end of the loop, so at least one section is inserted even when
            ' dHeightMax is at or below the first step.
            dHelixStep1 = dHelixStep1 + dHelixStep

        Loop While dHelixStep1 < dHeightMax

        ' Calculate the last angle and height
        dAngle = dAngle + dAngleStep
        If dAngle > 360 Then
            dAngle = dAngle - 360
        End If
        dAngleRadians = Math.PI / 180 * dAngle
        dYProfile = dRadius * Math.Sin(dAngleRadians)
        dXProfile = dRadius * Math.Cos(dAngleRadians)
        ' The last profile moves one more angle step and up to dHelixStep1, the first height not
        ' below dHeightMax.
        setProfilePosition(objProfile, (dXProfile), (dYProfile), dHelixStep1, dAngle)

        ' Save new height
        dHeightMax = dHelixStep1

        'Match the sections
        For i As Integer = 1 To iStep

            ' After the loop, iStep is the last profile's index, so 1 to iStep covers the first
            ' profile, every inserted section and the last profile.
            objStep = objCommand.Shapes.Item(i)

            Dim objLinkSec As Object
            objLinkSec = objStep.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)

            objLinkSec.SetMatchPoint(i, 1)

        Next

        'Create the path line of the spring
        If objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then
            ' Get Helix Profile
            objProfile = objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        Else
            ' A straight line from 0 to the final height is drawn in the loft's profile sketch; an
            ' existing profile is reused when there is one.
            objProfile = objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Add
        End If

        objSketch = objProfile.Profile
        Dim objSketchLine As Object = objSketch.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objSketchLine.SetStartPoint(0, 0)
        objSketchLine.AddLineTo(0, dHeightMax)

    End Function
#End Region

    ''' <summary>
    ''' Places one loft section. The profile is turned 90 degrees about X and then by angle about Z,
    ''' the combined rotation is converted to axis and angle for SetShapeRotation, the profile is
    ''' moved to (x, Y, Z), and it gets a closed circle of diameter SDiam centred on its origin.
    ''' </summary>
    Private Sub drawCircle(ByVal objProfile As Object, ByVal x As Double, ByVal Y As Double, ByVal Z As Double, ByVal SDiam As Double, ByVal angle As Double)
        ' Draw single section
        Dim mRotX As New ICAOCommon.ICMatrix4d  'Create a new instance of the ICMatrix4d class
        Dim mRotZ As New ICAOCommon.ICMatrix4d  'Create a new instance of the ICMatrix4d class
        mRotX.SetRotation(1, 90, False)         'Set rotation for 90 degrees around the X axis
        mRotZ.SetRotation(3, angle, False)      'Set rotation for angle degrees around the Z axis
        mRotX.MultiplySelfByMatrix(mRotZ)       'Multiply internal matrix for subsequent matrix

        Dim objCircle As Object  'Declare an object to hold the freecircle shape
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double
        Dim dAngle As Double


        'Set the matrix as rotation to the objshape
        mRotX.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)   'Retrieve the axis and angle as double
        SetShapeRotation(objProfile, dAxisX, dAxisY, dAxisZ, dAngle)          'Set the rotation string on the shape by passing the axis and angle

        'Set translations
        SetShapePosition(objProfile, x, Y, Z)  'Translate to the new point

        ' Create circle section
        objCircle = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        ' The start point lies on the circle itself, half a diameter along the sketch X axis.
        objCircle.SetStartPoint(SDiam / 2, 0)
        objCircle.AddEllipse(0, 0, SDiam / 2)
        objCircle.Closed = True

    End Sub
    ''' <summary>
    ''' Applies the same rotation and translation as drawCircle but adds no path; it moves the last
    ''' profile, which already has its circle.
    ''' </summary>
    Private Sub setProfilePosition(ByVal objProfile As Object, ByVal x As Double, ByVal Y As Double, ByVal Z As Double, ByVal angle As Double)
        ' Draw single section
        Dim mRotX As New ICAOCommon.ICMatrix4d  'Create a new instance of the ICMatrix4d class
        Dim mRotZ As New ICAOCommon.ICMatrix4d  'Create a new instance of the ICMatrix4d class
        mRotX.SetRotation(1, 90, False)         'Set rotation for 90 degrees around the X axis
        mRotZ.SetRotation(3, angle, False)      'Set rotation for angle degrees around the Z axis
        mRotX.MultiplySelfByMatrix(mRotZ)       'Multiply internal matrix for subsequent matrix

        Dim dAngle As Double
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double

        'Set the matrix as rotation to the objshape
        mRotX.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)   'Retrieve the axis and angle as double
        SetShapeRotation(objProfile, dAxisX, dAxisY, dAxisZ, dAngle)          'Set the rotation string on the shape by passing the axis and angle

        'Set translations
        SetShapePosition(objProfile, x, Y, Z)  'Translate to the new point
    End Sub

    ''' <summary>
    ''' Writes the spring into the shape's first variable component, adding one when none exists.
    ''' GetData reads the same slots, so a slot number has to change in both methods. Booleans pass
    ''' through CInt, so True is written as -1 and False as 0.
    ''' </summary>
    Public Sub SetData(ByVal objShape As Object)
        ' Initialize Component
        Dim objComp As Object       'Declare an object to hold the shape

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            'Add a Variable Component to the shape
            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else : objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Name slots 0 and 1 label the shape; GetData reads back only slot 2.
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "ProSprings.SpringCompression"

        objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode

        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = m_Dw
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = m_D
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = m_Dd
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = m_De
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = m_L0
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = m_s
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = m_F1
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_F2
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_Fn
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15).Value = m_L1
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value = m_L2
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).Value = m_Ln
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value = m_S1
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).Value = m_S2
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).Value = m_Sn

        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value = CInt(m_bFastMode)
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 31).Value = CInt(m_bReverseDir)
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 32).Value = CInt(m_bEndLess)
        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 33).Value = CInt(m_bApplyCompression)

        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value = m_iAutoPartNumber

        objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value = CInt(m_bIsImperial)

    End Sub

    ''' <summary>
    ''' Reads the slots written by SetData back into the fields; nothing changes when the shape has
    ''' no variable component. Fields are assigned directly, so the setter checks and derived values
    ''' are bypassed.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        Dim objComp As Object       'Declare an object to hold the shape

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            m_strDesCode = objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
            m_Dw = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
            m_D = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            m_Dd = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
            m_De = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
            m_L0 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
            m_s = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
            m_F1 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
            m_F2 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
            m_Fn = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value
            m_L1 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15).Value
            m_L2 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value
            m_Ln = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).Value
            m_S1 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value
            m_S2 = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).Value
            m_Sn = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).Value

            ' Non-zero numbers convert to True, so the -1 that SetData wrote reads back as True.
            m_bFastMode = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value
            m_bReverseDir = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 31).Value
            m_bEndLess = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 32).Value
            ' The type is not stored: it is the dialog's type index, 1 for an endless spring.
            m_lIDType = If(m_bEndLess, 1, 0)
            m_bApplyCompression = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 33).Value

            m_iAutoPartNumber = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value


            m_bIsImperial = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value

            ' Authored state and kernel are read from the shape itself, not from the variables.
            m_bAuthoredState = objShape.AuthoredState

            If objShape.KernelType = DordaTra.EyeShapeKernelTypes.triACIS Then
                m_bUseACIS = True
            Else
                m_bUseACIS = False
            End If

        End If

    End Sub
End Class
End Namespace
