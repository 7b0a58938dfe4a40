' Builds a seal-ring part in the host CAD scene from one row of a library data file, and later
' lets the user edit that part. It also fills the part's bill-of-materials fields and custom
' properties. Creation runs Create or CreateInPart, then CreateComponent for the geometry, then
' setBOMInformations, which ends with SetData storing every parameter as variables on the shape.
' Editing runs in the reverse direction. DblClick calls GetData to read those variables back,
' LoadData to reload the data row, and GetBOMInformation to read the BOM state, then opens the
' edit dialog. The norm ID, data file, code, unit and ring type must be set before CreateInPart,
' because they locate and shape the row.
Option Explicit On
Imports System.Windows.Forms
Imports ICAOCommon
Imports DordaTra
Imports interop.ICApiIronCAD
Imports IPROGetICOpenDialogs
Imports IPROMain

''' CARATTERISTICHE DI COMPONENTE
''' 1 - ALBERO
''' 2 - FORO
''' 3 - TIPO D'ANELLO
''' 4 - CODICE DI MISURA
''' 5 - MATERIALE
''' 6 - OFFSET
<System.Runtime.InteropServices.Guid("D11F00B4-EAB9-11D4-85B0-00E08110F9CF"), _
 System.Runtime.InteropServices.ProgId("AnelliTenuta.ANTenuta"), _
 System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class AnTenuta
    'Private Data
    Private m_iHRingType As Integer
    ''' <summary>
    ''' D1 and D2 are held in scene units: CreateComponent converts them from m_iUnit, and SetData
    ''' stores them as they are.
    ''' </summary>
    Private m_dblD1 As Double
    Private m_dblD2 As Double
    Private m_dblTh As Double
    ''' <summary>
    ''' Extra size picked in CreateComponent from the shaft diameter and passed to every ring
    ''' builder.
    ''' </summary>
    Private m_dblSm As Double
    ''' <summary>
    ''' Zero means "not assigned yet": CreateInPart then asks GenerateUniqueID for a value, so a
    ''' preset ID is kept.
    ''' </summary>
    Private m_lngCompID As Long
    Private m_iDirection As Integer
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    ''' <summary>
    ''' Last column of the data row, trimmed; it replaces the &lt;X&gt; token in part number,
    ''' description, name and custom values.
    ''' </summary>
    Private m_strPNData As String
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Mode read by setBOMInformations: 0 fills part number and description from templates, 2 only
    ''' the part number, 3 only the description, and 1 skips the templates.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Title/value pairs mirrored to the part's custom properties; GetBOMInformation and
    ''' setBOMInformations fill it 0-based, GetCustomData 1-based.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element handle kept by GetBOMInformation and setBOMInformations, exposed through
    ''' IZElementPart.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which the data file's dimensions are written; GetData falls back to millimeters when
    ''' the stored unit is undefined.
    ''' </summary>
    Private m_iUnit As UnitUtils.ICUnit

    'Class Constants
    Private Const DENSITY = 0.9
    ''' <summary>
    ''' Same GUID as the class attribute, passed to SetShapeBehavior so the shape is bound to this
    ''' component class.
    ''' </summary>
    Private Const CLASS_ID As String = "{D11F00B4-EAB9-11D4-85B0-00E08110F9CF}"

    ''' <summary>
    ''' Handle Default Constructor case
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' PreCondition:   Shape Part
    ''' collects information based on existing part
    ''' </summary>
    ''' <remarks>
    ''' Restriction: Construction of this object when a part exist
    ''' </remarks>
    Public Sub New(ByVal objShapePart As Object)
        'Set Local Var(s)
        m_objShapePart = objShapePart
        ' Extract Data
        GetData(m_objShapePart)
        'IFinder Data
        GetBOMInformation()
    End Sub
    ''' <summary>
    ''' Unit used to read the data row; it is stored on the part by SetData and restored by GetData.
    ''' </summary>
    Public Property UnitOfMeasure() As UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal m_iUnit As UnitUtils.ICUnit)
            ' The setter's parameter shadows the field name, so Me is needed to reach the field.
            Me.m_iUnit = m_iUnit
        End Set
    End Property

    ''' <summary>
    ''' When True, setBOMInformations names the part and its links after the final description
    ''' instead of the part-number name.
    ''' </summary>
    Public Property PartNameUsingDescr() As Boolean
        Get
            PartNameUsingDescr = m_bSetPartNameUsingDescr
        End Get
        Set(ByVal value As Boolean)
            m_bSetPartNameUsingDescr = value
        End Set
    End Property

    ''' <summary>
    ''' PreCondition:   none
    ''' post Condition: None
    ''' </summary>
    Public ReadOnly Property ShaftDiameter() As Double
        Get
            ' Value in scene units, as converted in CreateComponent or restored by GetData.
            ShaftDiameter = m_dblD1
        End Get
    End Property

    Public ReadOnly Property RingDiameter() As Double
        Get
            RingDiameter = m_dblD2
        End Get
    End Property

    ''' <summary>
    ''' sets comp unique id
    ''' </summary>
    ''' <remarks>
    ''' Restriction: Input
    ''' </remarks>
    Public Property CompUniqueID() As Long
        Get
            ' Set before CreateInPart to keep an existing ID; left at 0 a new one is generated.
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets Handle to Shape Part 
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object
        Get
            ShapePart = m_objShapePart
        End Get
    End Property

    ''' <summary>
    ''' Gets Handle to IZElementPart
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
    End Property
    ''' <summary>
    ''' Ring type 1, 2 or 3 selects the builder in CreateComponent; it also keys the part-number and
    ''' custom-data lookups in the INI file.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            IDTypeComponent = m_iHRingType
        End Get
        Set(ByVal Value As Integer)
            m_iHRingType = Value
        End Set
    End Property

    ''' <summary>
    ''' Selects the library data folder through GetLibraryDataFolder for both the data row and the
    ''' material file.
    ''' </summary>
    Public Property IDNormativa() As Integer
        Get
            IDNormativa = m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property

    Public Property Normative() As String
        Get
            Normative = m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            NormativeDescription = m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    ''' <summary>
    ''' Row key passed to GetComponentData and the text that replaces the &lt;C&gt; token.
    ''' </summary>
    Public Property Code() As String
        Get
            Code = m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Material = m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property
    ''' <summary>
    ''' File name appended to the norm data folder and the component folder to locate the row.
    ''' </summary>
    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Material file, under the norm data folder, read by GetMaterialInfo only when a template
    ''' holds &lt;Mc&gt; or &lt;Md&gt;.
    ''' </summary>
    Public Property FileMaterial() As String
        Get
            FileMaterial = m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property
    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    ''' <summary>
    ''' See m_iAutoPartNumber for the meaning of 0 to 3; values outside those leave part number and
    ''' description unchanged.
    ''' </summary>
    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Array shared with the dialog; setBOMInformations rebuilds the part's custom properties from
    ''' it.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to the ring builders; Create resets it to 0 before building.
    ''' </summary>
    Public Property Direction() As Integer
        Get
            Direction = m_iDirection
        End Get
        Set(ByVal nDirection As Integer)
            m_iDirection = nDirection
        End Set
    End Property

    ''' <summary>
    ''' Executes the show dialog to edit the information.
    ''' </summary>
    ''' <param name="objPart">Target part</param>
    ''' <param name="x">x</param>
    ''' <param name="Y">y</param>
    ''' <remarks>
    ''' Restriction: Valid page handle, target part to edit, x and y are referred relative to the scene.
    ''' </remarks>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        'Local Vars

        Dim cIPROLicense As New IPROMain.IPROLic
        Dim strCode As Long = 0
        Dim lKey As Long = 0
        Dim cBApp As IZBaseApp
        Dim lHWnd As Integer
        Dim cOpenWin As GetICOpenWindows
        Dim bLicensed As Boolean = False
        ' Late-bound access: the host application object is reached through the part.
        Dim objApp As Object = objPart.application

        cBApp = Nothing
        Try
            ' Each of the two host app properties is tried in its own Try, so a host lacking one
            ' still reaches the other.
            cBApp = objApp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try
            If cBApp Is Nothing Then
                cBApp = objApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        ' The process ID is used only for the open-dialog check; lHWnd is reused later for the
        ' window handle.
        lHWnd = cBApp.GetProcessID()

        cOpenWin = New GetICOpenWindows
        ' A modal window already open in the host process stops the edit before any data is read.
        If Not cOpenWin.AreAllDialogsClosed(lHWnd) Then
            '1)Something is modal on top of this App do not allow
            Exit Sub
        End If

        ' Both branches only decide bLicensed, which reaches the dialog as LicenseExpired.
        If cIPROLicense.IsIronCADAddinVersion Then
            cIPROLicense.SilentMode = False
            Dim en As IPROMain.IPROLic.LicenseAddinType
            en = cIPROLicense.VerifyIronCADAddInLicense(cBApp)
            Select Case en
                Case IPROLic.LicenseAddinType.Full
                    bLicensed = True
                Case IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIPROLicense.SilentMode = True
            lKey = cIPROLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", strCode)
            If lKey - strCode <> 15061985 Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If

        ' Set Local Var(s)
        m_objShapePart = objPart

        'Get Data from part
        If Not GetData(objPart) Then
        Else
            'Uniform data to String
            LoadData()

            ' Extract Data
            If Not GetBOMInformation() Then
            Else

                ' The dialog opens only when the stored variables match this component and the BOM
                ' data can be read; otherwise the double-click does nothing.
                Dim objAddSeal As New dlgHolderRings
                ' lHWnd now holds the host window handle, wrapped so the dialog is shown owned by
                ' the host window.
                lHWnd = objPart.application.hwnd
                Dim wrapper As Win32HWNDWrapper = New Win32HWNDWrapper(lHWnd)
                objAddSeal.OnEdit = True
                objAddSeal.ComponentToEdit = Me
                objAddSeal.LicenseExpired = Not bLicensed
                objAddSeal.PartToEdit = objPart
                ' OnEdit and ComponentToEdit are set before Show, so the dialog edits this
                ' instance and its fields loaded above.
                objAddSeal.Show(wrapper)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a compound shape under the parent's current level and builds the ring in it; the new
    ''' shape is returned even when CreateInPart fails.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        ' Set Local Var(s)
        m_iDirection = 0

        ' Get Scene Utils Handle
        Dim cSUtils As New SceneUtils

        ' Define Current Level
        Dim objCurrent As Object = cSUtils.GetShapeHistory(objParent)

        'Creates a part shape in the current level
        m_objShapePart = objCurrent.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add

        ' The Boolean result of CreateInPart is discarded here.
        CreateInPart(m_objShapePart)
        cSUtils = Nothing
        ' Callers get the shape even if no geometry was built in it.
        Return m_objShapePart
    End Function

    ''' <summary>
    ''' Rebuilds the ring inside an existing shape: it reads the data row, deletes the shape's
    ''' children, builds new geometry, orients it and writes BOM and stored data. It returns False,
    ''' leaving the shape's children as they were, when the row cannot be read.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim strDir As String = ""
        Dim strPath As String = ""
        Dim strValues() As String = Nothing
        ' Set Unique ID
        If m_lngCompID = 0 Then m_lngCompID = GenerateUniqueID()

        ' Reset part's behavior shape to default
        ResetShapeBehavior(objShape)

        ' Instance the object into the caller's object
        m_objShapePart = objShape

        ' Get Component's Dimension
        strDir = ""
        strPath = ""
        ' Path = norm data folder + component folder + data file name, concatenated without
        ' separators.
        strDir = GetLibraryDataFolder(m_iIDNorma)
        strPath = GetLibraryCompFolder(0)

        ' strValues gets the row for m_strCodice in m_iUnit; CreateComponent reads elements 1 to 3
        ' as D1, D2 and thickness.
        If Not GetComponentData(strDir & strPath & m_strDataFile, _
                                         m_strCodice, _
                                         m_iUnit, _
                                         strValues) Then
        Else
            ' The part-number data (<X>) of the row, as LoadData reads it.
            m_strPNData = strValues(strValues.Length - 1).Trim
            'Carica gli attributi degli oggetti della geometria
            ' Esegue automaticamente la funzione di Creazione Componente
            Dim objSceneUtils As Object = New SceneUtils
            Dim objCurrent As Object
            Dim iLinkCount As Integer
            Dim iCount As Integer
            Dim itemLink As Object
            Dim objItems As Object
            objCurrent = objSceneUtils.GetShapeHistory( _
                objShape)
            objItems = objCurrent.Shapes

            'Count the shapes
            iLinkCount = objItems.Count
            ' Deleting from the last index down keeps the lower indexes valid while items are
            ' removed.
            For iCount = iLinkCount To 1 Step -1
                itemLink = objItems.Item(iCount)
                'toglie le forme esistenti
                If Not itemLink Is Nothing Then
                    objSceneUtils.DeleteShape(itemLink)
                End If
            Next iCount

            objSceneUtils = Nothing
            ''''''''''''''''''''''''''''''''''''''''''''
            'New Crea/Ricrea i componenti di forma
            ''''''''''''''''''''''''''''''''''''''''''''
            Call CreateComponent(strValues, True)
            ' The page is updated before behavior, orientation and tri-ball are set on the new
            ' geometry.
            m_objShapePart.page.update()

            'Imposta lo shape behavior AnTenuta
            Call SetShapeBehavior(m_objShapePart, CLASS_ID)

            'Orienta le forme con l'asse Z puntato 
            'verso il raggio più basso del pezzo
            Call SetSurfaceNormal(m_objShapePart)

            ' The tri-ball is placed at depth minus the ring thickness, for example Z = -7 for a
            ' thickness of 7 scene units.
            Call SetTriBallPosition(m_objShapePart, 0, 0, -m_dblTh)

            'Set des code
            CreateInPart = setBOMInformations(m_objShapePart)
        End If
    End Function
    ''' <summary>
    ''' Fills part number, description and part name from INI templates, writes them to the part's
    ''' BOM, and rebuilds the custom properties. It then stores all parameters with SetData and
    ''' always returns True. Template tokens: &lt;C&gt; code, &lt;M&gt; material, &lt;N&gt; norm,
    ''' &lt;ND&gt; norm description, &lt;X&gt; part-number data, &lt;Mc&gt;/&lt;Md&gt; material
    ''' info.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        'Local Var
        Dim cIZElem As IZElement
        Dim cIZPart As IZPart
        Dim cIZPartProp As IZPartProperty
        Dim strDesCode As String
        Dim strNewDesCode As String
        Dim strPartNumber As String
        Dim strDescription As String

        'Find part's Data Folder
        strDesCode = ""
        strNewDesCode = ""
        ' strDesCode is the norm data folder here, not the stored design code; strNewDesCode stays
        ' empty, so the material path is folder plus material file.
        strDesCode = GetLibraryDataFolder(m_iIDNorma)

        ' Set Local Var(s)
        m_objShapePart = objShape

        ' Create BOM Information
        Dim strPNNAme As String = ""
        ' The same INI file is read for the templates and, further down, for the custom-property
        ' definitions.
        Dim strFileINI As String = GetLibraryINIFile(0)

        Dim bRes As Boolean

        ' Mode 1 keeps the part number and description already held by the object.
        If Not m_iAutoPartNumber = 1 Then


            strDescription = ""
            strPartNumber = ""
            bRes = GetPartNumberAndDescription(strDesCode, _
                                             strFileINI, _
                                             m_iHRingType, _
                                             strPartNumber, _
                                             strDescription)


            If bRes Then
                ' Tabs are stripped so padding in the INI value does not reach the part number.
                strPartNumber = strPartNumber.Trim.Replace(vbTab, "")
                Dim strCHName As String = ""
                Dim strCHDescr As String = ""

                Dim bDesName As Boolean = False
                ' "@" splits the template into a part-number part and a part-name part, e.g.
                ' "<C>-<M>@Ring <C>" with code 20x30x7 and material NBR gives part number
                ' 20x30x7-NBR and name "Ring 20x30x7".
                If strPartNumber.Contains("@") Then
                    Dim sep() As Char = {"@"}
                    ' Empty pieces are dropped, so a template with nothing before "@" puts the
                    ' name part at index 0.
                    Dim tmps() As String = strPartNumber.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                    strPartNumber = tmps(0).Trim
                    bDesName = True
                    strPNNAme = tmps(1).Trim
                    strPNNAme = strPNNAme.Replace("<C>", m_strCodice)
                    strPNNAme = strPNNAme.Replace("<M>", m_strMatCode)
                    strPNNAme = strPNNAme.Replace("<N>", m_strNorma)
                    strPNNAme = strPNNAme.Replace("<ND>", m_strNormDescr)
                    strPNNAme = strPNNAme.Replace("<X>", m_strPNData)
                    strPNNAme = strPNNAme.Replace("<Mc>", "")
                    strPNNAme = strPNNAme.Replace("<Md>", "")
                End If

                ' <M> is replaced before <Mc> and <Md>, but neither of those contains "<M>", so
                ' they survive until their own step.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strPartNumber
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)

                    ' Material info is read only when needed; its results are kept in strCHName
                    ' and strCHDescr for the description step.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        Call GetMaterialInfo(strDesCode & strNewDesCode & m_strFileMaterial, _
                                             m_strMatCode, strCHName, strCHDescr)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strCHName)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strCHDescr)
                    End If
                    ' Without "@", the part is named after the resolved part number, taken before
                    ' the prefix is added.
                    If Not bDesName Then strPNNAme = m_strPartNumber
                    ' The prefix goes into the BOM part number only, never into the part name.
                    If m_bUsePNPrefix Then m_strPartNumber = m_strPNPrefix & m_strPartNumber
                End If

                ' Mode 3 also reaches here, so the description can be rebuilt while the part
                ' number stays as it is.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDescription = strDescription.Trim.Replace(vbTab, "")
                    m_strDescription = strDescription
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' Material info is read again only if the part-number step did not fetch
                        ' it, or fetched nothing.
                        If strCHName = "" And strCHDescr = "" Then
                            Call GetMaterialInfo(strDesCode & strNewDesCode & m_strFileMaterial, _
                                                 m_strMatCode, strCHName, strCHDescr)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strCHName)
                        m_strDescription = m_strDescription.Replace("<Md>", strCHDescr)
                    End If

                End If
            End If

        Else

        End If

        ' This overrides any name from the template, and applies in every mode, including 1.
        If m_bSetPartNameUsingDescr Then strPNNAme = m_strDescription

        ' An empty name leaves the shape and its links with their current names.
        If Not strPNNAme = "" Then
            m_objShapePart.name = strPNNAme
            Dim objItemLinks As Object
            objItemLinks = m_objShapePart.Links
            If Not objItemLinks Is Nothing Then
                Dim idx As Integer
                ' Each link of the part gets the same name, so copies show the same label as the
                ' part.
                For idx = 1 To objItemLinks.Count
                    objItemLinks.Item(idx).Name = strPNNAme
                Next
            End If
        End If

        ' The shape is converted to an element so it can be viewed as IZPart and IZPartProperty
        ' through assignment.
        cIZElem = XformShapeToIZElement((m_objShapePart))

        cIZPart = cIZElem
        ' Set the internal IZElement
        m_cIZElement = cIZElem
        ' Set the part's Bill of Material Information
        cIZPart.BOMDescription = m_strDescription
        ' Mode 1 writes back whatever part number and description the object held, e.g. those read
        ' by GetBOMInformation or set by the dialog.
        cIZPart.BOMPartNumber = m_strPartNumber

        ' set included in bom state
        cIZPart.IncludedInBOM = m_bAddToBOM

        If m_tDCustoms Is Nothing Then
            ' ReDim (25) creates 26 slots, indexes 0 to 25.
            ReDim m_tDCustoms(25)
        End If
        Dim CIZProp As IZCustomPropMgr
        CIZProp = cIZElem.CustomPropMgr(True)

        Dim i As Integer

        ' The upper bound is read once, so the loop runs the original Count times, always removing
        ' at position 1.
        For i = 1 To CIZProp.Count
            CIZProp.RemoveAt(1)
        Next

        ' Measure and norm are always added first; slots 0 and 1 of the array mirror them.
        CIZProp.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
        CIZProp.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
        m_tDCustoms(0).strValue = m_strCodice
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
        m_tDCustoms(1).strValue = m_strNorma

        ' GetCustomDefined fills the array from the INI for this ring type, given a start index of
        ' 2; errors in this block are ignored, so the part keeps at least the two entries added
        ' above.
        Try
            GetCustomDefined(strDesCode, strFileINI, _
                                   m_iHRingType, m_tDCustoms, 2)

            ' Slot 0 holds the measure code and is skipped; <Mc> and <Md> are blanked here, not
            ' resolved.
            For i = 1 To m_tDCustoms.Length - 1
                If Not m_tDCustoms(i).strValue = "" Then
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<C>", m_strCodice)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<N>", m_strNorma)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<ND>", m_strNormDescr)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<X>", m_strPNData)
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Mc>", "")
                    m_tDCustoms(i).strValue = m_tDCustoms(i).strValue.Replace("<Md>", "")
                End If
            Next

            If Not m_tDCustoms Is Nothing Then
                If m_tDCustoms.Length > 0 Then
                    For i = 0 To m_tDCustoms.Length - 1
                        ' Measure, norm and length titles are skipped because the first two were
                        ' already added above.
                        If Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_MEASURE And _
                           Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_NORME And _
                           Not m_tDCustoms(i).strTitle = My.Resources.CUSTOM_LENGTH Then
                            ' Entries with an empty title or value are not added, so unused slots
                            ' create no properties.
                            If Not m_tDCustoms(i).strTitle = "" And Not m_tDCustoms(i).strValue = "" Then
                                CIZProp.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        'Set user data
        SetData(m_objShapePart)

        'set mass density
        Try
            cIZPartProp = cIZElem
            ' The density value is set inside Try, so a part type without this property does not
            ' stop the method.
            cIZPartProp.MassDensity = 900
        Catch ex As Exception

        End Try


        ' Failures above are either ignored or raised as exceptions, so the result never reports
        ' False.
        Return True
    End Function

    ''' <summary>
    ''' Converts D1, D2 and thickness from the data row's unit into scene units, then picks the
    ''' extra size. With bUpdateGeometry False, as LoadData calls it, only the fields are refreshed
    ''' and no shape is built.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, _
    ByVal bUpdateGeometry As Boolean)

        ' Get Geometry Values
        m_dblD1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit)
        m_dblD2 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
        m_dblTh = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)


        'Create Shape Composition 
        If ConvertFromSceneUnitToMM(m_objShapePart.page, m_dblD1) < 30 Then
            ' The shaft diameter in millimeters sets the extra size: below 30 gives 0.3 mm, 30 to
            ' 60 inclusive gives 0.4 mm, and above 60 gives 0.5 mm. For example, D1 = 45 mm gives
            ' 0.4 mm, converted to scene units.
            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.3, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        ElseIf ConvertFromSceneUnitToMM(m_objShapePart.page, m_dblD1) >= 30 And _
            ConvertFromSceneUnitToMM(m_objShapePart.page, m_dblD1) <= 60 Then
            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.4, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        Else
            m_dblSm = ConvertToSceneUnit(m_objShapePart.page, 0.5, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        End If

        ' Ring types other than 1, 2 and 3 build no geometry.
        Select Case m_iHRingType
            Case 1
                If bUpdateGeometry Then Call CreateAnello1(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)

            Case 2
                If bUpdateGeometry Then Call CreateAnello2(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)

            Case 3
                If bUpdateGeometry Then Call CreateAnello3(m_objShapePart, m_dblD1, m_dblD2, m_dblTh, m_dblSm, m_iDirection)

        End Select
    End Sub

    ''' <summary>
    ''' Reloads the data row named by the stored code and file, restoring thickness and extra size,
    ''' which are not stored on the part. It also restores m_strPNData, so it needs GetData to have
    ''' run first.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strDesCode As String
        Dim strSettings As String
        Dim strValues() As String = Nothing


        ' Find file where all descriptive information are stored
        strDesCode = ""
        strSettings = ""
        ' Same path as CreateInPart: norm data folder, then component folder, then data file.
        strDesCode = GetLibraryDataFolder(m_iIDNorma)
        strSettings = GetLibraryCompFolder(0)


        ' if data component i required, load DES file
        If GetComponentData(strDesCode & strSettings & m_strDataFile, _
                            m_strCodice, m_iUnit, strValues) Then
            ' get part number information
            m_strPNData = strValues(strValues.Length - 1).Trim
            'Set Dimension
            CreateComponent(strValues, False)
        End If

    End Function

    ''' <summary>
    ''' Reads BOM description, part number, BOM inclusion and custom properties from the part into
    ''' the fields, returning True. Any exception returns False and may leave the fields partly
    ''' filled.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean

        Dim cIZElem As IZElement
        Dim cIZPart As IZPart


        ' XformShapeToIZElement is called with m_objShapePart, so the shape must already be set,
        ' as the constructor and DblClick do.
        Try
            ' set the shape into an IZElement
            cIZElem = XformShapeToIZElement((m_objShapePart))

            ' set part so we can extract information
            cIZPart = cIZElem

            ' Get Internal IZEelement
            m_cIZElement = cIZElem

            ' get the bom informations
            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber

            ' get included in bom state
            m_bAddToBOM = cIZPart.IncludedInBOM

            Dim CIZProp As IZCustomPropMgr
            CIZProp = cIZElem.CustomPropMgr(True)

            ' 26 slots cover up to 26 properties at indexes 0 to 25.
            m_tDCustoms = New tCustomData(25) {}

            ' Above 25 properties, the array grows to Count + 6 slots; e.g. 30 properties give
            ' indexes 0 to 35.
            If CIZProp.Count > 25 Then
                ReDim m_tDCustoms(CIZProp.Count + 5)
            End If
            Dim iCount As Integer
            Dim sTitle As String
            Dim vVals As Object

            ' Here the array is 0-based, matching GetAt and setBOMInformations.
            For iCount = 0 To CIZProp.Count - 1
                sTitle = ""
                vVals = Nothing
                CIZProp.GetAt(iCount, sTitle, vVals)
                m_tDCustoms(iCount).strTitle = sTitle
                m_tDCustoms(iCount).strValue = Convert.ToString(vVals)
            Next
            Return True
        Catch ex As Exception

        End Try

        ' Reached only when the Try block threw.
        Return False
    End Function

    ''' <summary>
    ''' Writes all parameters to the shape's first variable component, creating one if none exists;
    ''' GetData reads the same variables back.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        ' Define Local Var(s)
        Dim objComponent As Object

        ' Check For existing component
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            ' Add & Set Variables
            objComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            ' An existing component is overwritten, not duplicated, so editing keeps one set of
            ' variables.
            objComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Set Variables
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeValDesSystem).Value = "IronPRO"
        ' GetData accepts the shape only when this type text matches and the components count
        ' below is 0.
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeValTypePart).Value = "ANTenuta"
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeValDesPartCode).Value = m_strDesCode
        ' Always written as 0, which is the value GetData requires.
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeNumComponents).Value = 0

        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                      IPROConstParts.DataVariables.eyeEnumTypeComponent).Value = m_iHRingType

        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeEnumIDComp).Value = CDbl(m_lngCompID)

        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeEnumAutoPN).Value = m_iAutoPartNumber

        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeEnumIDNormative).Value = m_iIDNorma
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeEnumDirection).Value = m_iDirection
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                              IPROConstParts.DataVariables.eyeEnumOffset).Value = 0

        ' Comma is turned into a dot because Val, used in GetData, reads only "." as decimal
        ' separator; e.g. 12,5 becomes "12.5" and reads back as 12.5, not 12.
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeArrD1).value = m_dblD1.ToString().Replace(",", ".")
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                               IPROConstParts.DataVariables.eyeArrD2).value = m_dblD2.ToString().Replace(",", ".")
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrNormative).Value = m_strNorma
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrCodMeasure).Value = m_strCodice
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrDataFile).Value = m_strDataFile
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrMaterialCode).Value = m_strMatCode
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrFileMaterial).Value = m_strFileMaterial
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeStrNormDescr).Value = m_strNormDescr
        ' CInt(True) is -1; GetData reads any nonzero value back as True.
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                                          IPROConstParts.DataVariables.eyeValUsePrefix).Value = CInt(m_bUsePNPrefix)
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                              IPROConstParts.DataVariables.eyeValPrefix).Value = m_strPNPrefix

        ' The unit is stored as its number; GetData maps an undefined unit to millimeters.
        objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                            IPROConstParts.DataVariables.eyeEnumUnit).Value = m_iUnit

    End Sub

    ''' <summary>
    ''' Restores the fields from the variables SetData wrote, and returns True only when the first
    ''' variable component exists, names this component type and has components count 0. Otherwise
    ''' it returns False and no field is changed. Thickness and extra size are not stored, so
    ''' LoadData must follow.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        Dim objComponent As Object

        ' Only the first variable component is read, matching the one SetData writes.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' Get Variables
            If objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                IPROConstParts.DataVariables.eyeValTypePart).Value = "ANTenuta" And _
            objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
               IPROConstParts.DataVariables.eyeNumComponents).Value = 0 Then
                ' Load Data
                m_strDesCode = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                               IPROConstParts.DataVariables.eyeValDesPartCode).Value
                m_iHRingType = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                               IPROConstParts.DataVariables.eyeEnumTypeComponent).Value
                m_lngCompID = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                          IPROConstParts.DataVariables.eyeEnumIDComp).Value
                m_iIDNorma = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                            IPROConstParts.DataVariables.eyeEnumIDNormative).Value
                m_iAutoPartNumber = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                            IPROConstParts.DataVariables.eyeEnumAutoPN).Value
                m_iDirection = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                           IPROConstParts.DataVariables.eyeEnumDirection).Value


                ' D1 and D2 come back in scene units, already converted when stored.
                m_dblD1 = Val(objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                                IPROConstParts.DataVariables.eyeArrD1).value)
                m_dblD2 = Val(objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                            IPROConstParts.DataVariables.eyeArrD2).value)
                m_strNorma = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                            IPROConstParts.DataVariables.eyeStrNormative).Value
                m_strCodice = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                          IPROConstParts.DataVariables.eyeStrCodMeasure).Value
                m_strDataFile = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                           IPROConstParts.DataVariables.eyeStrDataFile).Value
                m_strMatCode = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                          IPROConstParts.DataVariables.eyeStrMaterialCode).Value
                m_strFileMaterial = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                         IPROConstParts.DataVariables.eyeStrFileMaterial).Value
                m_strNormDescr = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                        IPROConstParts.DataVariables.eyeStrNormDescr).Value

                m_bUsePNPrefix = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                                          IPROConstParts.DataVariables.eyeValUsePrefix).Value
                m_strPNPrefix = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triName, _
                                                IPROConstParts.DataVariables.eyeValPrefix).Value
                m_iUnit = objComponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, _
                                                IPROConstParts.DataVariables.eyeEnumUnit).Value

                ' An undefined unit falls back to millimeters, so LoadData can still read the data
                ' row.
                If m_iUnit = UnitUtils.ICUnit.UNIT_UNDEFINED Then m_iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
                GetData = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Allocates Count + 1 slots so that the 1-based indexes fit. Slot 0 stays empty; slot i takes
    ''' property i - 1, as GetAt counts from 0.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim CIZProp As IZCustomPropMgr
        CIZProp = cIZElem.CustomPropMgr(True)

        ' Count + 1 slots, indexes 0 to Count, unlike the fixed size used in GetBOMInformation.
        m_tDCustoms = New tCustomData(CIZProp.Count) {}

        Dim iCount As Integer
        Dim sTitle As String
        Dim sValue As String

        For iCount = 1 To CIZProp.Count
            sTitle = ""
            sValue = ""
            CIZProp.GetAt(iCount - 1, sTitle, sValue)
            m_tDCustoms(iCount).strTitle = sTitle
            m_tDCustoms(iCount).strValue = sValue
        Next
    End Function
End Class
