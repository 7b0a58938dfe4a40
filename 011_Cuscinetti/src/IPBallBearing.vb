' Builds, edits and describes a parametric ball-bearing shape inside an IronCAD scene, and is
' exposed to COM. Creation runs Create, then CreatePart or CreateAssembly, then CreateInPart or
' CreateInAssembly. Those read the data row for the selected code, rebuild the child geometry
' through CreateComponent and BearingsBall, and call setBOMInformations to write part number,
' description, custom properties and density. setBOMInformations ends with SetData, which stores
' the class marker and the settings in the shape's variable component; GetData reads the same
' slots back, so the two must keep one slot map. Editing enters through DblClick, which restores
' state with GetData, LoadData and GetBOMInformation before handing this object to the edit
' dialog. Most methods share m_objShapeMain as the current shape.
Imports System.Runtime.InteropServices
Imports IPROMain
Imports IPROGetICOpenDialogs
Imports ICAO = ICAOCommon
Imports icu = ICAOCommon.UnitUtils

''' <summary>
''' Registered for COM with the ProgId and GUID shown; ClassInterfaceType.None stops .NET from
''' generating a class interface. CLASS_ID repeats the same GUID in braces and is stamped onto each
''' rebuilt shape.
''' </summary>
<ProgId("Cuscinetti.IPBallBearing"), _
Guid("B83D93FF-0BBF-11D5-85DD-00E08110F9CF"), _
ClassInterface(ClassInterfaceType.None)> _
Public Class IPBallBearing

    'Variabili private relative all'oggetto
    Private m_iBearingType As Integer
    ''' <summary>
    ''' Bore, outside diameter and thickness in millimetres. CreateComponent converts them from
    ''' m_iUnit, while SetData and GetData store only the two diameters, so thickness is known only
    ''' after a data row has been read.
    ''' </summary>
    Private m_dblBoreDiameter As Double
    Private m_dblOutsideDiameter As Double
    Private m_dblThickness As Double
    ''' <summary>
    ''' Passed to every BearingsBall creator; stored as an integer in number slot 10.
    ''' </summary>
    Private m_bIsFullDetailed As Boolean
    ''' <summary>
    ''' Zero means no identifier yet, and CreateInPart or CreateInAssembly then generate one. An
    ''' identifier read by GetData or set by a caller therefore survives a rebuild.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Create resets this to 0; otherwise it is only read and written through Direction.
    ''' </summary>
    Private m_iDirection As Integer


    'Variabili relative ai dati gestiti dal database
    Private m_iIDNorma As Integer
    Private m_strNorma As String
    Private m_strNormDescr As String
    ''' <summary>
    ''' Row key looked up in the data file by GetComponentData, and the value substituted for
    ''' &lt;C&gt; in every template.
    ''' </summary>
    Private m_strCodice As String
    Private m_strMatCode As String
    ''' <summary>
    ''' File name appended to the norm's data folder and the component folder to locate the
    ''' component rows.
    ''' </summary>
    Private m_strDataFile As String
    ''' <summary>
    ''' Material file, read only when a part number or description template contains &lt;Mc&gt; or
    ''' &lt;Md&gt;.
    ''' </summary>
    Private m_strFileMaterial As String

    ''' <summary>
    ''' Kept only for the round trip through name slot 2.
    ''' </summary>
    Private m_strDesCode As String
    ''' <summary>
    ''' Last field of the component's data row, trimmed. It replaces &lt;X&gt; in the custom shape
    ''' name and in custom property values, but not in part number or description.
    ''' </summary>
    Private m_strPNData As String

    'Variabili relative alle informazioni di stampa
    Private m_strPartNumber As String
    Private m_strDescription As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Selects what setBOMInformations regenerates: 0 both part number and description, 2 only part
    ''' number, 3 only description, 1 neither, in which case the current values are written to the
    ''' BOM unchanged.
    ''' </summary>
    Private m_iAutoPartNumber As Integer

    ''' <summary>
    ''' When set, the shape and its links are named after the description instead of the part
    ''' number.
    ''' </summary>
    Private m_bSetPartNameUsingDescr As Boolean

    'Variabili per la gestione dei dati custom
    Private m_tDCustoms() As tCustomData

    'Variabili per la gestione degli Shape
    Private m_iShapeType As Integer

    ''' <summary>
    ''' Current shape. Every creation, BOM and storage step works on it, and several methods
    ''' reassign it, so the method called last decides which shape it holds.
    ''' </summary>
    Private m_objShapeMain As Object
    ''' <summary>
    ''' Element view of m_objShapeMain, refreshed by setBOMInformations and GetBOMInformation and
    ''' cleared when CreateComponents swaps part and assembly.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Copied from the shape by GetData and written back to it at the end of setBOMInformations.
    ''' </summary>
    Private m_bAuthoredState As Boolean
    Private m_objShapePart As Object

    ''' <summary>
    ''' Unit of the numbers in the data file; CreateComponent converts from it to millimetres.
    ''' GetData falls back to millimetres when the stored value is undefined.
    ''' </summary>
    Private m_iUnit As ICAO.UnitUtils.ICUnit




    'Constanti relative alla definizione dell'oggetto custom
    Const DENSITY As Double = 7.8 / 10.0
    ''' <summary>
    ''' Passed to Utils.SetShapeBehavior after each rebuild; it matches the Guid attribute on the
    ''' class.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D93FF-0BBF-11D5-85DD-00E08110F9CF}"

#Region "Costruttori delle classi"
    ''' <summary>
    ''' Leaves every field at its default. Create and CreateComponents rely on norm, code, data
    ''' file, bearing type and shape type being set through the properties first.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Wraps an existing shape. GetData restores the stored settings if the shape carries this
    ''' class's marker, then GetBOMInformation reads BOM fields and custom properties from it
    ''' whatever GetData returned.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapeMain = objShapePart
        GetData(m_objShapeMain)
        GetBOMInformation()
    End Sub
#End Region

#Region "Interfacce piubbliche"
    ''' <summary>
    ''' Unit of the values in the data file, used for the conversion to millimetres.
    ''' </summary>
    Public Property UnitOfMeasure() As ICAO.UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal value As ICAO.UnitUtils.ICUnit)
            m_iUnit = value
        End Set
    End Property
    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal value As Boolean)
            m_bSetPartNameUsingDescr = value
        End Set
    End Property
    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal value As Boolean)
            m_bAuthoredState = value
        End Set
    End Property
    ''' <summary>
    ''' 0 builds a part (compound shape), 1 an assembly (group shape); CreateComponents compares it
    ''' with the kind of the existing shape.
    ''' </summary>
    Public Property ShapeType() As Integer
        Get
            Return m_iShapeType
        End Get
        Set(ByVal value As Integer)
            m_iShapeType = value
        End Set
    End Property
    'Gestione della lettura delle dimensioni
    Public ReadOnly Property DiameterInternal() As Double
        Get
            ' Millimetres, as set by CreateComponent or restored by GetData.
            Return m_dblBoreDiameter
        End Get
    End Property
    Public ReadOnly Property DiameterExternal() As Double
        Get
            Return m_dblOutsideDiameter
        End Get
    End Property
    Public Property IsFullDetailed() As Boolean
        Get
            Return m_bIsFullDetailed
        End Get
        Set(ByVal value As Boolean)
            m_bIsFullDetailed = value
        End Set
    End Property
    ''' <summary>
    ''' Set it before Create to keep an existing identifier; zero lets creation generate one.
    ''' </summary>
    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
    End Property
    ''' <summary>
    ''' Returns m_objShapeMain, the shape last created, edited or restored.
    ''' </summary>
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapeMain
        End Get
    End Property
    ''' <summary>
    ''' Nothing until setBOMInformations or GetBOMInformation has run.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property
#End Region

#Region "Interfacce piubbliche per la gestione dei dati personalizzati"
    ''' <summary>
    ''' Bearing type 1 to 6 selects the geometry in CreateComponent and the template and custom sets
    ''' read from the INI file.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            Return m_iBearingType
        End Get
        Set(ByVal value As Integer)
            m_iBearingType = value
        End Set
    End Property
    ''' <summary>
    ''' Selects the library data folder through Utils.GetLibraryDataFolder.
    ''' </summary>
    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal value As Integer)
            m_iIDNorma = value
        End Set
    End Property
    ''' <summary>
    ''' Substituted for &lt;N&gt; in templates and stored as a custom property.
    ''' </summary>
    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal value As String)
            m_strNorma = value
        End Set
    End Property
    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal value As String)
            m_strNormDescr = value
        End Set
    End Property
    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal value As String)
            m_strCodice = value
        End Set
    End Property
    ''' <summary>
    ''' Substituted for &lt;M&gt; and used as the key for the &lt;Mc&gt; and &lt;Md&gt; lookups in
    ''' the material file.
    ''' </summary>
    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal value As String)
            m_strMatCode = value
        End Set
    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal value As String)
            m_strDataFile = value
        End Set
    End Property
    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal value As String)
            m_strFileMaterial = value
        End Set
    End Property

    'Getsione delle informazioni di stampa
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal value As String)
            m_strPartNumber = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal value As String)
            m_strDescription = value
        End Set
    End Property
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal value As Boolean)
            m_bAddToBOM = value
        End Set
    End Property
    ''' <summary>
    ''' When true, PrefixPartNumber is put in front of a generated part number; the shape name is
    ''' taken before the prefix is added.
    ''' </summary>
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal value As Boolean)
            m_bUsePNPrefix = value
        End Set
    End Property
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal value As String)
            m_strPNPrefix = value
        End Set
    End Property
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property


    'Gestione della personalizzazione dei dati da stampare
    Public Property CustomData() As tCustomData()
        Get
            ' Returns the array itself, so changes made through the result alter this object's
            ' data.
            Return m_tDCustoms
        End Get
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

    'Gestione delle informazioni dimansionali 
    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

#End Region

#Region "Interfacce pubbliche per l'interfacciamento ad IronCAD"
    ''' <summary>
    ''' Entry point for double-click editing. After finding the host application it quits while the
    ''' host has dialogs open, decides the licence flag, and opens the edit dialog only when the
    ''' clicked shape carries this class's stored data and its BOM data can be read. An unlicensed
    ''' state does not stop the dialog; it is passed on as LicenseExpired.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal X As Long, ByVal Y As Long)
        Dim bIsLic, bApri As Boolean
        Dim lValue, lValue_Out As Long
        Dim cModule As New IPROMain.IPROLic
        bIsLic = False
        Dim cIcRunning As IPROGetICOpenDialogs.GetICOpenWindows
        Dim objZapp As interop.ICApiIronCAD.IZBaseApp
        Dim lPRocID As Integer
        Dim objIronCAD As Object

        lValue = 0
        lValue_Out = 0

        ' objPart is late bound, so the application and its members are resolved at run time.
        objIronCAD = objPart.application


        objZapp = Nothing
        ' The application object is tried first as ZIronCADApp and then as ZInovateApp; exceptions
        ' from either probe are swallowed so the other one can still be tried.
        Try
            objZapp = objIronCAD.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If objZapp Is Nothing Then
                objZapp = objIronCAD.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        lPRocID = objZapp.GetProcessID()
        cIcRunning = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Any dialog still open in the host process ends the edit here, so no edit dialog opens on
        ' top of it.
        If cIcRunning.AreAllDialogsClosed(lPRocID) = False Then
            Exit Sub
        End If


        ' Add-in builds ask the host for the licence type: Full and Trial both count as licensed,
        ' and any other result leaves bIsLic False.
        If cModule.IsIronCADAddinVersion() Then
            cModule.SilentMode = False
            Dim lsTypeOfLicense As IPROMain.IPROLic.LicenseAddinType
            lsTypeOfLicense = cModule.VerifyIronCADAddInLicense(objZapp)
            Select Case lsTypeOfLicense
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLic = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bIsLic = True
            End Select
        Else
            ' Other builds check the licence file in the application folder silently; the state is
            ' licensed only when lValue minus lValue_Out equals the fixed constant, both sides
            ' compared as Long.
            cModule.SilentMode = True
            lValue = cModule.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lValue_Out)
            If CLng(lValue - lValue_Out) <> CLng(15061985) Then
                bIsLic = False
            Else
                bIsLic = True
            End If
        End If

        ' GetData returns False for shapes without this class's marker, which ends the edit
        ' silently. LoadData must follow it because it reads the data file named by the restored
        ' fields.
        If GetData(objPart) Then
            m_objShapeMain = objPart
            LoadData()
            ' Description, part number and custom data shown in the dialog come from the shape's
            ' BOM, not from the templates.
            If GetBOMInformation() Then
                Dim dlgVal As New dlgBearings
                ' The host window handle is wrapped so the dialog can be given it as owner.
                Dim win As New Win32HWNDWrapper(CType(CInt(objPart.application.hwnd), IntPtr))
                dlgVal.LicenseExpired = Not bIsLic
                dlgVal.OnEdit = True
                dlgVal.ComponentToEdit = Me
                dlgVal.PartToEdit = objPart
                dlgVal.Show(win)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a new bearing under objParent and returns the new shape, resetting direction to 0
    ''' each time. Shape type 0 gives a part, any other value an assembly.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        m_iDirection = 0

        If m_iShapeType = 0 Then
            m_objShapeMain = CreatePart(objParent)
        Else
            m_objShapeMain = CreateAssembly(objParent)
        End If
        Return m_objShapeMain
    End Function

#End Region

#Region "Funzioni vengono chiamate dalla dialog di creazione"
    ''' <summary>
    ''' Adds an empty compound shape to the parent's shape history and fills it through
    ''' CreateInPart.
    ''' </summary>
    Private Function CreatePart(ByVal objParent As Object) As Object
        Dim objSceneUtils As New ICAO.SceneUtils
        'Creo il part
        m_objShapeMain = objSceneUtils.GetShapeHistory(objParent).Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add

        'Creo la struttura della parte
        CreateInPart(m_objShapeMain)
        'Rilascio la memoria occupata dalla classe
        objSceneUtils = Nothing
        Return m_objShapeMain
    End Function
    ''' <summary>
    ''' Adds a group shape to the first history component of objParent, so the parent must expose
    ''' Components; CreateInAssembly then fills the group.
    ''' </summary>
    Private Function CreateAssembly(ByVal objParent As Object) As Object


        Dim objAssemblyinPartAsMold As Object
        objAssemblyinPartAsMold = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes(DordaTra.EyeShapeTypes.triGroupShape).Add
        m_objShapeMain = objAssemblyinPartAsMold

        'Creo la struttura della parte
        CreateInAssembly(m_objShapeMain)

        Return m_objShapeMain
    End Function

    ''' <summary>
    ''' Rebuilds the contents of an assembly shape from the data row for m_strCodice. Returns the
    ''' result of setBOMInformations, or the default False when no row is found, in which case the
    ''' shape's children are left untouched.
    ''' </summary>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean
        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID()
        End If
        ' Existing behaviour is cleared before the children change and reapplied with CLASS_ID
        ' after the rebuild.
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        Dim strDataFilePath As String = ""
        Dim strCompFolder As String = ""

        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(0)


        Dim strValues() As String = Nothing
        ' The row values arrive in m_iUnit. CreateComponent reads fields 1 to 3 and 8, and the
        ' last field is the part-number data.
        If DataUtils.GetComponentData(strDataFilePath & strCompFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then

            'Get PN data
            m_strPNData = strValues(strValues.Length - 1).Trim

            Dim lComponents As Object
            Dim iPartCount As Integer
            Dim objAssemblyMold As Object
            objAssemblyMold = m_objShapeMain.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            Dim objSceneUtils As New ICAO.SceneUtils
            lComponents = objAssemblyMold.Shapes
            iPartCount = lComponents.Count
            ' Children are deleted from the last index to the first, so each deletion leaves the
            ' lower indices still to be visited valid.
            For ii As Integer = iPartCount To 1 Step -1
                Dim ObjDel As Object
                ObjDel = lComponents.item(ii)
                If Not ObjDel Is Nothing Then
                    objSceneUtils.DeleteShape(ObjDel)
                End If
            Next
            objSceneUtils = Nothing
            ' True makes CreateComponent build geometry instead of only reading dimensions.
            CreateComponent(strValues, True)

            ' The page is updated before behaviour, TriBall position and BOM data are set on the
            ' rebuilt shape.
            m_objShapeMain.page.update(True)

            '20080122 Correzione
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            Dim objUnit As New ICAO.UnitUtils
            Dim dblVal As Double

            dblVal = objUnit.ConvertUnits(m_objShapeMain.page, m_dblThickness, icu.ICUnit.UNIT_MILLIMETERS, icu.ICUnit.UNIT_PAGEUNITS)

            ' The shape's TriBall position is set to 0,0,0 after the rebuild.
            Utils.SetTriBallPosition(m_objShapeMain, 0.0, 0.0, 0.0)

            Return setBOMInformations(m_objShapeMain)
        Else

        End If


    End Function
    ''' <summary>
    ''' Part counterpart of CreateInAssembly: the children to delete come from the shape history
    ''' returned by SceneUtils instead of the first history component. The other steps, and the
    ''' False result on a missing row, are the same.
    ''' </summary>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean
        If m_lngCompID = 0 Then
            m_lngCompID = Utils.GenerateUniqueID()
        End If
        Utils.ResetShapeBehavior(objShape)
        m_objShapeMain = objShape

        Dim strDataFilePath As String = ""
        Dim strCompFolder As String = ""

        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(0)

        Dim strValues() As String = Nothing
        If DataUtils.GetComponentData(strDataFilePath & strCompFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then

            'Get PN data
            m_strPNData = strValues(strValues.Length - 1).Trim

            Dim objPartMold As Object

            Dim objSceneUtils As Object = New ICAO.SceneUtils
            objPartMold = objSceneUtils.GetShapeHistory(objShape)
            Dim lShapes As Object
            Dim iPartCount As Integer
            lShapes = objPartMold.Shapes
            iPartCount = lShapes.Count
            For ii As Integer = iPartCount To 1 Step -1
                Dim ObjDel As Object
                ObjDel = lShapes.item(ii)
                If Not ObjDel Is Nothing Then
                    objSceneUtils.DeleteShape(ObjDel)
                End If
            Next
            objSceneUtils = Nothing

            CreateComponent(strValues, True)

            m_objShapeMain.page.update(True)

            '20080122 Correzione
            Utils.SetShapeBehavior(m_objShapeMain, CLASS_ID)

            Dim objUnit As New ICAO.UnitUtils
            Dim dblVal As Double

            dblVal = objUnit.ConvertUnits(m_objShapeMain.page, m_dblThickness, icu.ICUnit.UNIT_MILLIMETERS, icu.ICUnit.UNIT_PAGEUNITS)



            '20080228
            Utils.SetTriBallPosition(m_objShapeMain, 0.0, 0.0, 0.0)

            Return setBOMInformations(m_objShapeMain)
        Else

        End If


    End Function
    ''' <summary>
    ''' Rebuilds an existing bearing shape after its settings changed. When the shape's kind no
    ''' longer matches m_iShapeType (a compound shape with type 1, or any other shape with type 0),
    ''' it records parent, position and rotation, deletes the shape, creates the other kind,
    ''' restores the transform and returns. objShape is ByRef, so the caller receives the new shape.
    ''' Otherwise the shape is rebuilt in place.
    ''' </summary>
    Public Function CreateComponents(ByRef objShape As Object) As Boolean
        Dim objSceneUtils As New ICAO.SceneUtils
        If objShape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
            If m_iShapeType = 1 Then
                ' Cached shape and element are dropped and the interactor reset before the old
                ' shape is deleted, so nothing here keeps referring to it.
                m_objShapeMain = Nothing
                m_cIZElement = Nothing
                Utils.ResetInteractor(objShape.page)

                'Ricerco le info sullo shape
                Dim objParent As Object
                objParent = objSceneUtils.GetShapeParent(objShape)
                Dim dblX As Double
                Dim dblY As Double
                Dim dblZ As Double
                ' Position and the four rotation components are read before the deletion, because
                ' the old shape is gone afterwards.
                Utils.GetShapePosition(objShape, dblX, dblY, dblZ)
                Dim dblRX As Double
                Dim dblRY As Double
                Dim dblRZ As Double
                Dim dblRW As Double

                Utils.GetShapeRotation(objShape, dblRX, dblRY, dblRZ, dblRW)

                objSceneUtils.DeleteShape(objShape)

                objShape = CreateAssembly(objParent)
                Utils.SetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.SetShapeRotation(objShape, dblRX, dblRY, dblRZ, dblRW)
                ' Exit Function returns the default False; the new shape is already complete
                ' because CreateAssembly filled it.
                Exit Function
            End If
        Else
            If m_iShapeType = 0 Then
                m_objShapeMain = Nothing
                m_cIZElement = Nothing
                Utils.ResetInteractor(objShape.page)

                'Ricerco le info sullo shape
                Dim objParent As Object
                objParent = objSceneUtils.GetShapeParent(objShape)
                Dim dblX As Double
                Dim dblY As Double
                Dim dblZ As Double
                Utils.GetShapePosition(objShape, dblX, dblY, dblZ)
                Dim dblRX As Double
                Dim dblRY As Double
                Dim dblRZ As Double
                Dim dblRW As Double

                Utils.GetShapeRotation(objShape, dblRX, dblRY, dblRZ, dblRW)

                objSceneUtils.DeleteShape(objShape)

                objShape = CreatePart(objParent)
                Utils.SetShapePosition(objShape, dblX, dblY, dblZ)
                Utils.SetShapeRotation(objShape, dblRX, dblRY, dblRZ, dblRW)
                Exit Function
            End If
        End If

        ' Kinds match, so the shape is rebuilt in place; the result of CreateInPart or
        ' CreateInAssembly is not passed on.
        If m_iShapeType = 0 Then
            CreateInPart(objShape)
        Else
            CreateInAssembly(objShape)
        End If
    End Function
#End Region

#Region "Impostazione delle informazioni nella Bom"
    ''' <summary>
    ''' Writes BOM and custom data onto objShape and makes it the current shape. Templates from the
    ''' library INI file for m_iBearingType are filled with placeholders: &lt;C&gt; code, &lt;M&gt;
    ''' material, &lt;N&gt; norm, &lt;ND&gt; norm description, &lt;X&gt; part-number data,
    ''' &lt;Mc&gt; and &lt;Md&gt; the two material-file values. It then names the shape and its
    ''' links, replaces all custom properties, stores settings with SetData, restores the authored
    ''' state and sets density on parts. Returns True on reaching the end.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim strDataFilePath As String = ""
        Dim strCompFolder As String = ""
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)

        m_objShapeMain = objShape

        Dim strPartNamePart As String = ""
        Dim strINIFilePath As String = ""
        strINIFilePath = Utils.GetLibraryINIFile(0)

        ' Mode 1 skips every template, so part number and description stay as they are.
        If Not m_iAutoPartNumber = 1 Then
            Dim strPNTemplate As String = ""
            Dim strDsTemplate As String = ""
            If DataUtils.GetPartNumberAndDescription(strDataFilePath, strINIFilePath, 0, m_iBearingType, strDsTemplate, strPNTemplate) Then

                'Ottengo le strighe tmplate
                strDsTemplate = strDsTemplate.Trim.Replace(vbTab, "")

                Dim strSplit() As String
                Dim strZCode As String = ""
                Dim strACode As String = ""
                Dim strUseCustomPN As Boolean = False

                ' Text after '@' is a separate shape-name template. Example: '<C> <N>@PN-<C>' with
                ' code 6204 and norm UNI gives part number '6204 UNI' and shape name 'PN-6204'.
                If strDsTemplate.Contains("@") Then
                    strSplit = strDsTemplate.Split(New Char() {"@"c}, StringSplitOptions.RemoveEmptyEntries)
                    strDsTemplate = strSplit(0).Trim
                    strUseCustomPN = True

                    'Converto il Custom Part Number
                    strPartNamePart = strSplit(1).Trim
                    strPartNamePart = strPartNamePart.Replace("<C>", m_strCodice)
                    strPartNamePart = strPartNamePart.Replace("<M>", m_strMatCode)
                    strPartNamePart = strPartNamePart.Replace("<N>", m_strNorma)
                    strPartNamePart = strPartNamePart.Replace("<ND>", m_strNormDescr)
                    strPartNamePart = strPartNamePart.Replace("<X>", m_strPNData)

                    ' In the shape name <Mc> and <Md> are removed, not looked up.
                    strPartNamePart = strPartNamePart.Replace("<Mc>", "")
                    strPartNamePart = strPartNamePart.Replace("<Md>", "")

                End If

                ' Modes 0 and 2 regenerate the part number from the template before '@'.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    '20080324
                    m_strPartNumber = strDsTemplate
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)

                    ' The material file is read only when <Mc> or <Md> is present, filling
                    ' strZCode and strACode for reuse by the description.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then
                        DataUtils.GetMaterialInfo(strDataFilePath & strCompFolder & m_strFileMaterial, m_strMatCode, strZCode, strACode)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strZCode)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strACode)
                    End If

                    ' Without an '@' section the shape name is the part number before the prefix.
                    ' Example: prefix 'A-' and part number '6204 UNI' give BOM number 'A-6204 UNI'
                    ' and shape name '6204 UNI'.
                    If Not strUseCustomPN Then
                        strPartNamePart = m_strPartNumber
                    End If

                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If

                End If
                ' Modes 0 and 3 regenerate the description from the second template, tab
                ' characters removed.
                If (m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3) Then
                    strPNTemplate = strPNTemplate.Trim.Replace(vbTab, "")
                    m_strDescription = strPNTemplate
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then
                        ' The material file is read again only if the part-number step did not
                        ' already fill either code.
                        If strZCode = "" And strACode = "" Then
                            DataUtils.GetMaterialInfo(strDataFilePath & strCompFolder & m_strFileMaterial, m_strMatCode, strZCode, strACode)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strZCode)
                        m_strDescription = m_strDescription.Replace("<Md>", strACode)
                    End If
                End If
            End If
        Else
            '20080324
        End If

        ' This overrides any name from the '@' section or the part number; an empty description
        ' then leaves the name unchanged.
        If m_bSetPartNameUsingDescr Then
            strPartNamePart = m_strDescription
        End If

        ' An empty name leaves the shape's name and its links' names as they were.
        If Not strPartNamePart = "" Then
            m_objShapeMain.name = strPartNamePart
            '20080331 Gestione Links
            Dim ciLinks As Object
            ciLinks = m_objShapeMain.Links
            If Not ciLinks Is Nothing Then
                ' Links are indexed from 1.
                For ii As Integer = 1 To ciLinks.Count
                    ciLinks.Item(ii).Name = strPartNamePart
                Next
            End If

        End If

        ' Assemblies and parts expose the BOM fields through different interfaces; assemblies are
        ' also set to expand in the BOM.
        cIZElem = Utils.XformShapeToIZElement(m_objShapeMain)
        m_cIZElement = cIZElem
        If cIZElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim asmPart As interop.ICApiIronCAD.IZAssembly
            asmPart = cIZElem
            asmPart.BOMDescription = m_strDescription
            asmPart.BOMPartNumber = m_strPartNumber
            asmPart.IncludedInBOM = m_bAddToBOM
            asmPart.SetExpansionStateInBOM(True, False)
        Else
            Dim objpart As interop.ICApiIronCAD.IZPart
            objpart = cIZElem
            objpart.BOMDescription = m_strDescription
            objpart.BOMPartNumber = m_strPartNumber
            objpart.IncludedInBOM = m_bAddToBOM
        End If

        'Ottenko il punta dati personalizzati che memorizzo globalmente
        '20080204 
        If m_tDCustoms Is Nothing Then
            ' Created with 26 slots when no array exists yet; slots 0 and 1 are overwritten below
            ' in every case.
            ReDim m_tDCustoms(25)
        End If
        Dim CICCustomProp1 As interop.ICApiIronCAD.IZCustomPropMgr
        CICCustomProp1 = cIZElem.CustomPropMgr(True)

        ' The loop bound is evaluated once, so Count removals of the first item clear every
        ' existing property.
        For ii As Integer = 1 To CICCustomProp1.Count
            CICCustomProp1.RemoveAt(1)
        Next

        ' Measure and norm are re-added first and mirrored in slots 0 and 1; GetCustomDefined then
        ' fills from slot 2.
        CICCustomProp1.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
        CICCustomProp1.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
        m_tDCustoms(0).strValue = m_strCodice
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
        m_tDCustoms(1).strValue = m_strNorma

        'Impostazione dei dati custom
        If DataUtils.GetCustomDefined(strDataFilePath, strINIFilePath, m_iBearingType, m_tDCustoms, 2) Then
            'Reperita la personalizzazione dei dati
            For ii As Integer = 2 To m_tDCustoms.Length - 1
                ' Only non-empty values get placeholders replaced; <Mc> and <Md> are dropped, as
                ' in the shape name.
                If Not m_tDCustoms(ii).strValue = "" Then
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<C>", m_strCodice)
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<N>", m_strNorma)
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<ND>", m_strNormDescr)
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<X>", m_strPNData)

                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<Mc>", "")
                    m_tDCustoms(ii).strValue = m_tDCustoms(ii).strValue.Replace("<Md>", "")

                End If
            Next
            'Fine

        End If


        ' Measure and norm titles are skipped because those two properties were added above,
        ' length titles are skipped too, and entries with an empty title or value are not added.
        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For ii As Integer = 0 To m_tDCustoms.Length - 1
                    If (m_tDCustoms(ii).strTitle <> My.Resources.CUSTOM_MEASURE And _
                        m_tDCustoms(ii).strTitle <> My.Resources.CUSTOM_NORME And _
                        m_tDCustoms(ii).strTitle <> My.Resources.CUSTOM_LENGTH) Then
                        If m_tDCustoms(ii).strTitle <> "" And m_tDCustoms(ii).strValue <> "" Then
                            CICCustomProp1.AddCustomProp(m_tDCustoms(ii).strTitle, m_tDCustoms(ii).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        'Memorizzo tutti i dati custom
        SetData(m_objShapeMain)

        ' The authored state from GetData or the property is reapplied to the shape after the
        ' rebuild.
        m_objShapeMain.AuthoredState = m_bAuthoredState

        ' Density is set only on parts; a failure here is swallowed, so the method still returns
        ' True.
        If cIZElem.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                Dim cIZObjPartP As interop.ICApiIronCAD.IZPartProperty
                cIZObjPartP = cIZElem
                ' DENSITY is 0.78, so the value assigned is 0.78 × 1,000,000,000 / 1,000,000 =
                ' 780.
                cIZObjPartP.MassDensity = DENSITY * 1000000000.0 / 1000000.0
            Catch ex As Exception

            End Try
        End If

        Return True
    End Function
#End Region


#Region "Funzioni di visualizzazione delle geometrie"
    ''' <summary>
    ''' Reads bore, outside diameter and thickness from row fields 1 to 3, converting each from
    ''' m_iUnit to millimetres, for bearing types 1 to 6; other types change nothing. With
    ''' bUpdateGeometry it also fetches the full dimension set, converts it to scene units and
    ''' builds geometry through the BearingsBall creator for that type, passing row field 8 as the
    ''' last argument. Types 1 to 6 map to standard bearing numbers 1, 3, 5, 6, 7 and 8.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)
        Dim dblDimension() As Double = Nothing
        Dim dblPoints() As Double = Nothing
        Dim objBearingStandard As New ICAOStandard.BearingStandards

        objBearingStandard.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.BallBearings
        Dim objUnit As New icu

        Select Case m_iBearingType
            Case 1
                ' Val reads only the leading numeric part of a field and gives 0 for text that
                ' does not start with a number.
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                'Modifica 18/01/2011
                If m_dblBoreDiameter = 8 And _
                    m_dblThickness = 5 And m_dblOutsideDiameter = 16 Then
                    ' For the exact combination bore 8, thickness 5, outside 16, the outside
                    ' diameter becomes 16.00000000001 before the dimensions are looked up; every
                    ' other size passes unchanged.
                    m_dblOutsideDiameter = 16.00000000001
                End If


                If bUpdateGeometry Then
                    ' The standard's bearing number must be set before GetBearingDimensions, which
                    ' loads its dimension table.
                    objBearingStandard.Bearing = 1
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    ' dblPoints keeps the indexing of dblDimensions, so index 0 is unused and the
                    ' creators read from 1.
                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)

                    BearingsBall.CreateBC(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            Case 2
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    objBearingStandard.Bearing = 3
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)
                    ' Type 2 passes nine values; index 8 comes from BlendRadius2.
                    BearingsBall.CreateBA(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), dblPoints(8), dblPoints(9), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            Case 3
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    objBearingStandard.Bearing = 5
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)
                    ' Index 8 here is the contact angle added for type 3.
                    BearingsBall.CreateBZ(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), dblPoints(8), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))

                End If
            Case 4
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    objBearingStandard.Bearing = 6
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)
                    ' Type 4 passes seven values, so no extra dimension is added for it.
                    BearingsBall.CreateBK(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))

                End If

            Case 5
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    objBearingStandard.Bearing = 7
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)
                    ' Index 8 is the contact angle added for type 5.
                    BearingsBall.CreateBG(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), dblPoints(8), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))

                End If
            Case 6
                m_dblBoreDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = objUnit.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, icu.ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    objBearingStandard.Bearing = 8
                    GetBearingDimensions(dblDimension, objBearingStandard)

                    Utils.ConverArrayFromMMToScene(m_objShapeMain.page, dblDimension, dblPoints)
                    BearingsBall.CreateBS(m_objShapeMain, dblPoints(1), dblPoints(2), dblPoints(3), dblPoints(4), dblPoints(5), dblPoints(6), dblPoints(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))

                End If
        End Select

    End Sub
    ''' <summary>
    ''' Fills dblDimensions from index 1 with bore, outside diameter, thickness, inner ring outer
    ''' diameter, outer ring inner diameter, blend radius and ball diameter, then one or two
    ''' type-specific extras. Known sizes are assigned to the standard before the table queries; a
    ''' size that is zero or negative is read from the table instead.
    ''' </summary>
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, ByVal cBearingStandard As ICAOStandard.BearingStandards)


        cBearingStandard.SetDimensionsTable()
        Dim bFlag As Boolean
        If m_iBearingType = 1 Or m_iBearingType = 2 Or m_iBearingType = 3 Or m_iBearingType = 4 Or m_iBearingType = 5 Or m_iBearingType = 6 Or m_iBearingType = 7 Then


            ' ReDim(8) gives indices 0 to 8, all zero; index 0 stays unused.
            ReDim dblDimensions(8)
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter
            ' With outside diameter 0 or less, both outside diameter and thickness come from the
            ' table. Example: bore 20 with outside 0 reads both values back, ignoring any
            ' thickness given.
            If m_dblOutsideDiameter > 0 Then
                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter

                If m_dblThickness > 0 Then
                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness
                Else
                    cBearingStandard.Thickness = 0.0
                    dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Thickness, bFlag)

                End If

            Else
                cBearingStandard.OutsideDiameter = 0.0
                dblDimensions(2) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.OutsideDiameter, bFlag)

                dblDimensions(3) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Thickness, bFlag)

            End If


            dblDimensions(4) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.InnerRingOuterDiameter, bFlag)
            dblDimensions(5) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.OuterRingInnerDiameter, bFlag)
            dblDimensions(6) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BlendRadius, bFlag)
            dblDimensions(7) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BallDiameter, bFlag)

        End If

        ' ReDim Preserve keeps the values already set and grows the array, so the extras go after
        ' the seven common values.
        If m_iBearingType = 2 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.BlendRadius2, bFlag)
        End If
        If m_iBearingType = 3 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ContactAngle, bFlag)
        End If
        If m_iBearingType = 5 Then
            ReDim Preserve dblDimensions(9)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ContactAngle, bFlag)
        End If
        ' Type 7 grows to index 10 and takes two extras: screws-area diameter at 8 and contact
        ' angle at 9.
        If m_iBearingType = 7 Then
            ReDim Preserve dblDimensions(10)
            dblDimensions(8) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ScrewsAreaDiameter, bFlag)
            dblDimensions(9) = cBearingStandard.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.ContactAngle, bFlag)
        End If

    End Sub

#End Region


#Region "Funzioni private"

    ''' <summary>
    ''' Reads the row for the stored code so the dimension fields and part-number data are current,
    ''' without touching geometry; nothing changes when the row is missing.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim strDataFilePath As String = ""
        Dim strCompFolder As String = ""

        strDataFilePath = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(0)

        Dim strValues() As String = Nothing
        If DataUtils.GetComponentData(strDataFilePath & strCompFolder & m_strDataFile, m_strCodice, m_iUnit, strValues) Then

            'Get PN data
            m_strPNData = strValues(strValues.Length - 1).Trim

            CreateComponent(strValues, False)


        End If

    End Function

    ''' <summary>
    ''' Reads part number, description and BOM inclusion from the shape's element, and copies every
    ''' custom property, from index 0, into m_tDCustoms. Any exception ends it with the default
    ''' False, keeping whatever was read before the failure.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Try
            Dim cIZElem As interop.ICApiIronCAD.IZElement

            cIZElem = Utils.XformShapeToIZElement(m_objShapeMain)
            m_cIZElement = cIZElem
            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim asmPart As interop.ICApiIronCAD.IZAssembly
                asmPart = m_cIZElement
                m_strDescription = asmPart.BOMDescription
                m_strPartNumber = asmPart.BOMPartNumber
                m_bAddToBOM = asmPart.IncludedInBOM
            Else
                Dim objpart As interop.ICApiIronCAD.IZPart
                objpart = m_cIZElement
                m_strDescription = objpart.BOMDescription
                m_strPartNumber = objpart.BOMPartNumber
                m_bAddToBOM = objpart.IncludedInBOM
            End If
            Dim CICCustomProp1 As interop.ICApiIronCAD.IZCustomPropMgr

            CICCustomProp1 = cIZElem.CustomPropMgr(True)

            ' At least 26 slots; more than 25 properties gives Count plus 6. Example: 30
            ' properties give ReDim(35), that is 36 slots with the last 6 empty.
            ReDim m_tDCustoms(25)
            If CICCustomProp1.Count > 25 Then
                ReDim m_tDCustoms(CICCustomProp1.Count + 5)
            End If

            For ii As Integer = 0 To CICCustomProp1.Count - 1
                Dim strTitle As String = ""
                Dim objValue As Object = Nothing
                CICCustomProp1.GetAt(ii, strTitle, objValue)
                m_tDCustoms(ii).strTitle = strTitle
                m_tDCustoms(ii).strValue = objValue.ToString
            Next

            Return True

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Stores this object's settings in the shape's first variable component, creating one if none
    ''' exists. Name slots hold text and number slots numbers; the layout (class name in name slot
    ''' 1, 0 in number slot 0, code in name slot 14, unit in number slot 50, and the rest) must
    ''' match GetData exactly.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objS As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objS = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            objS = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Name slot 0 is written, but GetData checks only name slot 1 and number slot 0.
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO" 'ShapeClass = 0 
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPBallBearing" 'ShapeClassName = 1 

        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        'Set objects data
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 0
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = m_iBearingType

        ' Number slots hold Doubles, so the identifier is converted; GetData assigns it back to a
        ' Long.
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)

        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma

        ' Diameters are stored as text with commas turned into dots, because Val in GetData
        ' accepts only a dot as decimal separator. Example: 47,5 on a comma-decimal system is
        ' stored as 47.5.
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).value = m_dblBoreDiameter.ToString.Replace(",", ".")
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).value = m_dblOutsideDiameter.ToString.Replace(",", ".")
        ' CInt(True) is -1 and CInt(False) is 0; GetData reads any non-zero value back as True.
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = CInt(m_bIsFullDetailed)

        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value = m_strCodice

        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial

        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix

        ' The unit enum is stored as its number.
        objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit

    End Sub
    ''' <summary>
    ''' Restores the fields written by SetData when the shape's first variable component has
    ''' IPBallBearing in name slot 1 and 0 in number slot 0; otherwise it returns False and changes
    ''' nothing. Thickness, norm description and part-number data are not stored and keep their
    ''' current values. Shape type comes from the shape itself: a compound shape gives 0, anything
    ''' else 1.
    ''' </summary>
    Private Function GetData(ByVal objShape As Object) As Boolean
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objS As Object
            objS = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            If (objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPBallBearing") And (objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 0) Then

                m_strDesCode = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
                m_iBearingType = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value

                m_lngCompID = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
                m_iIDNorma = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
                m_iAutoPartNumber = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
                m_dblBoreDiameter = Val(objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).value)
                m_dblOutsideDiameter = Val(objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 8).value)
                m_bIsFullDetailed = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value

                m_strNorma = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value

                m_strDataFile = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value
                m_strMatCode = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 17).Value

                m_bUsePNPrefix = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 47).Value
                m_strPNPrefix = objS.Variable(DordaTra.EyeVariableComponentVariables.triName, 47).Value

                m_iUnit = objS.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value
                ' Shapes stored without a unit read back as UNIT_UNDEFINED and are treated as
                ' millimetres.
                If m_iUnit = ICAO.UnitUtils.ICUnit.UNIT_UNDEFINED Then
                    m_iUnit = ICAO.UnitUtils.ICUnit.UNIT_MILLIMETERS
                End If

                m_bAuthoredState = objShape.AuthoredState

                If objShape.type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    m_iShapeType = 0
                Else
                    m_iShapeType = 1
                End If
                Return True
            End If

        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies custom properties into m_tDCustoms using indices 1 to Count, so the array has Count
    ''' plus 1 slots and slot 0 stays empty. It returns the default False.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        Dim CICCustomProp1 As interop.ICApiIronCAD.IZCustomPropMgr
        CICCustomProp1 = cIZElem.CustomPropMgr(True)
        ReDim m_tDCustoms(CICCustomProp1.Count)
        For ii As Integer = 1 To CICCustomProp1.Count
            Dim strTitle As String = ""
            Dim objValue As New Object
            CICCustomProp1.GetAt(ii, strTitle, objValue)
            m_tDCustoms(ii).strTitle = strTitle
            m_tDCustoms(ii).strValue = objValue.ToString
        Next
    End Function
#End Region
End Class
