' Places and edits parametric library components in the host CAD scene and keeps their settings,
' bill-of-materials data and custom properties in step with a table of standard sizes. DropHook
' handles a newly dropped component, DblClick reopens an existing one and
' OnDragDropModifySelection edits a selected pipe. Each entry point first refuses to run while
' other dialogs of the same process are open, then checks the license, captures the shape, its
' element and its parameter objects, and hands this instance to a dialog. After a drop, a 150 ms
' timer runs OnTimedEvent, which looks up the row whose key columns match the shape's current
' parameters and applies it. Library settings persist in the shape's first variable component
' through SetData and GetData.
Imports interop.ICApiIronCAD
Imports interop.ICApiLibxIronCAD
Imports interop.ICApiMathIronCAD
Imports interop.ICApiToolsIronCAD
Imports interop.ICApiPartShapeEncode
Imports DordaTra
Imports System.Runtime.InteropServices
Imports ICAOCommon


''' <summary>
''' COM-visible class with a fixed Guid and ProgId and no generated class interface. All state lives
''' in instance fields, which the entry points fill and the dialogs then read and change through the
''' instance they receive.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<Guid("D6C76B7F-6028-43db-99B8-97D9E00825A5")> _
<ProgId("IPROLibrary.IPROLibraryActions")> _
Public Class IPROLibraryActions
    ''' <summary>
    ''' Host application object. DropHook, DblClick and OnDragDropModifySelection each set it;
    ''' DropHook also uses it for math utilities and the active document.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp

    ''' <summary>
    ''' Shape being placed or edited; nearly every method reads or changes it, so it must be set
    ''' before they run.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Shape under the drop point, or Nothing when the component was dropped on empty space; it
    ''' decides both norm inheritance in DropHook and whether OnTimedEvent opens the dialog.
    ''' </summary>
    Private m_objHitShape As Object
    Private m_cIZElement As IZElement
    Private m_cIZHitElement As IZElement
    ''' <summary>
    ''' Snapshot of free parameter values, one "objectIndex;position;name ; value" string per
    ''' parameter, filled by GetOriginalParams and read by ResetParameters.
    ''' </summary>
    Private m_strOrgParams() As String   ' Vettore per parametri originali
    ''' <summary>
    ''' Parameter objects of the current shape, filled by GetParamsInShape; ApplyParameterUsingGrid
    ''' falls back to this list when it is passed Nothing, and TerminateClass releases it.
    ''' </summary>
    Private m_cParamArray As ArrayList
    Private m_cHitParamArray As ArrayList
    Private m_bAddToBOM As Boolean
    ''' <summary>
    ''' Part-number mode used by SetBOMInformations: 1 keeps the typed values, 0 regenerates part
    ''' number and description, 2 only the part number, 3 only the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    ''' <summary>
    ''' Stored as the element's MassDensity divided by 1000 and multiplied back when written; for
    ''' example 7850 is held as 7.85.
    ''' </summary>
    Private m_dblDensity As Double
    Private m_bSetPartNameUsingDescr As Boolean

    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strMatCode As String
    Private m_iIDType As Integer
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_strDescrType As String
    Private m_strPNSchema As String
    Private m_strDescrSchema As String
    Private m_strGridPartNumber As String

    Private m_strMainKey As String
    Private m_strSubKey1 As String
    Private m_strSubKey2 As String
    Private m_strSubKey3 As String
    ''' <summary>
    ''' Title/value pairs of the element's custom properties; SetBOMInformations(True) rebuilds the
    ''' properties from the pairs where both title and value are non-empty.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    Private m_strNormaDir As String
    Private m_bAutoredState As Boolean
    Private m_bIsConnected As Boolean
    Private m_bRecordNotFound As Boolean

    ''' <summary>
    ''' Decimal places for lengths: a negative value means no rounding in Update and three places in
    ''' schema expressions. It persists in number slot 7 of the variable component.
    ''' </summary>
    Private m_iNumOfDecimals As Integer
    ''' <summary>
    ''' Unit used for values shown in grids; parameters are converted between this unit and
    ''' millimetres on every read and write.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

    Private Property m_strMatNAME As Object

#Region " Construction "
    ''' <summary>
    ''' Parameterless constructor for COM creation; no shape is attached, so the entry points must
    ''' be used before any other member.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads the stored library settings from the shape. On success it loads BOM data and derives
    ''' the element; when the shape has no variable component, Shape is reset to Nothing so callers
    ''' can detect an unsupported shape.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        MyBase.New()

        m_objShape = objShapePart
        'Get main info for our object
        If (GetData(objShapePart)) Then
            GetBOMInformation()
            If (m_cIZElement Is Nothing) Then
                m_cIZElement = XformShapeToIZElement(m_objShape)
            End If
        Else
            m_objShape = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like the single-argument constructor but keeps the element supplied by the caller, even when
    ''' GetData fails and Shape is cleared.
    ''' </summary>
    Public Sub New(ByVal cIZElement As IZElement, ByVal objShapePart As Object)
        MyBase.New()

        m_cIZElement = cIZElement
        m_objShape = objShapePart
        If (GetData(objShapePart)) Then
            GetBOMInformation()
        Else
            m_objShape = Nothing
        End If
    End Sub
#End Region

#Region " Properties "
    Public Property NumOfDecimalInLen() As Integer
        Get
            Return m_iNumOfDecimals
        End Get
        Set(ByVal Value As Integer)
            m_iNumOfDecimals = Value
        End Set
    End Property

    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    ReadOnly Property Element() As IZElement
        Get
            Return m_cIZElement
        End Get
    End Property

    ReadOnly Property Shape() As Object
        Get
            Return m_objShape
        End Get
    End Property

    ReadOnly Property ICBaseApp() As Object
        Get
            Return m_cIZBaseApp
        End Get
    End Property

    ReadOnly Property HitShape() As Object
        Get
            Return m_objHitShape
        End Get
    End Property

    ReadOnly Property HitIZElement() As IZElement
        Get
            Return m_cIZHitElement
        End Get
    End Property

    Property NormativeDir() As String
        Get
            Return m_strNormaDir
        End Get
        Set(ByVal Value As String)
            m_strNormaDir = Value
        End Set
    End Property

    Property AuthoredState() As Boolean
        Get
            Return m_bAutoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoredState = Value
        End Set
    End Property

    Property IsConnected() As Boolean
        Get
            Return m_bIsConnected
        End Get
        Set(ByVal Value As Boolean)
            m_bIsConnected = Value
        End Set
    End Property

    Property KeyCode() As String
        Get
            Return m_strMainKey
        End Get
        Set(ByVal Value As String)
            m_strMainKey = Value
        End Set
    End Property

    Property SubKeyCode1() As String
        Get
            Return m_strSubKey1
        End Get
        Set(ByVal Value As String)
            m_strSubKey1 = Value
        End Set
    End Property

    Property SubKeyCode2() As String
        Get
            Return m_strSubKey2
        End Get
        Set(ByVal Value As String)
            m_strSubKey2 = Value
        End Set
    End Property

    Property SubKeyCode3() As String
        Get
            Return m_strSubKey3
        End Get
        Set(ByVal Value As String)
            m_strSubKey3 = Value
        End Set
    End Property

    Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Values of zero or below are ignored, so the previous density stays; for example setting 0
    ''' after 7.85 leaves 7.85.
    ''' </summary>
    Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If (Value > 0) Then
                m_dblDensity = Value
            End If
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

    Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    Property IDType() As Integer
        Get
            Return m_iIDType
        End Get
        Set(ByVal Value As Integer)
            m_iIDType = Value
        End Set
    End Property

    Property TypeDescr() As String
        Get
            Return m_strDescrType
        End Get
        Set(ByVal Value As String)
            m_strDescrType = Value
        End Set
    End Property

    Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Property SchemaPN() As String
        Get
            Return m_strPNSchema
        End Get
        Set(ByVal Value As String)
            m_strPNSchema = Value
        End Set
    End Property

    Property SchemaDescr() As String
        Get
            Return m_strDescrSchema
        End Get
        Set(ByVal Value As String)
            m_strDescrSchema = Value
        End Set
    End Property

    Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Edits a pipe chosen from a multiple selection. It resolves the host application, leaves on
    ''' open dialogs or a failed license, then opens the modify dialog for the first selected shape
    ''' that IsTubeElement accepts. A selection of one shape, or one with no pipe in it, only shows
    ''' the bad-selection message.
    ''' </summary>
    Public Sub OnDragDropModifySelection(ByVal pDragDropHook As Object)
        Dim bIsAddinLicensed As Boolean
        Dim cGetDialogsDef As IPROGetICOpenDialogs.GetICOpenWindows
        Dim cIPROActiveLic As New IPROMain.IPROLic
        Dim cIZBaseApp As IZBaseApp
        Dim nCurrentProcID As Integer
        Dim licAddin As IPROMain.IPROLic.LicenseAddinType
        Dim nLicense As Long = 0
        Dim nLastCompile As Long = 0

        bIsAddinLicensed = False

        'Codice inserito per verificare se ci sono altre window di dialogo aperte,
        'e nel caso nn far partire il comando e avvisare l'utente
        Dim o_tmpApp As Object = pDragDropHook.application
        ' The application object is tried under two property names; the second is read only when
        ' the first produced nothing, and both failures are silenced.
        cIZBaseApp = Nothing
        Try
            cIZBaseApp = CType(o_tmpApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try

        Try

            ' Prendo il processID della finestra del ICAD corrente
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = CType(o_tmpApp.ZInovateApp, IZBaseApp)
            End If
        Catch ex As Exception
        End Try

        nCurrentProcID = cIZBaseApp.GetProcessID

        cGetDialogsDef = New IPROGetICOpenDialogs.GetICOpenWindows
        ' The process id limits the open-dialog check to this host instance; the command then ends
        ' without a message.
        If (cGetDialogsDef.AreAllDialogsClosed(nCurrentProcID) = False) Then
            Exit Sub
        End If

        'Verifica licenza Addin
        If (cIPROActiveLic.IsIronCADAddinVersion) Then
            cIPROActiveLic.SilentMode = False
            licAddin = cIPROActiveLic.VerifyIronCADAddInLicense(cIZBaseApp)

            Select Case licAddin
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
            End Select
        Else

            ' SilentMode is False here, while DblClick sets it to True for the same file check.
            cIPROActiveLic.SilentMode = False
            nLicense = cIPROActiveLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", nLastCompile)

            'verifica della licenza e registrazione
            If (nLicense - nLastCompile) <> 15061985 Then
                bIsAddinLicensed = False
            Else
                bIsAddinLicensed = True
            End If

        End If
        cIPROActiveLic = Nothing

        If (bIsAddinLicensed = False) Then
            Return
        End If

        If (cIZBaseApp Is Nothing) Then
            Exit Sub
        End If

        ' The application is stored on the instance only after the license has passed.
        m_cIZBaseApp = cIZBaseApp

        Try
            Dim page As Object
            Dim o_tmpobj As Object

            page = pDragDropHook.page

            Dim bFoundSel As Boolean = False

            ' Only selections of more than one shape are searched; the COM collection is 1-based
            ' and the loop stops at the first pipe.
            If (page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 1) Then
                For i As Integer = 1 To page.SelectedItems(EyeSelectedItemsTypes.triShape).Count
                    o_tmpobj = page.SelectedItems(EyeSelectedItemsTypes.triShape).item(i)
                    If (IsTubeElement(o_tmpobj)) Then
                        m_objShape = o_tmpobj
                        bFoundSel = True
                        Exit For
                    End If
                Next

                If (bFoundSel) Then
                    Dim dlgModify As dlgModify
                    Dim irhWin As Win32HWNDWrapper
                    Dim nHwnd As Integer

                    dlgModify = New dlgModify()

                    ' The dialog receives the tree-shape selection, while the pipe search above
                    ' walks the plain shape selection.
                    dlgModify.ActiveSelection = page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)

                    ' Reloads the settings fields from the chosen pipe before the dialog reads
                    ' them through IPROActions.
                    Call GetData(m_objShape)

                    o_tmpApp = m_objShape.application
                    nHwnd = o_tmpApp.hwnd
                    ' The host window handle is wrapped so the modeless dialog is owned by the CAD
                    ' window.
                    irhWin = New Win32HWNDWrapper(CType(nHwnd, System.IntPtr))

                    dlgModify.IPROActions = Me
                    dlgModify.Show(irhWin)
                Else
                    MessageBox.Show(My.Resources.SN_BAD_SELECTION, "IPROLibrary", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(My.Resources.SN_BAD_SELECTION, "IPROLibrary", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Re-syncs a shape after its parameters changed. First it pushes sizebox-linked parameters
    ''' into the sizebox, then mirrors every parameter as a custom property rounded to the dialog
    ''' precision. Finally it reads the BOM fields back, rewrites them through
    ''' SetBOMInformations(False) so generated part number and description follow the new sizes, and
    ''' updates the shape.
    ''' </summary>
    Public Sub Update(ByVal objShape As Object)
        Dim cIZBaseAppOpts As IZBaseAppOptions
        Dim CustomPropMgr As IZCustomPropMgr
        Dim cParamArray As ArrayList
        Dim dDrawingPrec As Integer

        GetData(objShape)

        cParamArray = New ArrayList()

        ' Prendo l'array di parametri (reali)(di Instanza)
        Call GetParamsInShape(objShape, cParamArray, True)

        For i As Integer = 0 To cParamArray.Count - 1
            Dim cParam As Object
            Dim objLink As Object
            cParam = cParamArray(i)

            For nIndex As Integer = 1 To cParam.NumberOfParameters()
                Dim strParam As String
                Dim lParID As Long
                Dim dParValue As Double

                lParID = cParam.GetParameterAt(nIndex)
                strParam = cParam.ParameterExpression(lParID).ToString.Trim.ToLower()

                ' Expressions are trimmed and lower-cased first, so "SizeBox\Height" becomes
                ' "sizebox\height" and then "height", which drives the sizebox height; other names
                ' after the prefix are ignored.
                If strParam.StartsWith("sizebox") Then

                    strParam = strParam.Replace("sizebox\", "")
                    objLink = objShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                    dParValue = cParam.Parametervalue(lParID)

                    ' With 2 decimals a value of 12.3456 is written as 12.35; with a negative
                    ' setting the raw 12.3456 is kept.
                    If (m_iNumOfDecimals >= 0) Then
                        dParValue = System.Math.Round(cParam.Parametervalue(lParID), m_iNumOfDecimals)
                    End If

                    Select Case strParam
                        Case "height"
                            objLink.Variable(EyeSizeboxComponentVariables.triHeight).Value = dParValue

                        Case "width"
                            objLink.Variable(EyeSizeboxComponentVariables.triWidth).Value = dParValue

                        Case "length"
                            objLink.Variable(EyeSizeboxComponentVariables.triLength).Value = dParValue
                    End Select
                End If
            Next
        Next

        m_objShape = objShape
        m_cIZElement = XformShapeToIZElement(objShape)
        Debug.Print(m_cIZElement.Name)
        GetCustomData(m_cIZElement)

        'Get BasePrecision 
        cIZBaseAppOpts = DirectCast(m_cIZElement.Application, IZBaseAppOptions)
        ' The host's dialog precision, not m_iNumOfDecimals, sets how many decimals the
        ' custom-property copies get.
        dDrawingPrec = cIZBaseAppOpts.General.DialogPrecision

        'Find correct property and update the drawing
        CustomPropMgr = m_cIZElement(True)

        ' Indexing the element with True yields its custom-property manager, used here and in the
        ' other methods that write properties.
        For i As Integer = 0 To cParamArray.Count - 1
            Dim cParam As Object
            cParam = cParamArray(i)

            For nIndex As Integer = 1 To cParam.NumberOfParameters()
                Dim strPropName As String
                Dim lParID As Long
                Dim dParValue As Double

                lParID = cParam.GetParameterAt(nIndex)
                strPropName = cParam.ParameterName(lParID)
                dParValue = System.Math.Round(cParam.Parametervalue(lParID), dDrawingPrec)

                Try
                    ' A failure on one property is swallowed so the remaining parameters are still
                    ' written.
                    CustomPropMgr.AddCustomProp(strPropName, dParValue, True)
                Catch ex As Exception

                End Try
            Next
        Next

        Try
            ' Assemblies and parts expose the same BOM fields through different interfaces; if the
            ' cast or a read fails, the fields keep their earlier values.
            If (m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim assm As IZAssembly

                assm = m_cIZElement
                m_strDescription = assm.BOMDescription
                m_strPartNumber = assm.BOMPartNumber
                m_bAddToBOM = assm.IncludedInBOM
            Else
                Dim part As IZPart

                part = m_cIZElement
                m_strDescription = part.BOMDescription
                m_strPartNumber = part.BOMPartNumber
                m_bAddToBOM = part.IncludedInBOM
            End If
        Catch ex As Exception

        End Try

        ' False leaves the custom properties just written untouched instead of rebuilding them
        ' from m_tDCustoms.
        SetBOMInformations(False)
        objShape.update()

        cParamArray.Clear()
        cParamArray = Nothing

    End Sub

    ''' <summary>
    ''' Reopens an existing component for editing. After the same dialog and license gates as the
    ''' other entry points, it captures the shape, its authored state, element, a fresh parameter
    ''' list, BOM fields, stored settings and current custom properties, then opens the component
    ''' dialog in edit mode. Without a license nothing is changed.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)
        Dim bIsAddinLicensed As Boolean
        Dim cGetDialogsDef As IPROGetICOpenDialogs.GetICOpenWindows
        Dim cIPROActiveLic As New IPROMain.IPROLic
        Dim cIZBaseApp As IZBaseApp
        Dim nCurrentProcID As Integer
        Dim licAddin As IPROMain.IPROLic.LicenseAddinType
        Dim nLicense As Long = 0
        Dim nLastCompile As Long = 0

        bIsAddinLicensed = False

        'Codice inserito per verificare se ci sono altre window di dialogo aperte,
        'e nel caso nn far partire il comando e avvisare l'utente
        Dim o_tmpApp As Object = objShape.application
        cIZBaseApp = Nothing
        Try
            cIZBaseApp = CType(o_tmpApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try

        Try

            ' Prendo il processID della finestra del ICAD corrente
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = CType(o_tmpApp.ZInovateApp, IZBaseApp)
            End If
        Catch ex As Exception
        End Try

        nCurrentProcID = cIZBaseApp.GetProcessID

        cGetDialogsDef = New IPROGetICOpenDialogs.GetICOpenWindows
        If (cGetDialogsDef.AreAllDialogsClosed(nCurrentProcID) = False) Then
            Exit Sub
        End If

        'Verifica licenza Addin
        If (cIPROActiveLic.IsIronCADAddinVersion) Then
            cIPROActiveLic.SilentMode = False
            licAddin = cIPROActiveLic.VerifyIronCADAddInLicense(cIZBaseApp)

            Select Case licAddin
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
            End Select
        Else

            ' The file-based check runs with SilentMode True in this entry point.
            cIPROActiveLic.SilentMode = True
            nLicense = cIPROActiveLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", nLastCompile)

            'verifica della licenza e registrazione
            If (nLicense - nLastCompile) <> 15061985 Then
                bIsAddinLicensed = False
            Else
                bIsAddinLicensed = True
            End If

        End If

        ' Fields are replaced only when licensed, so an unlicensed double click leaves the
        ' instance as it was.
        If (bIsAddinLicensed) Then
            m_objShape = objShape
            m_cIZBaseApp = cIZBaseApp
            m_bAutoredState = objShape.AuthoredState

            m_cIZElement = XformShapeToIZElement(m_objShape)
            m_cParamArray = New ArrayList()
            ' Prendo l'array di parametri (reali)(di Instanza)
            Call GetParamsInShape(m_objShape, m_cParamArray, True)

            Try
                If (m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                    Dim assm As IZAssembly
                    assm = m_cIZElement
                    m_strPartNumber = assm.BOMPartNumber
                    m_strDescription = assm.BOMDescription
                    m_bAddToBOM = assm.IncludedInBOM
                Else
                    Dim part As IZPart
                    part = m_cIZElement
                    m_strPartNumber = part.BOMPartNumber
                    m_strDescription = part.BOMDescription
                    m_bAddToBOM = part.IncludedInBOM
                End If
            Catch ex As Exception

            End Try

            GetData(m_objShape)
            ' Replaces m_tDCustoms with the element's current custom properties before the dialog
            ' shows them.
            GetCustomData(m_cIZElement)

            Dim dlgSelComp As dlgSelectComponent
            Dim nHwnd As Integer
            Dim irhWin As Win32HWNDWrapper


            dlgSelComp = New dlgSelectComponent()

            o_tmpApp = objShape.application
            nHwnd = o_tmpApp.hwnd
            irhWin = New Win32HWNDWrapper(CType(nHwnd, System.IntPtr))
            dlgSelComp.OnEdit = True
            dlgSelComp.IPROActions = Me
            dlgSelComp.Show(irhWin)
        End If


    End Sub

    ''' <summary>
    ''' Handles a component just dropped into the scene. When dialogs are open or the license fails,
    ''' the dropped shape is deleted so no unconfigured component remains. Otherwise it records the
    ''' drop target, forces BOM inclusion, snapshots the free parameters, settles the norm directory
    ''' and defaults, and starts a one-shot timer that finishes the setup in OnTimedEvent.
    ''' </summary>
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        Dim bIsAddinLicensed As Boolean
        Dim cGetDialogsDef As IPROGetICOpenDialogs.GetICOpenWindows
        Dim cIPROActiveLic As New IPROMain.IPROLic
        Dim nCurrentProcID As Integer
        Dim licAddin As IPROMain.IPROLic.LicenseAddinType
        Dim nLicense As Long = 0
        Dim nLastCompile As Long = 0


        bIsAddinLicensed = False

        'Codice inserito per verificare se ci sono altre window di dialogo aperte,
        'e nel caso nn far partire il comando e avvisare l'utente
        Dim o_tmpApp As Object = objShape.application
        Try
            ' Unlike the other entry points, this one writes straight into the instance field.
            m_cIZBaseApp = CType(o_tmpApp.ZIronCADApp, IZBaseApp)
        Catch ex As Exception

        End Try

        Try
            ' Prendo il processID della finestra del ICAD corrente
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = CType(o_tmpApp.ZInovateApp, IZBaseApp)
            End If
        Catch ex As Exception
        End Try

        nCurrentProcID = m_cIZBaseApp.GetProcessID

        cGetDialogsDef = New IPROGetICOpenDialogs.GetICOpenWindows
        If (cGetDialogsDef.AreAllDialogsClosed(nCurrentProcID) = False) Then
            Dim cScUtil As New ICAOCommon.SceneUtils
            cScUtil.DeleteShape(objShape)
            Exit Sub
        End If


        'Verifica licenza Addin
        If (cIPROActiveLic.IsIronCADAddinVersion) Then
            cIPROActiveLic.SilentMode = False
            licAddin = cIPROActiveLic.VerifyIronCADAddInLicense(m_cIZBaseApp)

            Select Case licAddin
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsAddinLicensed = True
            End Select
        Else

            cIPROActiveLic.SilentMode = False
            nLicense = cIPROActiveLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", nLastCompile)

            'verifica della licenza e registrazione
            If (nLicense - nLastCompile) <> 15061985 Then
                bIsAddinLicensed = False
            Else
                bIsAddinLicensed = True
            End If

        End If

        If (bIsAddinLicensed) Then
            ' Sixteen slots for the parent transform; GetFastenerParent receives the array and it
            ' is then read as a 4x4 matrix. If the call throws, the array keeps its default
            ' values.
            Dim dblScaling(15) As Double
            Dim dblMtx As ICMatrix4d

            dblMtx = New ICMatrix4d
            Try
                Dim objPDragDrop As Object
                objPDragDrop = pDragDropHook.GetFastenerParent(dblScaling)
            Catch ex As Exception

            End Try

            ' The translation part arrives in inches and is converted to millimetres by
            ' GetMatrix4dFromArray before the drop point is computed.
            dblMtx = GetMatrix4dFromArray(dblScaling, pDragDropHook.Page)
            Dim ptDrop As ICVector4d = GetDropPositionInScene(pDragDropHook, dblMtx)

            Dim dblPoint(2) As Double
            dblPoint(0) = ptDrop.X
            dblPoint(1) = ptDrop.Y
            dblPoint(2) = ptDrop.Z

            Dim iMathUtils As IZMathUtility = m_cIZBaseApp
            Dim cIZTPoint As ZMathPoint = iMathUtils.CreateMathPoint(dblPoint)


            m_objShape = objShape
            m_objHitShape = Nothing
            ' When something was hit, part(True) gives the hit part, whose instance shape and
            ' element are kept for norm inheritance and for the dialog decision.
            If Not (pDragDropHook.HitElement Is Nothing) Then
                Dim objTmp As Object
                objTmp = pDragDropHook.HitElement.part(True)
                m_objHitShape = objTmp.instanceshape

                m_cIZHitElement = XFormTShapeToIZElement(m_cIZBaseApp.ActiveDoc, objTmp)
            End If

            ' New drops always start included in the BOM, both in the field and on the element.
            m_bAddToBOM = True

            m_cIZElement = XformShapeToIZElement(m_objShape)
            If (m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim oAsm As IZAssembly
                oAsm = m_cIZElement
                oAsm.IncludedInBOM = True
            Else
                Dim oPart As IZPart

                oPart = m_cIZElement
                oPart.IncludedInBOM = True
            End If

            m_cParamArray = New ArrayList()
            ' ReDim(0) leaves one empty slot; GetOriginalParams appends after it and
            ' ResetParameters skips empty entries, so index 0 is harmless.
            ReDim m_strOrgParams(0)
            ' Prendo l'array di parametri (reali)(di Instanza)
            Call GetParamsInShape(m_objShape, m_cParamArray, True)
            GetOriginalParams()

            m_bRecordNotFound = False

            Dim strNormaDir As String = ""
            ' Dropped onto another library shape, the new component first copies all of that
            ' shape's stored settings. Its norm then comes from the hit shape, else from the saved
            ' Norma setting, else "UNI". Settings that UpdateDataInfo does not overwrite
            ' afterwards, such as the number of decimals, stay as copied.
            If (Not (m_objHitShape Is Nothing)) Then
                GetData(m_objHitShape)

                strNormaDir = GetNormativa(m_objHitShape)
                If (strNormaDir = "") Then
                    strNormaDir = GetSetting("IronPROXT-IPROLibrary", "Norma", "Name", "")
                    If (strNormaDir = "") Then
                        strNormaDir = "UNI"
                    End If
                End If
                m_strNormaDir = strNormaDir
            End If


            ' Loads defaults keyed by this component's data file; it must run after the element is
            ' set, because it writes the Material custom property.
            UpdateDataInfo()


            'Timer control here
            '------------------
            Dim m_Timer1 As System.Windows.Forms.Timer = New Windows.Forms.Timer
            ' A local Windows Forms timer ticks on the UI thread after DropHook has returned; the
            ' handler disables it on the first tick, so it runs once.
            AddHandler m_Timer1.Tick, AddressOf OnTimedEvent

            ' Set the Interval to 150 milli seconds.
            m_Timer1.Interval = 150
            m_Timer1.Enabled = True

        Else
            Dim cScUtil As New ICAOCommon.SceneUtils
            cScUtil.DeleteShape(objShape)
            cScUtil = Nothing
        End If

    End Sub

    ' Process Timed Events
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        ' Finishes a drop. It tries to apply the matching data row; when that fails it restores
        ' the parameter snapshot and searches again without applying, only to set the main key and
        ' error text. Then it refreshes the page and decides whether to show the dialog.
        Dim selTimer As System.Windows.Forms.Timer

        selTimer = CType(source, System.Windows.Forms.Timer)

        ' Disabling first keeps a slow lookup from being re-entered by the next tick.
        selTimer.Enabled = False

        'after waiting 150 msecs update shape params reading from data
        If Not (UpdateShapeParamsReadingData(True)) Then
            ' Se recordNotFound o qualcos'altro ha fallito 
            ' faccio un'ulteriore prova reimpostando i parametri di partenza
            ResetParameters()
            UpdateShapeParamsReadingData(False)
        End If

        m_objShape.page.update()

        ' DropBehavior 0 always opens the dialog, 1 opens it only for drops on empty space, and
        ' any other value never opens it. With 1 and a drop onto an existing part, the component
        ' keeps the values of the matched row.
        Dim val_release = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "DropBehavior", "0"))

        If ((val_release = 0) Or (val_release = 1 And m_objHitShape Is Nothing)) Then
            Dim dlgSelComp As dlgSelectComponent
            Dim nHwnd As Integer
            Dim irhWin As Win32HWNDWrapper


            dlgSelComp = New dlgSelectComponent()
            nHwnd = m_objShape.application.hwnd
            irhWin = New Win32HWNDWrapper(CType(nHwnd, System.IntPtr))
            dlgSelComp.OnEdit = False
            dlgSelComp.IPROActions = Me
            dlgSelComp.Show(irhWin)
        End If


    End Sub


    ''' <summary>
    ''' Only reloads the settings fields from the shape's variable component; no data file is read
    ''' and the shape itself is not changed.
    ''' </summary>
    Public Sub UpdateData()
        ' Update parameters data in shape from database 
        GetData(m_objShape)
    End Sub

    ''' <summary>
    ''' Releases the parameter list; a second call finds Nothing and does nothing.
    ''' </summary>
    Public Sub TerminateClass()
        If Not m_cParamArray Is Nothing Then
            m_cParamArray.Clear()
            m_cParamArray = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Applies a name/value grid to the shape. A first pass captures the PartNumber row. A second
    ''' pass writes every other named row to all parameters with that name: free ones directly,
    ''' sizebox-driven ones through the sizebox. It then rebuilds the attribute set, custom
    ''' properties and unit of child parts from the whole grid. The result is True only when at
    ''' least one free parameter was set.
    ''' </summary>
    Public Function ApplyParameterUsingGrid(ByVal cGrid As DataGridView, ByVal cParamArray As ArrayList) As Boolean
        Dim nrec As Integer
        Dim strID As String
        Dim strValue As String
        Dim objParam As Object
        Dim cParamValue As Double
        Dim lParID As Long
        Dim strParamName As String
        Dim cIZAttributeMgr As IZAttributeMgr
        Dim cIZAttributeSet As IZAttributeSet
        Dim cIZCustomPropMgr As IZCustomPropMgr

        If (cParamArray Is Nothing) Then
            cParamArray = m_cParamArray
        End If

        For i As Integer = 0 To cGrid.Rows.Count - 1
            Dim strP As String = CStr(cGrid.Rows(i).Cells(0).Value)
            Dim strV As String = CStr(cGrid.Rows(i).Cells(1).Value)
            Debug.Print(i & "   " & strP & "   " & strV)

            ' If several rows are named PartNumber, the last one wins.
            If strP = "PartNumber" Then
                m_strGridPartNumber = strV
            End If
        Next

        For nrec = 0 To cGrid.Rows.Count - 1
            strID = cGrid.Rows(nrec).Cells(0).Value
            ' VB string comparison treats Nothing as empty, so blank and missing names are both
            ' skipped.
            If ((strID <> "") And (strID <> "PartNumber")) Then
                strValue = cGrid.Rows(nrec).Cells(1).Value
                If Not (strValue Is Nothing) Then

                    ' Every parameter object is searched and every match is written, so a name
                    ' present in several objects updates them all.
                    For i As Integer = 0 To cParamArray.Count - 1
                        objParam = cParamArray(i)

                        For nrow As Integer = 1 To objParam.NumberOfParameters
                            lParID = objParam.GetParameterAt(nrow)

                            If (objParam.ParameterName(lParID) = strID.Trim()) Then
                                ' An empty expression marks a free parameter whose value can be
                                ' set directly.
                                If (objParam.ParameterExpression(lParID) = "") Then
                                    ' Comma is turned into a point before Val, so "12,5" gives
                                    ' 12.5; Val stops at the first non-numeric character, so "abc"
                                    ' gives 0.
                                    cParamValue = Val(strValue.Replace(",", "."))

                                    ' Only length parameters are converted from the grid unit to
                                    ' millimetres; angles and counts are written as typed.
                                    If (objParam.ParameterType(lParID) = eyeParameterTypes.triParameterTypeLength) Then
                                        Dim UnitUtl As New ICAOCommon.UnitUtils
                                        cParamValue = UnitUtl.ConvertUnits(m_objShape.page, cParamValue, m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                                    End If
                                    objParam.ParameterValue(lParID) = cParamValue
                                    ApplyParameterUsingGrid = True
                                Else
                                    ' Driven parameters cannot take a value; only those bound to
                                    ' the sizebox are honoured, and their value is converted
                                    ' regardless of parameter type.
                                    Dim dParValue As Double
                                    dParValue = Val(strValue.Replace(",", "."))

                                    Dim UnitUtl As New ICAOCommon.UnitUtils
                                    dParValue = UnitUtl.ConvertUnits(m_objShape.Page, dParValue, m_iUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

                                    strParamName = objParam.ParameterExpression(lParID).ToString.Trim.ToLower()
                                    If strParamName.StartsWith("sizebox") Then

                                        strParamName = strParamName.Replace("sizebox\", "")
                                        Dim objSBLink As Object
                                        objSBLink = m_objShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)


                                        Select Case strParamName
                                            Case "height"
                                                objSBLink.Variable(EyeSizeboxComponentVariables.triHeight).Value = dParValue

                                            Case "width"
                                                objSBLink.Variable(EyeSizeboxComponentVariables.triWidth).Value = dParValue

                                            Case "length"
                                                objSBLink.Variable(EyeSizeboxComponentVariables.triLength).Value = dParValue
                                        End Select
                                    End If
                                End If
                            End If
                        Next

                    Next

                End If

            End If
        Next

        'Salvo i parametri anche in Label -------------------------------------
        If Not (m_cIZElement Is Nothing) Then
            'get Attributes Object to store all parameters values in Label attrinutes
            cIZAttributeMgr = Nothing
            Try
                ' The set is removed and recreated so rows no longer in the grid do not linger; if
                ' the manager cannot be obtained, no attributes are written.
                cIZAttributeMgr = m_cIZElement.AttributeMgr
                cIZAttributeSet = cIZAttributeMgr.GetAttributeSet("IPROLibrary")
                If Not (cIZAttributeSet Is Nothing) Then

                    cIZAttributeSet = Nothing
                    cIZAttributeMgr.RemoveAttributeSet("IPROLibrary")
                End If
            Catch ex As Exception

            End Try

            If Not (cIZAttributeMgr Is Nothing) Then

                cIZAttributeSet = cIZAttributeMgr.CreateAttributeSet("IPROLibrary")
                If Not (cIZAttributeSet Is Nothing) Then

                    'Label Attributes SET
                    For i As Integer = 0 To cGrid.Rows.Count - 1
                        strID = CStr(cGrid.Rows(i).Cells(0).Value)
                        If (strID <> "") Then
                            strValue = CStr(cGrid.Rows(i).Cells(1).Value)
                            ' Every non-empty row, PartNumber included, is stored as text exactly
                            ' as shown in the grid; evaluateSchemaExpression later reads these
                            ' through <@name> tokens.
                            cIZAttributeSet.Add(strID, strValue, False)
                        End If
                    Next
                End If
            End If

            ' Norma and Material are written first, then each grid row as a custom property; a
            ' failure on any single property is ignored.
            cIZCustomPropMgr = m_cIZElement(True)

            'Set Norma
            Try
                cIZCustomPropMgr.AddCustomProp("Norma", m_strNormaDir, True)
            Catch ex As Exception

            End Try

            'Set Material
            Try
                cIZCustomPropMgr.AddCustomProp("Material", m_strMatCode, True)
            Catch ex As Exception

            End Try

            'aggiungo i parametri custum anche in Customdata in pezzo
            For i As Integer = 0 To cGrid.Rows.Count - 1
                strID = CStr(cGrid.Rows(i).Cells(0).Value)
                If (strID <> "") Then
                    strValue = CStr(cGrid.Rows(i).Cells(1).Value)
                    Try
                        cIZCustomPropMgr.AddCustomProp(strID, strValue, True)
                    Catch ex As Exception

                    End Try
                End If
            Next

            'SetMaterialInShape
            If (m_objShape.type = EyeShapeTypes.triCompoundShape) Then
                ' Only compound shapes with a history are searched; extrude children flagged as
                ' parts of the other library get the current unit, and the first shape of their
                ' history is then updated.
                If (m_objShape.Components(EyeShapeComponentTypes.triHistory).Count > 0) Then
                    Dim objShapes As Object
                    objShapes = m_objShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes
                    For nShapeIndex As Integer = 1 To objShapes.Count
                        Dim objMatHitShape As Object
                        objMatHitShape = objShapes.Item(nShapeIndex)
                        If (objMatHitShape.type = EyeShapeTypes.triExtrudeShape) Then
                            If (IsIronPROPart(objMatHitShape)) Then
                                'Assegno eventualmente material in GDi Shape
                                setUnitOfMeasureInIronPROPart(objMatHitShape)
                                Dim objSD As Object
                                objSD = objMatHitShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(1)
                                objSD.update()
                            End If
                        End If
                    Next

                End If
            End If

        End If
        '---------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Writes the grid unit into number slot 50 of the part's first variable component; parts
    ''' without one are left alone.
    ''' </summary>
    Private Sub setUnitOfMeasureInIronPROPart(ByVal objPart As Object)
        Dim objCustPropIP As Object

        'Set Drawing UM 
        If (objPart.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            objCustPropIP = objPart.Components(EyeShapeComponentTypes.triVariable).Item(1)
            objCustPropIP.Variable(EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
        End If
    End Sub

    ''' <summary>
    ''' Loads BOM fields, custom properties and density from the element. It treats the element as a
    ''' part; if that cast or any later step throws, the remaining reads in the block are skipped
    ''' and the fields keep earlier values. Density is read in a separate block and the result is
    ''' always True.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim cIZPartProp As IZPartProperty
        Dim CustomPropMgr As IZCustomPropMgr
        Dim cIZPart As IZPart
        Dim strCustomPropName As String
        Dim objCustomPropValue As Object

        '****************************
        ' Get BOM information 
        '****************************
        Try
            If m_cIZElement Is Nothing Then
                m_cIZElement = XformShapeToIZElement(m_objShape)
            End If

            ' Get Part proprerties
            cIZPart = m_cIZElement
            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM

            ' Get Custom Prop Manager
            CustomPropMgr = m_cIZElement(True)

            ' Redim Custom data array
            ReDim m_tDCustoms(25)

            ' Slots 0 to 25, or Count + 6 when there are more than 25 properties; for example 30
            ' properties give 36 slots, and the unused ones stay empty and are skipped when
            ' written back.
            If (CustomPropMgr.Count > 25) Then
                ReDim m_tDCustoms(CustomPropMgr.Count + 5)
            End If

            ' Loop to get custom prop information
            Dim nPropIndex As Integer
            For nPropIndex = 0 To CustomPropMgr.Count - 1
                strCustomPropName = ""
                objCustomPropValue = Nothing
                ' Get custom prop
                CustomPropMgr.GetAt(nPropIndex, strCustomPropName, objCustomPropValue)

                ' Set custom prop information
                m_tDCustoms(nPropIndex).strTitle = strCustomPropName
                ' A property without a value makes ToString throw, which ends the loop through the
                ' catch below.
                m_tDCustoms(nPropIndex).strValue = objCustomPropValue.ToString()
            Next


        Catch ex As Exception

        End Try

        ' Return density from Material
        Try
            cIZPartProp = m_cIZElement
            ' Divided by 1000 here and multiplied by 1000 in SetBOMInformations, so a density
            ' passes through unchanged.
            m_dblDensity = (cIZPartProp.MassDensity) / 1000
        Catch ex As Exception

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes the instance's BOM state back to the scene. It regenerates part number and
    ''' description from the schemas as the mode dictates, renames the shape and its links, and sets
    ''' the element's BOM fields. With True it also replaces all custom properties with m_tDCustoms.
    ''' It then persists the settings with SetData and, for parts, writes density and material.
    ''' </summary>
    Public Function SetBOMInformations(ByVal bUpdateCustomData As Boolean) As Boolean
        Dim strPartName As String = ""

        ' Mode 0 regenerates both and names the shape by part number; mode 2 only the part number;
        ' mode 3 only the description while the name is the existing part number. Mode 1, or any
        ' other value such as 4, regenerates nothing, and only mode 1 names the shape by part
        ' number.
        If (m_iAutoPartNumber <> 1) Then
            If ((m_iAutoPartNumber = 0) Or (m_iAutoPartNumber = 2)) Then
                m_strPartNumber = evaluateSchemaExpression(m_strPNSchema)
                strPartName = m_strPartNumber
            End If
            If ((m_iAutoPartNumber = 0) Or (m_iAutoPartNumber = 3)) Then
                m_strDescription = evaluateSchemaExpression(m_strDescrSchema)
                strPartName = m_strPartNumber
            End If
        Else
            strPartName = m_strPartNumber
        End If

        ' Reset shape name if not blank
        If (m_bSetPartNameUsingDescr) Then
            strPartName = m_strDescription
        End If

        If (strPartName <> "") Then
            'Set Name
            m_objShape.name = strPartName
            'Set Info in all old links
            Dim objLinks As Object
            ' Links are renamed too so every instance shows the same name; the collection is
            ' 1-based.
            objLinks = m_objShape.Links
            If Not (objLinks Is Nothing) Then
                For i As Integer = 1 To objLinks.Count
                    objLinks.Item(i).Name = strPartName
                Next
            End If
        End If

        'Shape Aggiorno le info BOM label e custom

        'label
        Try
            If (m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim assm As IZAssembly

                assm = m_cIZElement
                assm.BOMDescription = m_strDescription
                assm.BOMPartNumber = m_strPartNumber
                assm.IncludedInBOM = m_bAddToBOM
            Else
                Dim part As IZPart

                part = m_cIZElement
                part.BOMDescription = m_strDescription
                part.BOMPartNumber = m_strPartNumber
                part.IncludedInBOM = m_bAddToBOM
            End If
        Catch ex As Exception

        End Try

        'custom Data
        If (bUpdateCustomData = True) Then
            Dim cIZCustomPropMgr As IZCustomPropMgr
            ' A missing array becomes 51 empty entries, so nothing is added after the clear below.
            If (m_tDCustoms Is Nothing) Then
                ReDim m_tDCustoms(50)
            End If
            cIZCustomPropMgr = m_cIZElement(True)
            'Remove all Custom Before
            For i As Integer = 1 To cIZCustomPropMgr.Count
                cIZCustomPropMgr.RemoveAt(1)
            Next
            ' Update custom data
            If (Not (m_tDCustoms Is Nothing)) Then
                If (m_tDCustoms.Length > 0) Then
                    For nAddIx As Integer = 0 To m_tDCustoms.Length - 1
                        'Set Custom prop
                        If ((m_tDCustoms(nAddIx).strTitle <> "") And (m_tDCustoms(nAddIx).strValue <> "")) Then
                            cIZCustomPropMgr.AddCustomProp(m_tDCustoms(nAddIx).strTitle, m_tDCustoms(nAddIx).strValue, True)
                        End If
                    Next
                End If
            End If
        End If

        ' Update info in data
        SetData(m_objShape)

        'Aggiorno density
        'Get Info from BOM to match with Material
        Try
            ' Assemblies get neither density nor material; density is written only when positive,
            ' the material name always, and any error is ignored.
            Dim cIZPartProp As IZPartProperty
            If (m_cIZElement.Type <> eZElementType.Z_ELEMENT_ASSEMBLY) Then
                cIZPartProp = m_cIZElement
                If (m_dblDensity > 0) Then
                    cIZPartProp.MassDensity = m_dblDensity * 1000
                End If
                cIZPartProp.SetMaterialName(m_strMatCode, False)
            End If
        Catch ex As Exception

        End Try

    End Function

    Private Function evaluateSchemaExpression(ByVal strExpr As String) As String
        Dim str1 As String = strExpr
        Try
            str1 = str1.Replace("<D>", m_strDescrType)
            ' String.Replace with a Nothing replacement removes the token, so <D>, <M> or <@PN>
            ' disappear when their field was never set.
            str1 = str1.Replace("<M>", m_strMatCode)
            'Sostituisco il partNumber
            str1 = str1.Replace("<@PN>", m_strGridPartNumber)

            Dim nStart As Integer
            Dim nStop As Integer
            Dim strKey As String
            Dim strValue As String

            ' Each '@' is taken to start a token ending at the next '>', and the key between them
            ' is looked up in the attribute set. Known keys are replaced with comma turned to
            ' point; unknown ones stay in the text. An '@' without a following '>' makes Substring
            ' throw, which ends the expansion.
            nStart = str1.IndexOf("@")
            If (nStart >= 0) Then
                'Get All Attributes from Attributes Set
                If Not (m_cIZElement Is Nothing) Then
                    'get Attributes Object to store all parameters values in Label attrinutes
                    Dim cIZAttributeMgr As IZAttributeMgr
                    cIZAttributeMgr = m_cIZElement.AttributeMgr
                    Dim cIZAttributeSet As IZAttributeSet = cIZAttributeMgr.GetAttributeSet("IPROLibrary")
                    If Not (cIZAttributeSet Is Nothing) Then
                        Do
                            nStop = str1.IndexOf(">", nStart + 1)
                            strKey = str1.Substring(nStart + 1, nStop - (nStart + 1))
                            strValue = CType(GetAttributeValue(cIZAttributeSet, strKey), String)
                            If Not (strValue Is Nothing) Then
                                ' Trovato valore dell'attributo key
                                str1 = str1.Replace("<@" & strKey & ">", strValue.Replace(",", "."))
                            End If
                            If (nStart >= str1.Length) Then
                                nStart = CInt(nStart = 0)
                            End If
                            nStart = str1.IndexOf("@", nStart + 1)
                        Loop While (nStart >= 0)
                    End If
                End If
            End If

            ' Sizes come from the sizebox of the first shape in the main shape's first history
            ' group, not from the main shape's own sizebox as in Update.
            If (str1.Contains("<SB_")) Then
                'sizebox
                Dim objGrp As Object
                Dim objShapeList As Object
                Dim objSBShape As Object
                Dim objSB As Object

                objGrp = m_objShape.Components(EyeShapeComponentTypes.triHistory)
                objShapeList = objGrp.Item(1).Shapes
                objSBShape = objShapeList.Item(1)
                objSB = objSBShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                Dim dh As Double = objSB.Variable(EyeSizeboxComponentVariables.triHeight).Value
                Dim dl As Double = objSB.Variable(EyeSizeboxComponentVariables.triLength).Value
                Dim dw As Double = objSB.Variable(EyeSizeboxComponentVariables.triWidth).Value

                ' Rounded and written with a point regardless of culture; for example 100.456
                ' gives "100.5" with 1 decimal and "100.456" when decimals are negative.
                If (m_iNumOfDecimals >= 0) Then
                    str1 = str1.Replace("<SB_L>", System.Math.Round(dl, m_iNumOfDecimals).ToString.Replace(",", "."))
                    str1 = str1.Replace("<SB_H>", System.Math.Round(dh, m_iNumOfDecimals).ToString.Replace(",", "."))
                    str1 = str1.Replace("<SB_W>", System.Math.Round(dw, m_iNumOfDecimals).ToString.Replace(",", "."))
                Else
                    str1 = str1.Replace("<SB_L>", System.Math.Round(dl, 3).ToString.Replace(",", "."))
                    str1 = str1.Replace("<SB_H>", System.Math.Round(dh, 3).ToString.Replace(",", "."))
                    str1 = str1.Replace("<SB_W>", System.Math.Round(dw, 3).ToString.Replace(",", "."))
                End If
            End If
        Catch ex As Exception

        End Try

        Return str1
    End Function

    ''' <summary>
    ''' Returns the attribute's value, or Nothing when the name is missing or the lookup throws.
    ''' </summary>
    Private Function GetAttributeValue(ByVal cIZAttrSet As IZAttributeSet, ByVal strAttrName As String) As Object
        Dim obj As Object = Nothing

        Try
            Dim cIZAttribute As IZAttribute
            cIZAttribute = cIZAttrSet.Item(strAttrName)
            If Not (cIZAttribute Is Nothing) Then
                obj = cIZAttribute.AttributeValue
                Return obj
            End If
        Catch ex As Exception

        End Try

        Return obj
    End Function

    ''' <summary>
    ''' Persists the settings fields into the shape's first variable component, creating it when
    ''' absent. Name slots: 1 holds the library marker that IsTubeElement checks, 3 the norm, 4 and
    ''' 5 the schemas, 6 the description type, 14 to 20 the keys, data file and material data.
    ''' Number slots 4, 5 and 7 hold the part-number mode, ID type and decimals. GetData reads the
    ''' same slots, so the two must change together.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        ' Set shape information
        Dim objLink As Object

        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0) Then
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Add()
        Else
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If


        objLink.Variable(EyeVariableComponentVariables.triName, 1).Value = "IPROLibrary"
        objLink.Variable(EyeVariableComponentVariables.triName, 3).Value = m_strNormaDir
        objLink.Variable(EyeVariableComponentVariables.triName, 4).Value = m_strPNSchema
        objLink.Variable(EyeVariableComponentVariables.triName, 5).Value = m_strDescrSchema
        objLink.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        objLink.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iIDType
        objLink.Variable(EyeVariableComponentVariables.triNumber, 7).Value = m_iNumOfDecimals
        objLink.Variable(EyeVariableComponentVariables.triName, 6).Value = m_strDescrType
        objLink.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strMainKey
        objLink.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objLink.Variable(EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objLink.Variable(EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        objLink.Variable(EyeVariableComponentVariables.triName, 18).Value = m_strSubKey1
        objLink.Variable(EyeVariableComponentVariables.triName, 19).Value = m_strSubKey2
        objLink.Variable(EyeVariableComponentVariables.triName, 20).Value = m_strSubKey3

    End Sub

    ''' <summary>
    ''' Reverse of SetData: fills the settings fields from the first variable component and returns
    ''' True, or returns False and leaves them untouched when the shape has none. The number slots
    ''' go through CInt.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim retVal As Boolean = False
        Dim objLink As Object

        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            m_strNormaDir = objLink.Variable(EyeVariableComponentVariables.triName, 3).Value
            m_strPNSchema = objLink.Variable(EyeVariableComponentVariables.triName, 4).Value
            m_strDescrSchema = objLink.Variable(EyeVariableComponentVariables.triName, 5).Value

            m_iAutoPartNumber = CInt(objLink.Variable(EyeVariableComponentVariables.triNumber, 4).Value)
            m_iIDType = CInt(objLink.Variable(EyeVariableComponentVariables.triNumber, 5).Value)
            m_strDescrType = objLink.Variable(EyeVariableComponentVariables.triName, 6).Value
            m_iNumOfDecimals = CInt(objLink.Variable(EyeVariableComponentVariables.triNumber, 7).Value)


            m_strMainKey = objLink.Variable(EyeVariableComponentVariables.triName, 14).Value
            m_strDataFile = objLink.Variable(EyeVariableComponentVariables.triName, 15).Value

            m_strMatCode = objLink.Variable(EyeVariableComponentVariables.triName, 16).Value
            m_strFileMaterial = objLink.Variable(EyeVariableComponentVariables.triName, 17).Value

            m_strSubKey1 = objLink.Variable(EyeVariableComponentVariables.triName, 18).Value
            m_strSubKey2 = objLink.Variable(EyeVariableComponentVariables.triName, 19).Value
            m_strSubKey3 = objLink.Variable(EyeVariableComponentVariables.triName, 20).Value

            ' Shapes whose name slot 0 holds "IronPRO" get no data file, so
            ' UpdateShapeParamsReadingData leaves them unchanged.
            If (objLink.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO") Then
                m_strDataFile = ""
            End If

            retVal = True
        Else
            ' Information not found. 
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Persists only the decimals setting, creating the variable component when the shape has none.
    ''' </summary>
    Public Sub StoreNumOfDecimals(ByVal objShape As Object)
        Dim objLink As Object

        ' Set Link informations
        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0) Then
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Add()
        Else
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        objLink.Variable(EyeVariableComponentVariables.triNumber, 7).Value = m_iNumOfDecimals
    End Sub

    ''' <summary>
    ''' Returns the norm stored in name slot 3, or "" when the shape has no variable component.
    ''' </summary>
    Private Function GetNormativa(ByVal objShape As Object) As String
        Dim strNormativa As String = ""
        Dim objLink As Object

        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            objLink = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            strNormativa = objLink.Variable(EyeVariableComponentVariables.triName, 3).Value
        End If

        Return strNormativa
    End Function

    ''' <summary>
    ''' Reloads m_tDCustoms from the element's custom properties; the array has Count + 1 slots, so
    ''' the last one stays empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim CustomPropMgr As IZCustomPropMgr
        Dim strCustomPropName As String
        Dim objCustomPropValue As String

        ' Get Custom Prop Manager
        CustomPropMgr = cIZElem(True)

        ' Redim Custom data array
        ReDim m_tDCustoms(CustomPropMgr.Count)

        ' Loop to get custom prop information
        Dim nPropIndex As Integer
        For nPropIndex = 0 To CustomPropMgr.Count - 1
            strCustomPropName = ""
            objCustomPropValue = ""
            ' Get custom prop
            CustomPropMgr.GetAt(nPropIndex, strCustomPropName, objCustomPropValue)

            ' Set custom prop information
            m_tDCustoms(nPropIndex).strTitle = strCustomPropName
            m_tDCustoms(nPropIndex).strValue = objCustomPropValue
        Next

    End Function

    ''' <summary>
    ''' Finds the first parameter with exactly this name across all objects and returns True; dValue
    ''' is left untouched when nothing matches. Callers treat the value as millimetres.
    ''' </summary>
    Private Function GetParameterValue(ByVal strParNameToSearch As String, ByVal cParamArray As ArrayList, ByRef dValue As Double) As Boolean
        Dim objParameter As Object
        Dim nIndex As Integer
        Dim lParID As Long
        Dim strParamName As String
        Dim bFound As Boolean = False

        For i As Integer = 0 To cParamArray.Count - 1
            objParameter = cParamArray(i)

            ' Loop on instance parameters
            For nIndex = 1 To objParameter.NumberOfParameters
                ' Get parameter
                lParID = objParameter.GetParameterAt(nIndex)

                ' Find parameter name
                strParamName = objParameter.ParameterName(lParID)

                ' Get parameter value
                If (strParamName = strParNameToSearch) Then
                    dValue = objParameter.ParameterValue(lParID)
                    bFound = True
                    Return bFound
                End If
            Next
        Next

        Return bFound
    End Function

    ''' <summary>
    ''' Sets only free parameters: a same-named driven parameter is passed over and the search
    ''' continues.
    ''' </summary>
    Private Function SetParameterValue(ByVal strParNameToSearch As String, ByVal cParamArray As ArrayList, ByVal dValue As Double) As Boolean
        Dim objParameter As Object
        Dim nIndex As Integer
        Dim lParID As Long
        Dim strParamName As String
        Dim bFound As Boolean = False

        For i As Integer = 0 To cParamArray.Count - 1
            objParameter = cParamArray(i)

            ' Loop on instance parameters
            For nIndex = 1 To objParameter.NumberOfParameters
                ' Get parameter
                lParID = objParameter.GetParameterAt(nIndex)

                ' Find parameter name
                strParamName = objParameter.ParameterName(lParID)

                ' Set parameter value
                If (strParamName = strParNameToSearch) Then
                    If (objParameter.ParameterExpression(lParID) = "") Then
                        objParameter.ParameterValue(lParID) = dValue
                        bFound = True
                        Return bFound
                    End If
                End If
            Next
        Next

        Return bFound
    End Function

    ''' <summary>
    ''' True only when the first variable component carries the library marker in name slot 1 and
    ''' exactly "Pipes\Pipes.ini" in name slot 2.
    ''' </summary>
    Private Function IsTubeElement(ByVal objShapePart As Object) As Boolean
        Dim retVal As Boolean = False

        If (objShapePart.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            Dim objLink As Object
            objLink = objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objLink.Variable(EyeVariableComponentVariables.triName, 1).Value = "IPROLibrary" Then
                If objLink.Variable(EyeVariableComponentVariables.triName, 2).Value = "Pipes\Pipes.ini" Then
                    retVal = True
                Else
                End If
            Else
            End If
        Else
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' True when name slot 0 of the first variable component is exactly "IronPRO".
    ''' </summary>
    Private Function IsIronPROPart(ByVal objShapePart As Object) As Boolean
        Dim retVal As Boolean = False
        If (objShapePart.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            Dim objLink As Object
            objLink = objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If (objLink.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO") Then
                retVal = True
            Else
            End If
        Else
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Finds the data row matching the shape's key parameters and optionally applies it. Parameters
    ''' whose notes are "key" match the column with their own name, and "key[Col]" matches column
    ''' Col. Each key's current value is converted to the grid unit and compared with every row. The
    ''' first matching row sets the main key and, with bApplyParams, is applied with its BOM data.
    ''' With no data file it returns False at once; otherwise the shape is always updated.
    ''' </summary>
    Private Function UpdateShapeParamsReadingData(ByVal bApplyParams As Boolean, Optional ByRef strErrors As String = "") As Boolean
        ' Apre file data e legge parametri
        Dim cGridData As DataGridView
        Dim strDataPath As String
        Dim bOk As Boolean = False
        Dim bFindDataOk As Boolean
        Dim nColIndexOrgValue() As Integer
        Dim dOrgParamValue() As Double
        Dim nKeyFixedValuesCount As Integer
        Dim objParam As Object
        Dim nCount As Integer
        Dim lParID As Long
        Dim nrow As Integer
        Dim strParName As String
        Dim strParameterNotes As String
        Dim strValues As String


        ' Open data file 
        If (m_strDataFile = "") Then
            Exit Function
        End If

        ' Enable file Data Base
        cGridData = New DataGridView
        strDataPath = m_strNormaDir & "\" & m_strDataFile
        ' The table is read from the norm directory into an undisplayed grid, with values in the
        ' grid unit.
        If (DataUtils.populateGridData(strDataPath, cGridData, m_iUnit) = True) Then

            ' Collection of originals Params values
            nColIndexOrgValue = Nothing
            dOrgParamValue = Nothing
            bFindDataOk = False
            nKeyFixedValuesCount = 0

            ' Scan parameters
            For nCount = 0 To m_cParamArray.Count - 1
                objParam = m_cParamArray(nCount)

                ' Loop on instance parameters
                For nrow = 1 To objParam.NumberOfParameters
                    ' Get parameter
                    lParID = objParam.GetParameterAt(nrow)

                    ' Get parameter value
                    strParName = objParam.ParameterName(lParID)

                    'get ParameterNotes
                    If (objParam.ParameterNotes(lParID).ToString().ToLower() = "key") Then
                        ' ricerca del Parametro soltanto se key
                        bFindDataOk = False
                        ' Only the first column with the parameter's name is recorded, and its
                        ' index pairs with the converted current value at the same array position.
                        For nIColumn As Integer = 0 To cGridData.Columns.Count - 1
                            If (strParName = cGridData.Columns(nIColumn).Name.Trim()) Then
                                ' Find record 
                                ' Salvo colonna del parametro originale
                                ReDim Preserve nColIndexOrgValue(nKeyFixedValuesCount)
                                ReDim Preserve dOrgParamValue(nKeyFixedValuesCount)
                                nColIndexOrgValue(nKeyFixedValuesCount) = nIColumn
                                ' Get Parameter original value
                                Dim dParamValue As Double

                                dParamValue = objParam.ParameterValue(lParID)
                                Dim UnitUtl As New ICAOCommon.UnitUtils
                                dParamValue = UnitUtl.ConvertUnits(m_objShape.page, dParamValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_iUnit)
                                dOrgParamValue(nKeyFixedValuesCount) = dParamValue
                                Debug.Print("PArametro = " & CStr(dOrgParamValue(nKeyFixedValuesCount)))
                                ' Incremento contatore delle colonne da comparare
                                nKeyFixedValuesCount = nKeyFixedValuesCount + 1
                                bFindDataOk = True

                                Exit For
                            End If
                        Next

                    Else
                        If (objParam.ParameterNotes(lParID).ToString().ToLower().StartsWith("key[")) Then
                            ' calcolo nome parametro dalle note
                            strParameterNotes = objParam.ParameterNotes(lParID)
                            ' Notes such as "key[OD]" give "OD]" after the first four characters
                            ' and then "OD"; the prefix check ignores case, so "KEY[OD]" works
                            ' too.
                            strParameterNotes = strParameterNotes.Substring(4)
                            strParName = strParameterNotes.Replace("]", "").Trim()

                            ' ricerca del Parametro soltanto se key
                            For nIColumn As Integer = 0 To cGridData.Columns.Count - 1
                                If (strParName = cGridData.Columns(nIColumn).Name.Trim()) Then
                                    ' Find record 
                                    ' Salvo colonna del parametro originale
                                    ReDim Preserve nColIndexOrgValue(nKeyFixedValuesCount)
                                    ReDim Preserve dOrgParamValue(nKeyFixedValuesCount)
                                    nColIndexOrgValue(nKeyFixedValuesCount) = nIColumn
                                    ' Get Parameter original value
                                    Dim dParamValue As Double
                                    dParamValue = objParam.ParameterValue(lParID)
                                    Dim UnitUtl As New ICAOCommon.UnitUtils
                                    dParamValue = UnitUtl.ConvertUnits(m_objShape.page, dParamValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_iUnit)
                                    dOrgParamValue(nKeyFixedValuesCount) = dParamValue
                                    Debug.Print("PArametro = " & CStr(dOrgParamValue(nKeyFixedValuesCount)))

                                    ' Incremento contatore delle colonne da comparare
                                    nKeyFixedValuesCount = nKeyFixedValuesCount + 1
                                    bFindDataOk = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Next

            Next

            ' With no key parameters nothing is compared, bOk stays False and no error text is
            ' added.
            If Not (nColIndexOrgValue Is Nothing) Then

                Dim nIndexSelectedRow As Integer = -1

                For nrow = 0 To cGridData.Rows.Count - 1
                    ' Cerco la prima riga che nei campi Key abbia i valori dei parametri originali
                    bFindDataOk = True
                    For nrec As Integer = 0 To nColIndexOrgValue.Length - 1
                        ' An empty cell matches any value, so that key is ignored for this row.
                        If Not (cGridData.Rows(nrow).Cells(nColIndexOrgValue(nrec)).Value Is Nothing) Then
                            ' Check valores
                            If (cGridData.Rows(nrow).Cells(nColIndexOrgValue(nrec)).Value.ToString.StartsWith("[")) Then
                                Dim astrValuesList() As Char = {";"c}
                                Dim strVals() As String

                                strValues = cGridData.Rows(nrow).Cells(nColIndexOrgValue(nrec)).Value
                                strValues = strValues.Replace("[", "")
                                strValues = strValues.Replace("]", "")
                                strVals = strValues.Split(astrValuesList, StringSplitOptions.None)
                                Dim bFound As Boolean = False
                                For i As Integer = 0 To strVals.Length - 1
                                    If (Val(strVals(i).Replace(",", ".")) = Math.Round(dOrgParamValue(nrec), 10)) Then
                                        bFound = True
                                        Exit For
                                    End If
                                Next
                                If (bFound = False) Then
                                    bFindDataOk = False
                                    Exit For
                                End If
                            Else
                                If ((Val(cGridData.Rows(nrow).Cells(nColIndexOrgValue(nrec)).Value.Replace(",", ".")) <> Math.Round(dOrgParamValue(nrec), 10))) Then
                                    bFindDataOk = False
                                    Exit For
                                End If
                            End If

                        End If
                    Next

                    ' Se quello che ho trovato soddisfa la condizione (righe uguali) aggiorno i parametri con i parametri
                    ' che ci sono nelle altre colonne della riga trovata
                    If (bFindDataOk = True) Then
                        nIndexSelectedRow = nrow
                        m_strMainKey = CStr(cGridData.Rows(nIndexSelectedRow).Cells(0).Value)
                        bOk = True

                        ' The loop stops at the first matching row; the row is applied only with
                        ' bApplyParams.
                        If (bApplyParams) Then
                            'Creo una griglia di parametri
                            Dim cGridParamData As DataGridView
                            cGridParamData = New DataGridView
                            cGridParamData.ColumnCount = 2
                            populateGridparams(cGridData, cGridParamData, m_cParamArray, nIndexSelectedRow)

                            ApplyParameterUsingGrid(cGridParamData, m_cParamArray)
                            SetBOMInformations(True)
                            cGridParamData.Dispose()
                            cGridParamData = Nothing
                        End If
                        Exit For
                    End If
                Next

                ' Reaching here with the flag False means no row matched, and the shape name is
                ' added to the error text.
                If (bFindDataOk = False) Then
                    bOk = False
                    strErrors = strErrors & m_objShape.name & "  <Record Not Found>" & vbCrLf
                End If

            End If

        Else
            bOk = False
            strErrors = strErrors & m_objShape.name & "  <Error Reading Data> " & strDataPath & vbCrLf
        End If

        'aggiorno lo shape in cad
        m_objShape.update()

        cGridData.Dispose()
        cGridData = Nothing

        Return bOk
    End Function

    ''' <summary>
    ''' Builds a two-column name/value grid from the chosen data row, one row per data column.
    ''' Columns with an empty tag are copied read-only and only when the cell is non-empty. "@"
    ''' columns take the parameter's current value, or the cell's when that value is 0, rounded to 3
    ''' and editable. Other tags are skipped. A second pass resolves list-valued rows against free
    ''' parameters and fills the sub keys.
    ''' </summary>
    Private Sub populateGridparams(ByVal cGridData As DataGridView, ByRef cGridParam As DataGridView, ByVal cParamArray As ArrayList, ByVal iRowfound As Integer)

        With cGridParam
            ' One row per column: the last one no longer relies on the grid's new-row placeholder,
            ' which an undisplayed grid does not get under Mono.
            .Rows.Add(cGridData.Columns.Count)
            Dim nRowCount As Integer
            'prima riga inserisco il PartNumber
            If (iRowfound >= 0) Then
                nRowCount = 0

                Dim nColIndex As Integer
                ' PArtNumber
                For nColIndex = 0 To cGridData.Columns.Count - 1
                    ' The tag is compared late-bound, so an unset tag counts as empty.
                    If (cGridData.Columns(nColIndex).Tag = "") Then
                        .Rows(nRowCount).Cells(0).Value = cGridData.Columns(nColIndex).Name
                        If Not (cGridData.Rows(iRowfound).Cells(nColIndex).Value Is Nothing) Then
                            If (cGridData.Rows(iRowfound).Cells(nColIndex).Value.ToString.StartsWith("[")) Then
                                .Rows(nRowCount).Cells(1).Value = cGridData.Rows(iRowfound).Cells(nColIndex).Value
                            Else
                                .Rows(nRowCount).Cells(1).Value = cGridData.Rows(iRowfound).Cells(nColIndex).Value
                            End If
                            .Rows(nRowCount).Cells(1).ReadOnly = True

                            nRowCount = nRowCount + 1
                        End If
                    ElseIf (cGridData.Columns(nColIndex).Tag = "@") Then
                        Dim cParamValue As Double

                        cParamValue = 0
                        GetParameterValue(cGridData.Columns(nColIndex).Name, cParamArray, cParamValue)

                        Dim UnitUtl As New ICAOCommon.UnitUtils
                        cParamValue = UnitUtl.ConvertUnits(m_objShape.Page, cParamValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_iUnit)

                        ' Valuto se ho le parentesi quadre
                        If Not (cGridData.Rows(iRowfound).Cells(nColIndex).Value Is Nothing) Then
                            If (cGridData.Rows(iRowfound).Cells(nColIndex).Value.startswith("[")) Then
                                Dim strNewValue As String
                                strNewValue = cGridData.Rows(iRowfound).Cells(nColIndex).Value.replace("[", "")
                                strNewValue = strNewValue.replace("]", "")
                                Dim strVal() As String = strNewValue.Split(";")
                                ' A value of 0 means either no such parameter or a real zero; the
                                ' first listed value is then used, so "[10;12;16]" gives 10.
                                If (cParamValue = 0) Then
                                    'se trova sempre 1 cParamValue se diverso da o
                                    cParamValue = Val(strVal(0).Replace(",", "."))
                                End If
                                .Rows(nRowCount).Cells(0).Value = cGridData.Columns(nColIndex).Name
                                .Rows(nRowCount).Cells(1).Value = System.Math.Round(Val(cParamValue.ToString.Replace(",", ".")), 3)
                                .Rows(nRowCount).Cells(1).ReadOnly = False
                                nRowCount = nRowCount + 1

                            Else

                                If (cParamValue = 0) Then
                                    cParamValue = cGridData.Rows(iRowfound).Cells(nColIndex).Value
                                End If
                                .Rows(nRowCount).Cells(0).Value = cGridData.Columns(nColIndex).Name
                                .Rows(nRowCount).Cells(1).Value = System.Math.Round(Val(cParamValue.ToString.Replace(",", ".")), 3)
                                .Rows(nRowCount).Cells(1).ReadOnly = False
                                nRowCount = nRowCount + 1


                            End If

                        End If

                    End If

                Next

                ' The first three list-valued rows that match a free parameter fill SubKey1 to
                ' SubKey3 in order. The counter advances per matching parameter, so one row
                ' matching two parameters uses two slots.
                Dim iSubkeyCounter As Integer = 1

                ' Threat secondary parameters
                For i As Integer = 0 To .Rows.Count - 1
                    ' Rows past the filled count have no value and are skipped; "@" rows were
                    ' written as numbers, so only copied list cells reach the check below.
                    If Not (.Rows(i).Cells(1).Value Is Nothing) Then
                        If .Rows(i).Cells(1).Value.ToString.StartsWith("[") Then
                            Dim objParam As Object
                            For ncount As Integer = 0 To cParamArray.Count - 1
                                objParam = cParamArray(ncount)

                                ' Loop on instance parameters
                                For nParameterIndex As Integer = 1 To objParam.NumberOfParameters
                                    ' Get parameter
                                    Dim lParID As Long
                                    lParID = objParam.GetParameterAt(nParameterIndex)

                                    ' Find parameter name
                                    Dim strParamName As String
                                    strParamName = objParam.ParameterName(lParID)

                                    ' Get parameter value
                                    If (strParamName = .Rows(i).Cells(0).Value.trim()) Then
                                        If (objParam.ParameterExpression(lParID) = "") Then

                                            'Cerco il valore attuale sul grafico
                                            Dim dParamValue As Double
                                            Dim UnitUtl As New ICAOCommon.UnitUtils
                                            dParamValue = GetParamValue(.Rows(i).Cells(1).Value.ToString, UnitUtl.ConvertUnits(m_objShape.Page, objParam.ParameterValue(lParID), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_iUnit))
                                            .Rows(i).Cells(1).Value = dParamValue.ToString.Replace(",", ".")

                                            Select Case iSubkeyCounter
                                                Case 1
                                                    m_strSubKey1 = CStr(.Rows(i).Cells(1).Value)
                                                Case 2
                                                    m_strSubKey2 = CStr(.Rows(i).Cells(1).Value)
                                                Case 3
                                                    m_strSubKey3 = CStr(.Rows(i).Cells(1).Value)
                                            End Select
                                            iSubkeyCounter += 1
                                        End If
                                    End If

                                Next
                            Next
                        End If
                    End If

                Next


            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the current value if it equals a listed entry at 5 decimals, otherwise returns the
    ''' first entry rounded to 5. With "[1.5;2;3]", current 2.000001 is returned as is, while 2.5
    ''' gives 1.5. Val reads "1,5" only up to the comma, as 1.
    ''' </summary>
    Private Function GetParamValue(ByVal strValues As String, ByVal dCurrentValue As Double) As Double
        Dim strVals() As String
        Dim indexOfValues As Integer
        Dim bFound As Boolean
        Dim aStringSep(0) As Char

        strValues = strValues.Replace("[", "")
        strValues = strValues.Replace("]", "")
        aStringSep(0) = ";"
        strVals = strValues.Split(aStringSep)
        bFound = False
        For indexOfValues = 0 To strVals.Length - 1
            If (System.Math.Round(dCurrentValue, 5) = System.Math.Round(Val(strVals(indexOfValues)), 5)) Then
                bFound = True
                Return dCurrentValue
            End If
        Next

        If (bFound = False) Then
            GetParamValue = System.Math.Round(Val(strVals(0)), 5)
        Else
            GetParamValue = System.Math.Round(Val(strVals(0)), 5)
        End If

    End Function

    ''' <summary>
    ''' Copies the 16 values row by row into a 4x4 matrix. Only elements 12 to 14, the translation
    ''' row, are converted from inches to millimetres, with Nothing passed as page although the page
    ''' is set on the converter.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim dblMat4(3, 3) As Double

        Dim UnitsConv As New ICAOCommon.UnitUtils
        Dim dblIcMtx As New ICMatrix4d

        UnitsConv.Page = objPage

        dblMat4(0, 0) = mtx(0)
        dblMat4(0, 1) = mtx(1)
        dblMat4(0, 2) = mtx(2)
        dblMat4(0, 3) = mtx(3)
        dblMat4(1, 0) = mtx(4)
        dblMat4(1, 1) = mtx(5)
        dblMat4(1, 2) = mtx(6)
        dblMat4(1, 3) = mtx(7)
        dblMat4(2, 0) = mtx(8)
        dblMat4(2, 1) = mtx(9)
        dblMat4(2, 2) = mtx(10)
        dblMat4(2, 3) = mtx(11)
        dblMat4(3, 0) = UnitsConv.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        dblMat4(3, 1) = UnitsConv.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        dblMat4(3, 2) = UnitsConv.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        dblMat4(3, 3) = mtx(15)

        dblIcMtx.SetMatrix(dblMat4)
        Return dblIcMtx
    End Function

    ''' <summary>
    ''' Computes where the component lands, in inches. The pick point comes from the hit element, or
    ''' from hit point 0 when nothing was hit, and the surface normal is read at the index of the
    ''' shape-path count. A rotation mapping the origin's Z axis onto the drop point and normal is
    ''' combined with the parent matrix and its translation taken. When the combination leaves the
    ''' parent matrix unchanged, the drop point is transformed directly instead.
    ''' </summary>
    Private Function GetDropPositionInScene(ByVal hook As Object, ByVal mtxIC As ICMatrix4d) As ICVector4d
        Dim nX As Double
        Dim nY As Double
        Dim nZ As Double
        Dim nPX As Double
        Dim nPY As Double
        Dim nPZ As Double
        Dim nAX As Double
        Dim nAY As Double
        Dim nAZ As Double
        Dim nA As Double
        Dim ptDrop As New ICVector4d
        Dim VctNormal As ICVector4d
        Dim VctSurf As ICVector4d
        Dim nNorX As Double
        Dim nNorY As Double
        Dim nNorZ As Double
        Dim ptRef As ICVector4d
        Dim mtxFinal As ICMatrix4d
        Dim ptFinal As ICVector4d

        If Not (hook.HitElement Is Nothing) Then
            nX = (hook.HitElement).PickPointX
            nY = (hook.HitElement).PickPointY
            nZ = (hook.HitElement).PickPointZ
        Else
            nX = hook.HitPointX(0)
            nY = hook.HitPointY(0)
            nZ = hook.HitPointZ(0)
        End If

        ptDrop.SetPosition(nX, nY, nZ)

        nNorX = hook.HitNormalX(hook.ShapePath.Count)
        nNorY = hook.HitNormalY(hook.ShapePath.Count)
        nNorZ = hook.HitNormalZ(hook.ShapePath.Count)
        VctSurf = New ICVector4d
        VctSurf.SetPosition(nNorX, nNorY, nNorZ)
        VctSurf.Normalize()
        VctNormal = New ICVector4d
        VctNormal.SetPosition(0, 0, 1.0)
        ptRef = New ICVector4d
        ptRef.SetPosition(0, 0, 0)
        mtxFinal = New ICMatrix4d
        mtxFinal.SetRotationFromPtAndVecToPtAndVec(ptRef, VctNormal, ptDrop, VctSurf)
        mtxFinal.MultiplySelfByMatrix(mtxIC)
        mtxFinal.GetTranslation(nPX, nPY, nPZ)

        mtxFinal.GetAxisAndAngle(nAX, nAY, nAZ, nA)

        If (mtxIC.IsMatrixEqual(mtxFinal)) Then
            'Non cambia nulla torno il punto drop
            ptFinal = mtxIC.MultiplyByPoint(ptDrop)
            ptFinal.GetPosition(nPX, nPY, nPZ)
        End If

        Dim ptFinalUnit As New ICVector4d
        Dim UnitUtl As New ICAOCommon.UnitUtils

        nPX = UnitUtl.ConvertUnits(hook.application.activepage, nPX, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
        nPY = UnitUtl.ConvertUnits(hook.application.activepage, nPY, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
        nPZ = UnitUtl.ConvertUnits(hook.application.activepage, nPZ, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
        ptFinalUnit.SetPosition(nPX, nPY, nPZ)
        Return ptFinalUnit
    End Function

    ''' <summary>
    ''' Fills defaults for a fresh drop from saved settings keyed by the component's data-file name:
    ''' ID type and data file, BOM and part-number options, authored state, INI fields and material.
    ''' It then writes the Material custom property and the initial BOM label. It needs m_objShape
    ''' and m_cIZElement set first.
    ''' </summary>
    Private Sub UpdateDataInfo()
        ' Prendo directory norma 
        Dim strFileData As String

        ' Get normativa default from Setting
        If (m_strNormaDir = "") Then
            m_strNormaDir = GetSetting("IronPROXT-IPROLibrary", "Norma", "Name", "")
        End If

        ' Default file data
        strFileData = GetDataFile(m_objShape)
        ' For example an IdxType of "2" is tried first; if no file name comes back for 2, type 0
        ' is tried once, while a type of 0 gets no retry.
        m_iIDType = Val(GetSetting("IronPROXT-IPROLibrary", strFileData, "IdxType", "0"))
        m_strDataFile = DataUtils.GetDataFileName(m_strNormaDir & "\" & strFileData, m_iIDType)

        If (m_strDataFile = "") Then
            If (m_iIDType > 0) Then
                ' In caso di warning reimposto 
                m_iIDType = 0
                m_strDataFile = DataUtils.GetDataFileName(m_strNormaDir & "\" & strFileData, m_iIDType)
            End If
        End If

        ' get PartNumber generation
        m_bAddToBOM = (Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "AddToBOM", "1")) <> 0)
        m_iAutoPartNumber = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "PNMode", "0"))
        ' The setting text converts to Boolean implicitly, so "0" gives False and "1" gives True.
        m_bSetPartNameUsingDescr = GetSetting("IronPROXT-IPROLibrary", "Dialog", "PartNameUsingDescr", "0")

        ' get LibraryComponentAutored State
        m_bAutoredState = CBool(GetSetting("IronPROXT-IPROLibrary", "AuthoredState", "State", "1"))

        Dim nPrimaryKey As Integer

        ' get last Primary Key
        nPrimaryKey = Val(GetSetting("IronPROXT-IPROLibrary", strFileData, "IdxPrimaryKey", "0"))

        ' Get default propriety descrizioni
        DataUtils.GetCompINIFields(m_strNormaDir & "\" & strFileData, m_iIDType, m_strDescrType, m_strPNSchema, m_strDescrSchema, m_strFileMaterial)

        ' Get default propriety materiali
        Dim nPrimaryKeyMaterial As Integer
        Dim strMaterialEquivalent As String
        Dim strDefaultMaterialFolder As String

        strMaterialEquivalent = ""

        ' get Default Material Folder
        strDefaultMaterialFolder = GetMaterialFolder()

        nPrimaryKeyMaterial = Val(GetSetting("IronPROXT-IPROLibrary", strFileData, "IdxMaterial", "0"))

        ' get default properties of materials file 'mm'
        DataUtils.GetMaterialInfo(strDefaultMaterialFolder & m_strFileMaterial, nPrimaryKeyMaterial, m_strMatCode, m_dblDensity, strMaterialEquivalent)
        ' Material code and density


        ' Storing material code as custon data of piece (XMP)
        Dim cCustomPropMgr As IZCustomPropMgr
        ' Indexing the element with True gives its custom-property manager; a failure to add
        ' Material is ignored.
        cCustomPropMgr = m_cIZElement(True)
        Try
            cCustomPropMgr.AddCustomProp("Material", m_strMatCode, True)
        Catch ex As Exception

        End Try


        ' Set default information
        '------------------------
        ' Label default information
        Call SetBOMInformations(False)

    End Sub

    ''' <summary>
    ''' Restores each free parameter from the snapshot entry with the same object index, 1-based
    ''' position and name. For example "0;2;Length ; 150.5" splits into "0", "2", "Length " and "
    ''' 150.5"; the name is trimmed and Val skips the leading space, giving 150.5. Entries are
    ''' stored raw, so no unit conversion applies.
    ''' </summary>
    Private Sub ResetParameters()
        Dim objParam As Object
        Dim lParID As Long
        Dim strParamName As String

        For i As Integer = 0 To m_cParamArray.Count - 1
            objParam = m_cParamArray(i)
            For nrow As Integer = 1 To objParam.NumberOfParameters
                lParID = objParam.GetParameterAt(nrow)
                strParamName = objParam.ParameterName(lParID)

                If (objParam.ParameterExpression(lParID) = "") Then
                    Dim iAx As Integer
                    For iAx = 0 To m_strOrgParams.Length - 1
                        If Not (m_strOrgParams(iAx) = "") Then
                            Dim strOrigin() As String
                            strOrigin = m_strOrgParams(iAx).Split(";")
                            If ((Val(strOrigin(0)) = i) And (Val(strOrigin(1)) = nrow) And (strOrigin(2).Trim() = strParamName)) Then
                                objParam.ParameterValue(lParID) = Val(strOrigin(3))

                                Exit For
                            End If
                        End If
                    Next

                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends one snapshot entry per free parameter; m_strOrgParams must already be allocated, as
    ''' DropHook does with ReDim, because its length is read before each append.
    ''' </summary>
    Private Sub GetOriginalParams()
        ' Thid sub will be use to restore original params
        ' Fixed to same problems with arcs ------
        Dim objParam As Object
        Dim lParID As Long
        Dim strParamName As String
        Dim dParValue As Double

        For i As Integer = 0 To m_cParamArray.Count - 1
            objParam = m_cParamArray(i)
            For nrow As Integer = 1 To objParam.NumberOfParameters
                lParID = objParam.GetParameterAt(nrow)
                strParamName = objParam.ParameterName(lParID)
                If (objParam.ParameterExpression(lParID) = "") Then
                    dParValue = objParam.ParameterValue(lParID)
                    Debug.Print(strParamName & " = " & CStr(dParValue))
                    ReDim Preserve m_strOrgParams(m_strOrgParams.Length)
                    ' The comma is turned into a point so ResetParameters can read the value back
                    ' with Val under any culture.
                    m_strOrgParams(m_strOrgParams.Length - 1) = CStr(i) & ";" & nrow & ";" & strParamName & " ; " & dParValue.ToString.Replace(",", ".")
                End If
            Next
        Next

    End Sub
End Class
