' Wraps one O-ring as a component in an IronCAD scene: it builds the ring geometry from a row of a
' dimension table, saves its parameters in a variable component on the shape, and fills the BOM
' fields and custom properties of the matching part element. New rings go through Create, then
' CreateInPart, which clears the shape, runs CreateComponent and finishes with setBOMInformations.
' Existing rings are read back with GetData, LoadData and GetBOMInformation, either in the
' constructor or in DblClick before the edit dialog opens. CreateHollow cuts the ring's seat into
' the host part. It relies on the dimensions that CreateComponent left in the fields, so one of
' the loading paths must run first.
Imports DordaTra
Imports interop.ICApiIronCAD
Imports ICAOCommon

''' <summary>
''' The GUID in these attributes is the same text as CLASS_ID, which CreateInPart stores on the
''' shape as its behavior. If one is changed, the other must be changed with it.
''' </summary>
<System.Runtime.InteropServices.Guid("41FFE156-E64A-11D4-85AB-00E08110F9CF"), _
    System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), _
    System.Runtime.InteropServices.ProgId("Orings.Oring")> Public Class Oring

    ''' <summary>
    ''' The numbering starts at 1, and the value is saved in number slot 1 of the shape's variables.
    ''' CreateComponent groups the members as shaft, hole or press. CreateHollow cuts the seat with
    ''' CreateHOnShaft for the shaft and press types and with CreateHOnHole for the hole types.
    ''' </summary>
    Private Enum OringTypes
        OR_SHAFT_DYNAMIC = 1
        OR_SHAFT_STATIC
        OR_HOLE_DYNAMIC
        OR_HOLE_STATIC
        OR_STATIC_PRESSINT
        OR_STATIC_PRESSEXT
    End Enum

#Region "CLASS attributes"

    ''' <summary>
    ''' Holds whatever integer IDTypeComponent or GetData supplies. A value outside 1 to 6 matches
    ''' no Select Case, so no geometry is built and the dimensions keep their old values.
    ''' </summary>
    Private m_iOringType As OringTypes
    Private m_dblD1 As Double 'shaft external diam
    Private m_dblDInt As Double ' Snap ring internal diam
    Private m_dblDExt As Double ' Snap ring external diam
    Private m_dblDOr As Double 'Diameter of O-Ring torus
    ''' <summary>
    ''' Set only by CreateComponent from the table row. CreateHollow passes it as the seat height
    ''' and moves the seat back by a quarter of it.
    ''' </summary>
    Private m_dblM As Double 'height of housing
    Private m_dblN As Double
    ''' <summary>
    ''' Derived differently for each family in CreateComponent: half of D1 minus DInt for shafts,
    ''' half of DExt minus DInt for holes, and read directly from column 3 for press types.
    ''' </summary>
    Private m_dblH As Double 'extra height
    ''' <summary>
    ''' Zero means no ID has been assigned yet, and CreateInPart generates one in that case. SetData
    ''' stores it as a Double in number slot 2.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Set to the ring element's Id in CreateHollow. SetHollowData writes it to the seat so the
    ''' seat points back to its ring.
    ''' </summary>
    Private m_lAssociatedOring As Long
    Private m_ModeType As Integer
    Private m_iDirection As Integer
    ''' <summary>
    ''' Passed to GetLibraryDataFolder to choose the folder that holds the data, material and ini
    ''' files.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    Private m_strCodice As String
    Private m_strMatCode As String
    Private m_strDataFile As String
    Private m_strFileMaterial As String
    Private m_strDesCode As String
    ''' <summary>
    ''' The trimmed last column of the component's data row. It replaces the &lt;X&gt; placeholder
    ''' in part numbers, descriptions, names and custom values.
    ''' </summary>
    Private m_strPNData As String

    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' 1 skips the table lookup in setBOMInformations entirely. 0 fills both the part number and
    ''' the description, 2 fills only the part number, and 3 fills only the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean

    ''' <summary>
    ''' Title and value pairs for custom properties. setBOMInformations keeps indexes 0 to 2 for
    ''' material, measure and norm, and starts table-defined entries at index 3.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    ''' <summary>
    ''' Zero means keep the density the part already has. A positive value is multiplied by 1000
    ''' when it is applied in setBOMInformations.
    ''' </summary>
    Private m_dblDensity As Double

    Private m_objShapePart As Object 'the Oring object wrapped by the class
    Private m_cIZElement As IZElement

    ''' <summary>
    ''' Handed to SetShapeBehavior in CreateInPart and must match the Guid attribute on the class.
    ''' </summary>
    Private Const CLASS_ID As String = "{41FFE156-E64A-11D4-85AB-00E08110F9CF}"

#End Region

    ''' <summary>
    ''' Leaves every field at its default. Callers set the type, norm ID, code, data file and unit
    ''' through the properties before calling Create.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Restores state from a shape that already exists. The results of GetData and
    ''' GetBOMInformation are not checked here, and GetBOMInformation also binds m_cIZElement.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        MyBase.New()
        m_objShapePart = objShapePart
        GetData(m_objShapePart)
        GetBOMInformation()
    End Sub

#Region "PUBLIC PROPERTIES"

    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
    ''' <summary>
    ''' The unit of the numbers in the data table. ConvertToSceneUnit converts from this unit, and
    ''' GetData falls back to millimeters when the stored unit is undefined.
    ''' </summary>
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores values of zero or less, so once a positive density is set it cannot be
    ''' cleared back to "keep current" through this property.
    ''' </summary>
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property

    '===============GET SHAFT DIAMETER=================
    Public ReadOnly Property ShaftDiameter() As Double
        Get
            Return m_dblD1
        End Get
    End Property
    Public ReadOnly Property TorusDiameter() As Double
        Get
            Return m_dblDOr
        End Get
    End Property

    '===============COMPONENT UNIQUE COMPONENT ID=================
    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    '===============GET SHAPE SHAPEPART================
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    '===============GET SHAPE IZ ELEMENT================
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    '================GET/SET TYPE COMPONENT===========
    Public Property IDTypeComponent() As Integer
        Get
            ' Converts the integer to OringTypes without a range check. See m_iOringType for what
            ' happens with values outside 1 to 6.
            Return m_iOringType
        End Get
        Set(ByVal Value As Integer)
            m_iOringType = Value
        End Set
    End Property

    '==============GET SET IDNORMATIVA=================
    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal Value As Integer)
            m_iIDNorma = Value
        End Set
    End Property

    '================GET SET NORMATIVA=================
    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    '================GET SET DESCRIZIONE NORMATIVA=================
    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    '================GET SET CODICE=================================
    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    '================GET SET MATERIALE CODICE=========================
    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    '================GET SET FILE CONTENENTE LE DIMENSIONI=================================
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    '============GET SET FILE CONTENENTE I MATERIALI=======================
    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

    ''' <summary>
    ''' setBOMInformations overwrites this value when the auto mode is 0 or 2. In mode 1 the value
    ''' set here is written to the BOM as it is.
    ''' </summary>
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    '================GET SET "ADD TO BOM" OR NOT===========
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the caller and this object share one array, and edits on
    ''' either side show up in the other.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    '==========================GET/SET DIRECTION=========================================================
    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

#End Region

#Region "PUBLIC FUNCTIONS AND SUB"

    ''' <summary>
    ''' Handles a double-click on a ring. It finds the host application, refuses to open while
    ''' another dialog is open, checks the license, reloads the ring's state from the shape and
    ''' opens the edit dialog on the main window. The license result only sets the dialog's
    ''' LicenseExpired flag; editing goes ahead either way.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIPROLIC As New IPROMain.IPROLic 'new object for the dll
        Dim lngmyCurrentSerial As Long
        Dim lngDate As Long
        Dim lWinHwnd As Integer
        Dim lProcessId As Integer
        Dim bIsLicensed As Boolean
        Dim objICApp As Object
        Dim cIZApp As IZBaseApp
        Dim objMainDlg As IPROGetICOpenDialogs.GetICOpenWindows

        lngmyCurrentSerial = 0
        lngDate = 0
        bIsLicensed = False

        'added for the licensing for the IC addin
        objICApp = objPart.application
        cIZApp = Nothing
        ' Each application property is tried in turn, and errors from each are swallowed. Only
        ' when the first yields Nothing is the second tried.
        Try
            cIZApp = objICApp.ZIronCADApp
        Catch ex As System.Exception
        End Try
        Try
            If cIZApp Is Nothing Then
                cIZApp = objICApp.ZInovateApp
            End If
        Catch ex As System.Exception
        End Try

        lProcessId = cIZApp.GetProcessID
        objMainDlg = New IPROGetICOpenDialogs.GetICOpenWindows

        ' Keeps a second edit dialog from stacking on top of one that is already open in the same
        ' process.
        If Not objMainDlg.AreAllDialogsClosed(lProcessId) Then 'another dialog of the application is still open
            Exit Sub
        End If
        '*****************************************

        '=========LICENSE PRIVATE FUNCTION VERIFICATION CALL===============================
        If objIPROLIC.IsIronCADAddinVersion Then
            objIPROLIC.SilentMode = False
            Select Case objIPROLIC.VerifyIronCADAddInLicense(cIZApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full, _
                    IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True
            End Select
        Else
            objIPROLIC.SilentMode = True
            lngDate = objIPROLIC.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lngmyCurrentSerial)
            ' The file check passes only when the returned date minus the serial equals this fixed
            ' constant exactly.
            If (lngDate - lngmyCurrentSerial) <> 15061985 Then  'verify license
                bIsLicensed = False
            Else
                bIsLicensed = True
            End If
        End If

        'Parametro d'ingresso è un pad
        If Not GetData(objPart) Then
            Exit Sub
        End If
        m_objShapePart = objPart
        ' GetData restores only D1 and DOr, so LoadData re-reads the table row to restore M, H,
        ' DInt and DExt, which CreateHollow needs later.
        LoadData()
        ' A False result means reading the part element or its custom properties threw an error,
        ' and the dialog is not shown.
        If Not GetBOMInformation() Then
            Exit Sub
        End If

        Dim dlgORing As New dlgORings

        'get the program handle
        objICApp = objPart.application
        lWinHwnd = objICApp.hwnd
        ' setup its pointer
        Dim mainWindow As New IPROMain.Win32HWNDWrapper(New IntPtr(lWinHwnd)) 'pass the main IC window
        dlgORing.OnEdit = True
        dlgORing.LicenseExpired = Not bIsLicensed
        dlgORing.ComponentToEdit = Me
        dlgORing.PartToEdit = objPart
        dlgORing.Show(mainWindow)


    End Sub

    ''' <summary>
    ''' Adds an empty compound shape to the parent's shape history, builds the ring into it and
    ''' returns the shape. The shape is returned even when CreateInPart fails to find data.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object

        Dim cIronCADAPI As New ICAOCommon.SceneUtils
        Dim objTmp As Object
        objTmp = cIronCADAPI.GetShapeHistory(objParent)
        m_objShapePart = objTmp.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
        CreateInPart(m_objShapePart)
        cIronCADAPI = Nothing
        Return m_objShapePart
    End Function

    ''' <summary>
    ''' Returns False, the function default, when the component row is not found. In that case the
    ''' shape keeps the reset behavior and gets no geometry.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean

        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID
        End If

        'the object shape
        Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        ' The data path is the norm's data folder, then the component folder, then the data file
        ' name, joined with no separator added.
        Dim strDataLibFile As String = ""
        Dim strIniFile As String = ""
        strDataLibFile = GetLibraryDataFolder(m_iIDNorma)
        strIniFile = GetLibraryCompFolder(0)
        Dim strValues() As String = Nothing
        If GetComponentData(strDataLibFile + strIniFile + m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            Dim i As Integer
            m_strPNData = strValues(strValues.Length - 1).Trim
            'maybe there are some modification to the component (added observers), so we save
            'those modification and then we remove the shape that will be deleted

            Dim sceneUtil As Object
            sceneUtil = New ICAOCommon.SceneUtils
            Dim objShapeHistory As Object

            ' Every shape in the target's history is deleted before the geometry is rebuilt, so
            ' running this again replaces the ring instead of adding to it.
            objShapeHistory = sceneUtil.GetShapeHistory(objShape) 'it remove from the shape the obs added where shape is the real part selected
            Dim Shapes As Object
            Dim Shape As Object
            Dim nCount As Integer
            Shapes = objShapeHistory.Shapes
            nCount = Shapes.Count
            ' The loop runs from Count down to 1, so each deletion leaves the lower indexes it has
            ' yet to visit unchanged.
            For i = nCount To 1 Step -1
                Shape = Shapes.Item(i)
                If (Not Shape Is Nothing) Then
                    sceneUtil.DeleteShape(Shape)
                End If
            Next i
            sceneUtil = Nothing

            ' CreateComponent needs the shape's page to convert units, so m_objShapePart must
            ' already point at the target.
            CreateComponent(strValues, True)
            m_objShapePart.page.update()
            ' The TriBall anchor is offset by minus DOr along Z. For example, a ring whose torus
            ' diameter is 3 gets its anchor at (0, 0, -3).
            Utils.SetTriBallPosition(m_objShapePart, 0, 0, -m_dblDOr)
            Utils.SetShapeBehavior(m_objShapePart, CLASS_ID)
            Return setBOMInformations(m_objShapePart)
        End If

    End Function

    ''' <summary>
    ''' Builds the BOM part number, description and part name from the norm's templates by replacing
    ''' placeholders. It writes them and the custom properties to the part element, saves the
    ''' parameters with SetData and applies material and density. It always returns True.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim cIZPartProp As interop.ICApiIronCAD.IZPartProperty
        Dim cIZPart As interop.ICApiIronCAD.IZPart
        Dim strPNddata As String = ""
        Dim strDesFile As String = ""
        Dim strPartName As String = ""

        strPNddata = GetLibraryDataFolder(m_iIDNorma)
        m_objShapePart = objShape 'we set the shape

        'get library ini file
        Dim strIniFile As String
        strPartName = ""
        strIniFile = GetLibraryINIFile(0)
        ' In mode 1 the lookup is skipped, so m_strPartNumber and m_strDescription stay as they
        ' were.
        If Not m_iAutoPartNumber = 1 Then
            'i need to get PartNumber  & Description from tab file
            Dim bHasData As Boolean
            Dim strDescription As String = ""
            Dim strPartNumber As String = ""

            'get the Partnumber and the Description
            bHasData = GetPartNumberAndDescription(strPNddata, strIniFile, m_iOringType, strPartNumber, strDescription)
            If bHasData Then
                strPartNumber = strPartNumber.Trim.Replace(vbTab, "")

                Dim strMatCode As String = ""
                Dim strMatDescr As String = ""
                Dim hadShape As Boolean = False

                ' Text before "@" is the part number template and text after it is the part name
                ' template. With code "20x2", "OR-<C>@Ring <C>" gives part number "OR-20x2" and
                ' name "Ring 20x2". The table must supply text after the "@", because strTmp(1) is
                ' read.
                If strPartNumber.Contains("@") Then

                    Dim strSep(0) As Char
                    strSep(0) = "@"c
                    Dim strTmp() As String = strPartNumber.Split(strSep, StringSplitOptions.RemoveEmptyEntries)
                    strPartNumber = strTmp(0).Trim
                    hadShape = True
                    strPartName = strTmp(1).Trim
                    strPartName = strPartName.Replace("<C>", m_strCodice)
                    strPartName = strPartName.Replace("<M>", m_strMatCode)
                    strPartName = strPartName.Replace("<N>", m_strNorma)
                    strPartName = strPartName.Replace("<ND>", m_strNormDescr)
                    strPartName = strPartName.Replace("<X>", m_strPNData)
                    strPartName = strPartName.Replace("<Mc>", "")
                    strPartName = strPartName.Replace("<Md>", "")
                End If
                'replaces the associate part number and description with the corresponding data
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strPartNumber
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)
                    m_strPartNumber = m_strPartNumber.Replace("<X>", m_strPNData)
                    ' The material file is read only when a material placeholder is present.
                    ' strDesFile is empty, so the path is the data folder followed by the material
                    ' file name.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        GetMaterialInfo(strPNddata & strDesFile & m_strFileMaterial, m_strMatCode, strMatCode, strMatDescr)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMatCode)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMatDescr)
                    End If
                    ' The name is copied before the prefix is added, so the prefix appears in the
                    ' part number but not in the name.
                    If Not hadShape Then
                        strPartName = m_strPartNumber
                    End If
                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If
                End If
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDescription = strDescription.Trim.Replace(vbTab, "")
                    m_strDescription = strDescription
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)
                    m_strDescription = m_strDescription.Replace("<X>", m_strPNData)
                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' Reuses the material code and description already fetched for the part
                        ' number instead of reading the file a second time.
                        If strMatCode = "" And strMatDescr = "" Then
                            GetMaterialInfo(strPNddata & strDesFile & m_strFileMaterial, m_strMatCode, strMatCode, strMatDescr)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strMatCode)
                        m_strDescription = m_strDescription.Replace("<Md>", strMatDescr)
                    End If
                End If
            End If
        End If

        ' This override applies in every mode, including mode 1, and it leaves the name empty if
        ' the description is empty.
        If m_bSetPartNameUsingDescr Then
            strPartName = m_strDescription
        End If

        ' An empty name leaves the shape's existing name as it is. A non-empty name is also given
        ' to every entry in Links.
        If Not strPartName = "" Then
            'I set the part name
            m_objShapePart.name = strPartName
            Dim objSep As Object = m_objShapePart.Links
            If Not objSep Is Nothing Then
                Dim i As Integer
                For i = 1 To objSep.Count
                    objSep.Item(i).Name = strPartName
                Next
            End If

        End If
        ' If the element is not bound yet, it is obtained from the shape here so this method also
        ' works after Create, which never calls GetBOMInformation.
        If m_cIZElement Is Nothing Then
            'The part has no IZELEMENT??
            m_cIZElement = XformShapeToIZElement(m_objShapePart)
        End If
        cIZPart = m_cIZElement
        cIZPart.BOMDescription = m_strDescription
        cIZPart.BOMPartNumber = m_strPartNumber
        cIZPart.IncludedInBOM = m_bAddToBOM

        Try
            ' An empty material code is saved as "_". This value persists in the field and is
            ' later written by SetData and SetMaterialName.
            If m_strMatCode = "" Then
                m_strMatCode = "_"
            End If
            If m_tDCustoms Is Nothing Then
                ReDim m_tDCustoms(0 To 25)
            End If

            Dim objCustomProp As IZCustomPropMgr
            Dim i As Integer
            objCustomProp = m_cIZElement.CustomPropMgr(True)
            Dim count As Integer
            ' RemoveAt(1) runs Count times, taking the first entry each time, which empties the
            ' manager whatever order the entries are in.
            count = objCustomProp.Count
            For i = 1 To count
                objCustomProp.RemoveAt(1)
            Next i

            'add the CUSTOM info for the Material
            objCustomProp.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMatCode, True)
            'add the CUSTOM info for the The measure
            objCustomProp.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
            'add the CUSTOM info for the norm
            objCustomProp.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

            ' The three fixed entries take indexes 0 to 2, and GetCustomDefined is asked to fill
            ' from index 3 onward.
            m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MATERIAL
            m_tDCustoms(0).strValue = m_strMatCode
            m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MEASURE
            m_tDCustoms(1).strValue = m_strCodice
            m_tDCustoms(2).strTitle = My.Resources.CUSTOM_NORME
            m_tDCustoms(2).strValue = m_strNorma
            If GetCustomDefined(strPNddata, strIniFile, m_iOringType, m_tDCustoms, 3) Then
                Dim j As Integer
                ' Same placeholder replacement as for the part number, except that the material
                ' placeholders are removed instead of looked up.
                For j = 3 To m_tDCustoms.Length - 1
                    If Not (m_tDCustoms(j).strValue = "") Then
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<C>", m_strCodice)
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<M>", m_strMatCode)
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<N>", m_strNorma)
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<ND>", m_strNormDescr)
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<X>", m_strPNData)
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<Mc>", "")
                        m_tDCustoms(j).strValue = m_tDCustoms(j).strValue.Replace("<Md>", "")
                    End If
                Next
            End If

            'if custom defined are not null we add them, at the end, to the cad document
            If Not m_tDCustoms Is Nothing Then
                'add the custom into the ICAD document if any
                If m_tDCustoms.Length > 0 Then
                    For i = 0 To m_tDCustoms.Length - 1
                        ' Titles already added above, and the length title, are skipped so none is
                        ' added twice. Entries with an empty title or value, including unused
                        ' slots, are also skipped.
                        If m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL And _
                            m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MEASURE And _
                            m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_NORME And _
                            m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LENGTH Then
                            Dim bIsValid As Boolean = (m_tDCustoms(i).strTitle <> "") And (m_tDCustoms(i).strValue <> "")
                            If bIsValid Then
                                objCustomProp.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                            End If
                        End If
                    Next i
                End If
            End If
        Catch
        End Try

        ' SetData runs after the BOM fields are set, so the saved material code includes the "_"
        ' substitution.
        SetData(m_objShapePart)
        Try
            cIZPartProp = m_cIZElement
            Dim current_density As Double
            ' The current density is read first so it can be written back when no user density is
            ' set.
            current_density = cIZPartProp.MassDensity()
            Try
                ' The material name is set only when the application API version, parsed with Val,
                ' is 10 or higher. Errors here do not stop the density step.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    cIZPartProp.SetMaterialName(m_strMatCode, False)
                End If
            Catch ex As System.Exception
            End Try
            If m_dblDensity > 0 Then
                'DATA set by user in grid
                cIZPartProp.MassDensity = m_dblDensity * 1000 'Assign Density in KG/m3
            Else
                cIZPartProp.MassDensity = current_density
            End If
        Catch ex As System.Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Suppresses and then deletes every shape that getCollectionOfHolesUsingID collects for this
    ''' ring's element Id among the active page's child shapes, then refreshes the page.
    ''' </summary>
    Public Sub RemoveHollow(ByVal objSeegerPart As Object)
        Dim objShapeCollection As Collection
        Dim iCont As Integer
        Dim cSceneUtil As ICAOCommon.SceneUtils

        objShapeCollection = New Collection
        cSceneUtil = New ICAOCommon.SceneUtils
        If m_cIZElement Is Nothing Then
            m_cIZElement = XformShapeToIZElement(objSeegerPart)
        End If
        getCollectionOfHolesUsingID(objSeegerPart.application.activePage.shape.ChildShapes, m_cIZElement.Id, objShapeCollection)
        For iCont = 1 To objShapeCollection.Count
            objShapeCollection.Item(iCont).Suppressed = True
        Next

        ' On Error Resume Next is set for each deletion, so one failed delete does not stop the
        ' rest.
        For iCont = 1 To objShapeCollection.Count
            On Error Resume Next
            cSceneUtil.DeleteShape(objShapeCollection(iCont))
            On Error GoTo 0
        Next
        objShapeCollection.Clear()
        objShapeCollection = Nothing
        cSceneUtil = Nothing
        objSeegerPart.Page.Update()

    End Sub

    ''' <summary>
    ''' Removes any earlier seat and then finds the part the ring sits in. It adds a turn shape to
    ''' that part's history, placed at the ring's position expressed in the host's local frame. The
    ''' result is the new shape, or Nothing when there is no host or the host has no history.
    ''' </summary>
    Public Function CreateHollow(ByVal objSeegerPart As Object) As Object
        Dim objShape As Object
        Dim cElemHosting As IZElement
        Dim cISceneElement As IZSceneElement
        Dim cISceneHostMatrix As ICMatrix4d
        Dim aMtrHost As interop.ICApiIronCAD.ZMathMatrix
        Dim cIOrigin As ICVector4d
        Dim cICenterMatrix As ICMatrix4d


        ' Removing first keeps repeated calls from stacking several seat cuts in the host.
        RemoveHollow(objSeegerPart)
        objSeegerPart.Page.Update()

        Dim aMtrObj As interop.ICApiIronCAD.ZMathMatrix
        Dim dblAngle As Double
        Dim x As Double, y As Double, z As Double
        Dim dblOX As Double, dblOY As Double, dblOZ As Double
        Dim cIEVector As ICVector4d
        Dim cINVector As ICVector4d

        Dim dblTR As Double
        Dim dblDX As Double, dblDY As Double, dblDZ As Double
        Dim dblHX As Double, dblHY As Double, dblHZ As Double
        Dim cIEMatrix As ICMatrix4d

        CreateHollow = Nothing
        cElemHosting = HoleUtils.FindElementToDrill(objSeegerPart, m_cIZElement)
        If Not cElemHosting Is Nothing Then

            cISceneElement = cElemHosting 'we get the sceneelement by the ElementHosting

            'we get the matrix of the hosting element
            aMtrHost = cISceneElement.GetTransformToGlobal
            cISceneHostMatrix = GetMatrix4dFromArray(CType(aMtrHost.Data, Double()), objSeegerPart.page)
            'Print the transformd matrix
            printMatrix(cISceneHostMatrix, "")

            Dim objHostInstance As Object
            ' Saved before the seat is built so SetHollowData can link the seat to this ring.
            m_lAssociatedOring = m_cIZElement.Id

            objHostInstance = GetTreeShapeUsingID(objSeegerPart.application.activepage, cElemHosting.Id)

            ' The seat is created only when the host instance has a history component with items.
            ' Otherwise the result stays Nothing.
            If objHostInstance.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Count > 0 Then 'It is an INSTANCE

                Dim objTmp1 As Object

                objTmp1 = objHostInstance.InstanceShape.Components(EyeShapeComponentTypes.triHistory).Item(1)
                objShape = objTmp1.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add

                cIOrigin = Nothing 'la nostra origine per creare il cilindro
                cICenterMatrix = GetAnchorMtrx(objHostInstance.instanceshape) 'this is the root point of the host
                cISceneElement = m_cIZElement
                aMtrObj = cISceneElement.GetTransformToGlobal()
                cIEMatrix = GetMatrix4dFromArray(CType(aMtrObj.Data, Double()), objSeegerPart.page) 'This is the Oring Matrix

                'Print the transformed matrix
                printMatrix(cIEMatrix, "")

                ' The host's rotation is read as an axis and angle. Rotating by minus that angle
                ' below undoes the rotation, moving global values into the host frame.
                cISceneHostMatrix.GetVectorAxisAndAngle(cIOrigin, dblAngle) 'Here we get the vector that represent the rotation and the angle to realign to the host

                cIEMatrix.GetTranslation(dblDX, dblDY, dblDZ) 'Get the translation of Oring Matrix

                cISceneHostMatrix.GetTranslation(dblHX, dblHY, dblHZ) 'Get the translation of the Host matrix

                cIEMatrix.SetRotationAboutArbitraryAxis(cIOrigin, -dblAngle, True) 'Set the rotation matrix
                cIEMatrix.GetAxisAndAngle(x, y, z, dblTR)

                cIEVector = New ICVector4d
                ' Subtracting the host's translation before rotating gives the ring's local
                ' offset. With no host rotation, a host at (10, 0, 0) and a ring at (15, 0, 5)
                ' give a seat position of (5, 0, 5).
                cIEVector.SetPosition(dblDX - dblHX, dblDY - dblHY, dblDZ - dblHZ)   'set the new vector with the translation
                cIEVector.RotateAboutArbitraryAxis(cIOrigin, -dblAngle) 'Rotate with the same vector before

                cIEVector.GetPosition(dblDX, dblDY, dblDZ)

                ' The anchor rotation and position are reset so that the rotation and position set
                ' next apply to the shape directly.
                SetShapeAnchorRotation(objShape, 0#, 0#, 0#, 0#)
                SetShapeRotation(objShape, x, y, z, dblTR)
                SetShapeAnchorPosition(objShape, 0.0#, 0.0#, 0.0#)

                objShape.GetNormal(dblOX, dblOY, dblOZ)  'vector normal to surface

                cINVector = New ICVector4d
                cIEVector = New ICVector4d
                cIEVector.SetPosition(dblOX, dblOY, dblOZ)

                cINVector.SetPosition(dblDX, dblDY, dblDZ)
                ' Moves the seat back along the shape normal by a quarter of the housing height.
                ' For example, with M = 4 the seat moves 1 unit against the normal.
                cINVector.MoveAlongVector(cIEVector, -m_dblM / 4)
                SetShapePosition(objShape, cINVector.X, cINVector.Y, cINVector.Z)

                Select Case m_iOringType

                    Case OringTypes.OR_SHAFT_DYNAMIC, OringTypes.OR_SHAFT_STATIC, OringTypes.OR_STATIC_PRESSINT, OringTypes.OR_STATIC_PRESSEXT
                        ' crea seat = sottrai dalla housing
                        CreateHOnShaft(objShape, m_dblD1, m_dblM, m_dblH, m_iDirection)
                    Case OringTypes.OR_HOLE_DYNAMIC, OringTypes.OR_HOLE_STATIC
                        CreateHOnHole(objShape, m_dblD1, m_dblM, m_dblH, m_iDirection)

                End Select
                ' Tags the new shape as a seat so GetData ignores it and it can be traced back to
                ' the ring.
                SetHollowData(objShape)
                objSeegerPart.Page.Update()
                CreateHollow = objShape

            End If
        End If

        ' The ring is unsuppressed and the page refreshed on every path, including when no seat
        ' was made.
        objSeegerPart.Suppressed = False
        objSeegerPart.Page.Update()
    End Function

#End Region

#Region "PRIVATE FUNCTIONS AND SUB"

    ''' <summary>
    ''' Maps table columns to dimensions for each family and converts them from m_iUnit to scene
    ''' units. Val reads the text with a period as the decimal separator. Geometry is built only
    ''' when bUpdateGeometry is True, so LoadData can restore dimensions without touching the shape.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        Select Case m_iOringType
            Case OringTypes.OR_SHAFT_STATIC, OringTypes.OR_SHAFT_DYNAMIC

                ' Shaft columns are 1 = D1, 2 = DInt, 3 = M, 4 = DExt, 5 = DOr. For example, D1 =
                ' 20 and DInt = 16 give H = 2.
                m_dblD1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit) 'position 1
                m_dblDInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit) 'position 2
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit) 'position 4
                m_dblDOr = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit) 'position 5
                m_dblH = (m_dblD1 - m_dblDInt) / 2
                m_dblM = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit) 'position 3
                If bUpdateGeometry Then
                    CreaORingShaftHole(m_objShapePart, m_dblD1, m_dblDExt, m_dblDOr, m_iDirection)
                End If
            Case OringTypes.OR_HOLE_STATIC, OringTypes.OR_HOLE_DYNAMIC

                ' For holes, column 2 is DExt and column 4 is DInt, the reverse of shafts, and the
                ' geometry uses DInt rather than D1 as the inner diameter.
                m_dblD1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit) 'position 1
                m_dblDInt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit)
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)
                m_dblDOr = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit)
                m_dblH = (m_dblDExt - m_dblDInt) / 2 ' not needed for Hole type
                m_dblM = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit)
                If bUpdateGeometry Then
                    CreaORingShaftHole(m_objShapePart, m_dblDInt, m_dblDExt, m_dblDOr, m_iDirection)
                End If
            Case OringTypes.OR_STATIC_PRESSEXT, OringTypes.OR_STATIC_PRESSINT
                '
                'Shaft creation with  O-Rings
                '
                m_dblD1 = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(1)), m_iUnit) 'position 1
                m_dblDExt = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(4)), m_iUnit) 'position 4
                ' Column 3 is a depth, taken off twice. For example, D1 = 30 and column 3 = 2.5
                ' give DInt = 25 and H = 2.5. Column 2 supplies M.
                m_dblDInt = m_dblD1 - ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit) * 2  'position 3
                m_dblDOr = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(5)), m_iUnit) 'position 5
                m_dblH = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(3)), m_iUnit) 'position 3
                m_dblM = ConvertToSceneUnit(m_objShapePart.page, Val(strValues(2)), m_iUnit)  'position 2
                If bUpdateGeometry Then
                    ORingPress(m_objShapePart, m_dblD1, m_dblDExt, m_dblDOr, m_iDirection)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Reads the same data row as CreateInPart but only refills the dimension fields, leaving the
    ''' geometry unchanged.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strDataLibFile As String = ""
        Dim strIniFile As String = ""
        strDataLibFile = GetLibraryDataFolder(m_iIDNorma)
        strIniFile = GetLibraryCompFolder(0)
        Dim strValues() As String = Nothing
        If GetComponentData(strDataLibFile + strIniFile + m_strDataFile, m_strCodice, m_iUnit, strValues) Then
            CreateComponent(strValues, False)
        End If

    End Function

    ''' <summary>
    ''' Binds m_cIZElement and copies the BOM fields and all custom properties from the part. It
    ''' returns True only when nothing throws; any error leaves the default False.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim cIZElem As IZElement
        Dim cIZPart As IZPart
        Dim oCustomProp As IZCustomPropMgr
        Try
            cIZElem = XformShapeToIZElement(m_objShapePart)
            cIZPart = cIZElem
            m_cIZElement = cIZElem
            m_strDescription = cIZPart.BOMDescription
            m_strPartNumber = cIZPart.BOMPartNumber
            m_bAddToBOM = cIZPart.IncludedInBOM

            oCustomProp = cIZElem.CustomPropMgr(True)

            ' 26 slots by default. When there are more than 25 properties, the array grows to
            ' Count + 6 slots, leaving spare room for the three fixed entries.
            ReDim m_tDCustoms(0 To 25)
            If oCustomProp.Count > 25 Then
                ReDim m_tDCustoms(0 To oCustomProp.Count + 5)
            End If
            Dim strCustomName As String = ""
            Dim strCustomValue As String = ""
            Dim I As Integer

            For I = 0 To oCustomProp.Count - 1
                strCustomName = ""
                strCustomValue = ""
                oCustomProp.GetAt(I, strCustomName, strCustomValue)
                m_tDCustoms(I).strTitle = strCustomName
                m_tDCustoms(I).strValue = strCustomValue
            Next
            GetBOMInformation = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Saves the ring's parameters in the shape's first variable component, creating one if there
    ''' is none. GetData must read the same name and number slots. Name slot 1 "ORing" together with
    ''' number slot 0 = 0 is what identifies a ring.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        'retrieve the comp
        Dim objComp As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        'We set the attributes
        objComp.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "ORing"
        objComp.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 0
        objComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = m_iOringType
        objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        objComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        objComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma
        objComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value = m_iDirection
        objComp.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 0
        ' Doubles are saved as text with commas turned into periods, so Val in GetData parses them
        ' the same way in any culture. For example, "12,5" is saved as "12.5".
        objComp.Variable(EyeVariableComponentVariables.triName, 10).value = m_dblD1.ToString.Replace(",", ".")
        objComp.Variable(EyeVariableComponentVariables.triName, 11).value = m_dblDOr.ToString.Replace(",", ".")
        objComp.Variable(EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objComp.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objComp.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objComp.Variable(EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objComp.Variable(EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        objComp.Variable(EyeVariableComponentVariables.triName, 18).Value = m_strNormDescr
        ' CInt(True) is -1 in Visual Basic, and GetData turns any nonzero value back into True.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objComp.Variable(EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix
        objComp.Variable(EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
    End Sub

    ''' <summary>
    ''' Reverses SetData for shapes tagged as rings. D1 and DOr come back already in scene units. A
    ''' shape with no variable component or the wrong tag returns False and leaves every field
    ''' unchanged.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        'get comp
        Dim objComp As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            'verifichiamo se sono un oring normale o una sede per l'oring
            If (objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "ORing") And _
               (objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 0) Then

                m_strDesCode = objComp.Variable(EyeVariableComponentVariables.triName, 2).Value
                m_iOringType = objComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value
                m_lngCompID = objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value
                m_iIDNorma = objComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value
                m_iAutoPartNumber = objComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value
                m_iDirection = objComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value

                m_dblD1 = Val(objComp.Variable(EyeVariableComponentVariables.triName, 10).value)
                m_dblDOr = Val(objComp.Variable(EyeVariableComponentVariables.triName, 11).value)
                m_strNorma = objComp.Variable(EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objComp.Variable(EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = objComp.Variable(EyeVariableComponentVariables.triName, 15).Value
                m_strMatCode = objComp.Variable(EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = objComp.Variable(EyeVariableComponentVariables.triName, 17).Value
                m_strNormDescr = objComp.Variable(EyeVariableComponentVariables.triName, 18).Value
                m_bUsePNPrefix = objComp.Variable(EyeVariableComponentVariables.triNumber, 47).Value
                m_strPNPrefix = objComp.Variable(EyeVariableComponentVariables.triName, 47).Value
                m_iUnit = objComp.Variable(EyeVariableComponentVariables.triNumber, 50).Value

                ' Shapes saved without a unit are treated as millimeters, so the later unit
                ' conversion still has a source unit.
                If m_iUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_UNDEFINED Then
                    m_iUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
                End If
                Return True
            End If
        End If


    End Function

    ''' <summary>
    ''' Tags the seat shape with "HORing", number slot 6 = 1 and the ring element's Id in number
    ''' slot 2. D1 is saved as a number here, unlike the text form SetData uses.
    ''' </summary>
    Private Sub SetHollowData(ByVal objShape As Object)

        Dim objComp As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Add 'if no comp is present we add one
        Else
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        'We set the attributes
        objComp.Variable(EyeVariableComponentVariables.triName, 0).value = "IronPRO"
        objComp.Variable(EyeVariableComponentVariables.triName, 1).value = "HORing"
        objComp.Variable(EyeVariableComponentVariables.triName, 2).value = ""
        objComp.Variable(EyeVariableComponentVariables.triNumber, 0).value = 0
        objComp.Variable(EyeVariableComponentVariables.triNumber, 1).value = m_iOringType
        objComp.Variable(EyeVariableComponentVariables.triNumber, 2).value = CDbl(m_lAssociatedOring) 'reference to the original Oring
        objComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma
        objComp.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 1
        objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value = m_dblD1
        objComp.Variable(EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objComp.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objComp.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objComp.Variable(EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit
    End Sub

    ''' <summary>
    ''' Sizes the array one larger than the property count and fills indexes 1 to Count through
    ''' GetAt, leaving index 0 empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As IZElement) As Boolean
        Dim oCustomProp As IZCustomPropMgr

        oCustomProp = cIZElem.CustomPropMgr(True)
        ReDim m_tDCustoms(0 To oCustomProp.Count)
        Dim strCustomName As String = ""
        Dim strCustomValue As String = ""
        Dim I As Integer
        For I = 1 To oCustomProp.Count
            strCustomName = ""
            strCustomValue = ""
            oCustomProp.GetAt(I, strCustomName, strCustomValue)
            m_tDCustoms(I).strTitle = strCustomName
            m_tDCustoms(I).strValue = strCustomValue
        Next

    End Function

#End Region

End Class
