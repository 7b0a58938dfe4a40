' Wraps a parametric profile part in the host CAD scene as a COM-visible component and holds its
' length, taper, material and bill-of-materials settings as properties. On construction, GetData
' reads the part. If that succeeds, taper info is read from the first listed shape and BOM
' information is loaded; if it fails, the shape reference is cleared. PreUpdate and DblClick both
' resolve the host application, verify the license and reload the data. PreUpdate then pushes
' length, positions, BOM data and connectors back into the shapes, while DblClick opens an editing
' dialog bound to this instance. Create adds a new compound shape under a parent and fills it
' through CreateInPart.
Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinListView
Imports System
Imports System.Internal
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Math
Imports System.Double
Imports interop.ICApiIronCAD
Imports DordaTra
Imports System.Array
Imports System.Drawing.Imaging
Imports System.IO
Imports Infragistics.Win.Misc

Imports System.ComponentModel.ReferenceConverter
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports ICAOCommon

<ClassInterface(ClassInterfaceType.None), Guid("C0CD8BB4-66E9-4B4E-ACEF-80F70EBCE132"), ProgId("SelreZo.SelreZo")>
Partial Public Class SelreZo

    ''' <summary>
    ''' Create assigns GenerateUniqueID to this only while it is still 0, so an ID set beforehand
    ''' through CompUniqueID is kept.
    ''' </summary>
    Dim m_lngCompID As Long     'Unique ID for IPRO Component
    Dim m_dblL As Double    'Length
    Dim m_bUseDecimalInLen As Boolean
    ''' <summary>
    ''' PreUpdate rounds the length to this many decimals only when the value is 0 or more, so a
    ''' negative value turns rounding off.
    ''' </summary>
    Dim m_iNumOfDecimals As Integer   'Num of decimals

    ''' <summary>
    ''' Start and end taper values are only stored and returned in this class; after a successful
    ''' read the constructors pass the first shape of the list to getTaperReshapeInfo.
    ''' </summary>
    Dim m_dStartTaperAngle As Double
    Dim m_iStartTaperOrientation As Integer
    Dim m_dEndTaperAngle As Double
    Dim m_iEndTaperOrientation As Integer

    Dim m_strMatCode As String  'Material code (Steel)
    Dim m_strFileMaterial As String  'Material code from file (if company is in Steel group)
    'Description
    Dim m_strDesCode As String

    Dim m_strPartNumber As String   'Part number
    Dim m_strDescription As String  'Description
    Dim m_bAddToBOM As Boolean      'Add to BOM
    Dim m_bUsePNPrefix As Boolean   'Use prefix to part number
    Dim m_strPNPrefix As String     'Part number prefix
    Dim m_iAutoPartNumber As Integer    'Auto part number
    Dim m_bSetPartNameUsingDescr As Boolean    'Set part name using parts description

    Dim m_tDCustoms() As tCustomData        'Custom data
    ''' <summary>
    ''' Create multiplies this by 1000 before writing the part's mass density, so 7.85 becomes 7850.
    ''' </summary>
    Dim m_dblDensity As Double      'Part density
    ''' <summary>
    ''' Set to True by the constructors and DblClick when the element reports two or more
    ''' connectors; none of them sets it back to False, so only the property setter clears it.
    ''' </summary>
    Dim m_bCreateConnectors As Boolean

    ''' <summary>
    ''' Replaced by Update, PreUpdate, DblClick and Create with the shape they work on, and set to
    ''' Nothing by a constructor whose GetData fails.
    ''' </summary>
    Dim m_objShapePart As Object        'Part to serve as script input/output
    ''' <summary>
    ''' When this is Nothing, the one-argument constructor and DblClick derive it from the shape
    ''' through XformShapeToIZElement; the two-argument constructor takes it as passed.
    ''' </summary>
    Dim m_cIZElement As IZElement

    Dim m_strProfileModelName As String
    Dim m_strGroupName As String
    Dim m_strActiveIShapeName As String

    ''' <summary>
    ''' Holds the shapes that PreUpdate walks; the constructors index item 0 after GetData returns
    ''' True, so a successful read must leave at least one entry here.
    ''' </summary>
    Dim m_cIShapeList As ArrayList

    ''' <summary>
    ''' Compared with the new length in PreUpdate; only a change larger than 0.1 mm, converted to
    ''' scene units, rewrites the size box heights.
    ''' </summary>
    Dim m_dblPreviousLen As Double

    ''' <summary>
    ''' Leaves every field at its default, so a later Create sees ID 0 and generates a new one.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' With Option Strict Off, assigning the element to IZConnectorMgr is converted at run time, so
    ''' the element must also implement that interface.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        Dim bRes As Boolean
        Dim cIZConMgr As IZConnectorMgr
        m_objShapePart = objShapePart
        bRes = GetData(objShapePart)

        If bRes = True Then
            getTaperReshapeInfo(m_cIShapeList(0))
            GetBOMInformation()

            If m_cIZElement Is Nothing Then m_cIZElement = XformShapeToIZElement(m_objShapePart)
            cIZConMgr = m_cIZElement
            If cIZConMgr.GetConnectorsCount >= 2 Then m_bCreateConnectors = True
        Else
            ' After a failed read, ShapePart returns Nothing.
            m_objShapePart = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Follows the same sequence as the one-argument constructor, except that the element comes
    ''' from the caller and is not derived from the shape.
    ''' </summary>
    Public Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
        Dim bRes As Boolean
        Dim cIZConMgr As IZConnectorMgr

        m_cIZElement = cIZElement
        m_objShapePart = objShapePart

        bRes = GetData(objShapePart)
        If bRes = True Then
            getTaperReshapeInfo(m_cIShapeList(0))
            GetBOMInformation()

            cIZConMgr = m_cIZElement
            If cIZConMgr.GetConnectorsCount >= 2 Then m_bCreateConnectors = True
        Else
            m_objShapePart = Nothing
        End If
    End Sub

    ReadOnly Property ISHapeList() As ArrayList
        Get
            Return m_cIShapeList
        End Get
    End Property

    Property CreateConnectors() As Boolean
        Get
            Return m_bCreateConnectors
        End Get
        Set(ByVal bCreateConn As Boolean)
            m_bCreateConnectors = bCreateConn
        End Set
    End Property

    Property ProfilModelName() As String
        Get
            ProfilModelName = m_strProfileModelName
        End Get
        Set(ByVal Value As String)
            m_strProfileModelName = Value
        End Set
    End Property
    Property ActiveIShapeName() As String
        Get
            ActiveIShapeName = m_strActiveIShapeName
        End Get
        Set(ByVal Value As String)
            m_strActiveIShapeName = Value
        End Set
    End Property
    Property ProfilGroup() As String
        Get
            ProfilGroup = m_strGroupName
        End Get
        Set(ByVal Value As String)
            m_strGroupName = Value
        End Set
    End Property
    Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property
    Property StartTaperAngle() As Double
        Get
            StartTaperAngle = m_dStartTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dStartTaperAngle = Value
        End Set
    End Property
    Property EndTaperAngle() As Double
        Get
            EndTaperAngle = m_dEndTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dEndTaperAngle = Value
        End Set
    End Property
    Property StartTaperOrientation() As Integer
        Get
            StartTaperOrientation = m_iStartTaperOrientation
        End Get
        Set(ByVal Value As Integer)
            m_iStartTaperOrientation = Value
        End Set
    End Property
    Property EndTaperOrientation() As Integer
        Get
            EndTaperOrientation = m_iEndTaperOrientation
        End Get
        Set(ByVal Value As Integer)
            m_iEndTaperOrientation = Value
        End Set
    End Property

    ReadOnly Property ShapePart() As Object
        Get

            ShapePart = m_objShapePart
        End Get
    End Property
    ReadOnly Property IZElementPart() As Object
        Get

            IZElementPart = m_cIZElement
        End Get
    End Property

    Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    Property Length() As Double
        Get
            Length = m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property
    Property Material() As String
        Get
            Material = m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property
    Property FileMaterial() As String
        Get
            FileMaterial = m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property
    Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property
    Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property
    Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property
    Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property
    Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    Property UseDecimalInLen() As Boolean
        Get
            UseDecimalInLen = m_bUseDecimalInLen
        End Get
        Set(ByVal Value As Boolean)
            m_bUseDecimalInLen = Value
        End Set
    End Property
    Property NumOfDecimalInLen() As Integer
        Get
            NumOfDecimalInLen = m_iNumOfDecimals
        End Get
        Set(ByVal Value As Integer)
            m_iNumOfDecimals = Value
        End Set
    End Property

    Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            ' Values of 0 or below are ignored and the previous density stays; this also keeps
            ' Create from writing a non-positive mass density.
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the shape and runs its Update between DisableUpdateEvent and EnableUpdateEvent; keep
    ''' those two calls paired around Update.
    ''' </summary>
    Public Sub Update(ByVal objShape As Object)

        m_objShapePart = objShape
        DisableUpdateEvent(objShape)

        objShape.Update()

        EnableUpdateEvent(objShape)

    End Sub

    ''' <summary>
    ''' Verifies the license without messages and reloads the data. Only when both GetData and
    ''' GetBOMInformation succeed does it write length, positions, BOM data and connectors back,
    ''' then update the part.
    ''' </summary>
    Public Sub PreUpdate(ByVal objShape As Object)
        Dim i As Integer
        Dim cIShape As Object
        Dim objComp As Object
        Dim objSizebox As Object
        Dim dPosX As Double
        Dim dPosY As Double
        Dim dPosZ As Double
        Dim s As Integer

        Dim cLic As IPROMain.IPROLic
        Dim lRet As Long
        Dim bOK As Boolean
        Dim retval As Long

        cLic = New IPROMain.IPROLic

        Dim app As Object, a As IZBaseApp
        a = Nothing
        ' Each lookup sits in its own Try, so a host without ZIronCADApp falls through to
        ' ZInovateApp; if both fail, a stays Nothing and is passed on to the license check as it
        ' is.
        Try
            app = objShape.application
            a = app.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If a Is Nothing Then
                a = app.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' In the add-in build the host is asked for the license type, and both Full and Trial
        ' count as valid; any other result leaves bOK False. Other builds read the license file
        ' from the application folder.
        If cLic.IsIronCADAddinVersion = True Then
            'this is IC AddIn version
            cLic.SilentMode = True

            Select Case cLic.VerifyIronCADAddInLicense(a)
                Case IPROMain.IPROLic.LicenseAddinType.NoLicense
                    bOK = False
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bOK = True
            End Select
        Else

            'this is standalone version
            cLic.SilentMode = True
            lRet = cLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", retval)
            ' The license file is accepted only when the difference of the two returned values
            ' equals this fixed constant; any other result leaves the part untouched.
            If (lRet - retval) <> 15061985 Then
                bOK = False
            Else
                bOK = True 'Valid license
            End If
        End If

        If bOK = True Then

            m_objShapePart = objShape
            If GetData(objShape) = True Then

                If GetBOMInformation() = True Then
                    Dim ic_page As IZSceneDoc
                    ic_page = m_cIZElement.OwningDoc

                    ' Math.Round uses round-half-to-even here, so 2.25 with one decimal becomes
                    ' 2.2 and 123.456 becomes 123.5.
                    If m_iNumOfDecimals >= 0 Then
                        m_dblL = Round(m_dblL, m_iNumOfDecimals)
                    End If

                    For i = 0 To m_cIShapeList.Count - 1
                        cIShape = m_cIShapeList(i)
                        objComp = cIShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                        objSizebox = objComp.Variable(EyeSizeboxComponentVariables.triHeight)

                        ' Only heights not driven by an expression are written, and only when the
                        ' length moved by more than 0.1 mm in scene units; in a millimetre scene,
                        ' a previous 100 and a new 100.05 leave the height alone.
                        If objSizebox.Expression = "" Then
                            If Abs(m_dblPreviousLen - m_dblL) > ConvertMMtoScene(m_objShapePart.page, 0.1) Then
                                objComp.Variable(EyeSizeboxComponentVariables.triHeight).Value = m_dblL
                            End If
                        End If

                        ' Each unsuppressed shape overwrites dPosX, dPosY and dPosZ, so the last
                        ' unsuppressed shape in the list wins; if there is none, they stay 0.
                        If cIShape.suppressed = False Then
                            GetShapePosition(cIShape, dPosX, dPosY, dPosZ)
                        End If

                    Next i

                    ' Moves every suppressed shape to the position collected in the first pass, so
                    ' suppressed shapes sit where the last unsuppressed one does.
                    For s = 0 To m_cIShapeList.Count - 1
                        cIShape = m_cIShapeList(s)
                        If cIShape.suppressed = True Then
                            SetShapePosition(cIShape, dPosX, dPosY, dPosZ)
                        End If
                    Next

                    ' The extra parentheses pass the field as an expression, so even a ByRef
                    ' parameter cannot replace m_objShapePart.
                    setBOMInformations((m_objShapePart))
                    UpdateConnectors()
                    ' The part is updated last, after its BOM data and connectors have been set.
                    m_objShapePart.update()

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Opens the edit dialog for the part unless a host dialog is already open or the license check
    ''' fails; unlike PreUpdate, this license check may show messages.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim cLic As IPROMain.IPROLic
        Dim lRet As Long
        Dim bOK As Boolean
        Dim retval As Long
        cLic = New IPROMain.IPROLic

        Dim pid As Integer

        Dim app As Object, a As IZBaseApp
        a = Nothing
        Try
            app = objPart.application
            a = app.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If a Is Nothing Then
                a = app.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' Needs a from the lookups above; the process ID limits the open-dialog check to this host
        ' instance.
        pid = a.GetProcessID


        Dim ocds As New IPROGetICOpenDialogs.GetICOpenWindows


        ' Any open dialog for this process ends the edit without a message.
        If ocds.AreAllDialogsClosed(pid) = False Then
            Exit Sub
        End If


        If cLic.IsIronCADAddinVersion = True Then
            'this is IC AddIn version
            cLic.SilentMode = False

            Select Case cLic.VerifyIronCADAddInLicense(a)
                Case IPROMain.IPROLic.LicenseAddinType.NoLicense
                    bOK = False
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bOK = True
            End Select
        Else

            'this is standalone version
            cLic.SilentMode = False
            lRet = cLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", retval)
            If (lRet - retval) <> 15061985 Then
                bOK = False
            Else
                bOK = True 'Valid license
            End If
        End If

        If bOK = False Then
            Exit Sub
        End If


        Dim bRes As Boolean
        m_objShapePart = objPart
        bRes = GetData(objPart)

        If bRes = True Then
            If GetBOMInformation() = True Then
                Dim cIZConMgr As IZConnectorMgr
                If m_cIZElement Is Nothing Then m_cIZElement = XformShapeToIZElement(m_objShapePart)
                cIZConMgr = m_cIZElement
                If cIZConMgr.GetConnectorsCount >= 2 Then m_bCreateConnectors = True

                Dim dlgCSteels As dlgCustomSteels
                dlgCSteels = New dlgCustomSteels

                Dim appl As Object
                appl = objPart.application

                ' The host window handle is wrapped as the dialog's owner, so the modeless dialog
                ' is owned by the host window.
                Dim h As Integer = appl.hwnd
                Dim win As Win32HWNDWrapper = New Win32HWNDWrapper(New IntPtr(h))

                dlgCSteels.ICPage = m_objShapePart.page
                dlgCSteels.OnEdit = True
                ' The dialog is given this instance and the part; Show returns at once, so
                ' DblClick finishes while the dialog is still open.
                dlgCSteels.ComponentToEdit = Me
                dlgCSteels.PartToEdit = objPart
                dlgCSteels.Show(win)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Adds a compound shape to the parent's shape history, links it to an IZElement, applies
    ''' density and the part setup through CreateInPart, and returns the new shape.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object

        If m_lngCompID = 0 Then m_lngCompID = GenerateUniqueID()

        Dim s As SceneUtils

        s = New ICAOCommon.SceneUtils

        Dim cIShapeHistory As Object

        cIShapeHistory = s.GetShapeHistory(objParent)
        m_objShapePart = cIShapeHistory.Shapes(EyeShapeTypes.triCompoundShape).Add

        m_cIZElement = (XformShapeToIZElement(m_objShapePart))

        Try
            Dim cIZPartProp As IZPartProperty
            cIZPartProp = m_cIZElement
            ' Any exception from the interface cast or the assignment is swallowed, and creation
            ' continues without a density.
            If m_dblDensity > 0.0 Then cIZPartProp.MassDensity = m_dblDensity * 1000.0
        Catch ex As Exception
        End Try

        'set up shape component, add IRONPRO info, custom data, insert the part
        CreateInPart(m_objShapePart)

        s = Nothing

        Create = m_objShapePart
        ' return the shape object
        Exit Function

    End Function


End Class
