' Builds and edits a thrust-bearing component in a CAD scene, either as a part (compound shape) or
' an assembly (group shape), from one row of a library data file picked by standard, data file and
' code. Create chooses CreatePart or CreateAssembly from m_iShapeType. Both routes clear the
' shape's children, let CreateComponent read the row's dimensions in millimetres and draw the
' geometry for the bearing type, put the tri-ball at the bearing thickness, and then call
' setBOMInformations, which writes the BOM fields, the custom properties and, through SetData, a
' variable block stored on the shape. On reopen, the constructor or DblClick reads that block back
' with GetData, and GetBOMInformation reloads the BOM fields and custom properties. Most state is
' held in instance fields shared across these steps, so m_objShapeMain must point at the target
' shape before CreateComponent or setBOMInformations runs.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports DordaTra
Imports IPROMain
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports ICAOStandard
Imports IPROGetICOpenDialogs

<Guid("B83D9405-0BBF-11D5-85DD-00E08110F9CF"), ProgId("Cuscinetti.IPThrustBearing"), ClassInterface(ClassInterfaceType.None)> _
Public Class IPThrustBearing

#Region " Variables "

    ''' <summary>
    ''' Compared against ThrustBearingsType TA, TDA, TP and TS in CreateComponent and
    ''' GetBearingDimensions; any other value produces no geometry. Saved as number variable 1.
    ''' </summary>
    Private m_iBearingType As Integer
    ''' <summary>
    ''' The three dimension fields hold millimetres once CreateComponent has converted them from
    ''' m_iUnit, whatever unit the data row uses.
    ''' </summary>
    Private m_dblBoreDiameter As Double                 'Diameter of the bearing
    Private m_dblOutsideDiameter As Double              'External diameter of the bearing
    ''' <summary>
    ''' Converted to page units and used as the tri-ball Z offset. SetData does not save it, so
    ''' after GetData it is set again only when LoadData or a creation path runs CreateComponent.
    ''' </summary>
    Private m_dblThickness As Double                    'Bearing width
    Private m_bIsFullDetailed As Boolean                'High Detail

    ''' <summary>
    ''' Zero means no ID yet; CreateInPart and CreateInAssembly then call GenerateUniqueID once, so
    ''' regenerating a shape keeps its ID. Saved as a Double in number variable 2.
    ''' </summary>
    Private m_lngCompID As Long                         'Unique identifier Component
    ''' <summary>
    ''' Create resets it to 0; SetData does not save it.
    ''' </summary>
    Private m_iDirection As Integer

    ''' <summary>
    ''' Passed to GetLibraryDataFolder to choose the library folder for this standard; saved as
    ''' number variable 5.
    ''' </summary>
    Private m_iIDNorma As Integer

    Private m_strNorma As String                        'The standard used
    Private m_strNormDescr As String                    'Legislation used
    Private m_strCodice As String                       'The codesof the row
    Private m_strMatCode As String                      'Material to selct code
    Private m_strDataFile As String                     'File data concerning the row
    Private m_strFileMaterial As String                 'File containing the material
    ''' <summary>
    ''' Only GetData assigns it (from name variable 2), and SetData writes it back unchanged.
    ''' </summary>
    Private m_strDesCode As String                      'Code design (DAL dialog)
    ''' <summary>
    ''' Trimmed last column of the data row; it replaces the &lt;X&gt; placeholder in the part name
    ''' template and in custom values.
    ''' </summary>
    Private m_strPNData As String                       'Object references

    Private m_strPartNumber As String                   'Catalog Number
    Private m_strDescription As String                  'Description
    Private m_bAddToBOM As Boolean                      'Insert BOM yes / no

    Private m_bUsePNPrefix As Boolean                   'The prefix insertion similar to PartNumber
    Private m_strPNPrefix As String                     'Stringdelprefisso
    ''' <summary>
    ''' Mode for setBOMInformations: 1 skips generation, 0 fills part number and description, 2
    ''' fills only the part number, 3 fills only the description.
    ''' </summary>
    Private m_iAutoPartNumber As Integer                'Setting autopartnumber and descrizione

    Private m_bSetPartNameUsingDescr As Boolean         ' Set the particle to shape the name

    ''' <summary>
    ''' Slots 0 and 1 hold the measure and standard pairs that setBOMInformations writes; the
    ''' remaining slots come from the library or from the shape's stored properties.
    ''' </summary>
    Private m_tDCustoms() As tCustomData                'Structure of custom data

    ''' <summary>
    ''' 0 means part (compound shape); any other value means assembly (group shape). GetData derives
    ''' it from the real shape type.
    ''' </summary>
    Private m_iShapeType As Integer                     'Assembly or Part
    Private m_bAuthoredState As Boolean                 'AuthoredState go the shape

    ''' <summary>
    ''' Nearly every method reads this field instead of taking a parameter, so callers must assign
    ''' it before geometry or BOM work.
    ''' </summary>
    Private m_objShapeMain As Object                    'SceneShape base
    Private m_cIZElement As IZElement                   'IZElement parentsceneshape

    Private m_iUnit As ICUnit                           'Unit Code

    Private Const DENSITY As Double = 0.78
    ''' <summary>
    ''' Same GUID as the class attribute, in braces; SetShapeBehavior writes it onto the shape after
    ''' each rebuild.
    ''' </summary>
    Private Const CLASS_ID As String = "{B83D9405-0BBF-11D5-85DD-00E08110F9CF}"

#End Region

#Region " Constructors "
    'LIBRARY
    Public Sub New()

    End Sub
    'On the reopen
    Public Sub New(ByVal objShapePart As Object)

        'Save the argument
        m_objShapeMain = objShapePart

        'Get standard stored data
        GetData(m_objShapeMain)

        'Accedi alle informazioni sulla BOM
        GetBOMInformation()

    End Sub

#End Region

#Region " Proprietà "

    Public Property UnitOfMeasure() As ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICUnit)
            m_iUnit = Value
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

    Public Property ShapeType() As Integer
        Get
            Return m_iShapeType
        End Get
        Set(ByVal value As Integer)
            m_iShapeType = value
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

    ''' <summary>
    ''' Bore in millimetres, as last set by CreateComponent or GetData.
    ''' </summary>
    Public ReadOnly Property DiameterInternal() As Double
        Get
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
        Set(ByVal Value As Boolean)
            m_bIsFullDetailed = Value
        End Set
    End Property

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapeMain
        End Get
    End Property

    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property

    ''' <summary>
    ''' Same field as the bearing type used to choose the geometry and the library entries.
    ''' </summary>
    Public Property IDTypeComponent() As Integer
        Get
            Return m_iBearingType
        End Get
        Set(ByVal Value As Integer)
            m_iBearingType = Value
        End Set
    End Property

    Public Property IDNormativa() As Integer
        Get
            Return m_iIDNorma
        End Get
        Set(ByVal value As Integer)
            m_iIDNorma = value
        End Set
    End Property

    Public Property Normative() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property NormativeDescription() As String
        Get
            Return m_strNormDescr
        End Get
        Set(ByVal Value As String)
            m_strNormDescr = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMatCode
        End Get
        Set(ByVal Value As String)
            m_strMatCode = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            Return m_strFileMaterial
        End Get
        Set(ByVal Value As String)
            m_strFileMaterial = Value
        End Set
    End Property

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

    ''' <summary>
    ''' Values follow the modes used by setBOMInformations: 1 keeps the typed values, 0, 2 and 3
    ''' regenerate all, only the part number, or only the description.
    ''' </summary>
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value As tCustomData())
            m_tDCustoms = Value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return m_iDirection
        End Get
        Set(ByVal Value As Integer)
            m_iDirection = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Handles a double click on a bearing shape. It resolves the application object, stops if any
    ''' dialog of that process is open, decides from the license whether editing is allowed, reloads
    ''' stored data, recomputes dimensions without redrawing, reloads the BOM, and only then shows
    ''' the bearings dialog owned by the application window. The click coordinates are not read.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim licType As Long = 0
        Dim licVerify As Long = 0
        Dim bCanEDIT As Boolean = False
        Dim iProcessID As Integer
        Dim icOpen As IPROGetICOpenDialogs.GetICOpenWindows

        Dim lic As New IPROMain.IPROLic
        Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseApp

        bCanEDIT = False
        'Licenze
        cIZBaseApp = Nothing
        ' The two application properties are tried in turn with exceptions swallowed, so whichever
        ' one the host exposes is used; if both fail, cIZBaseApp stays Nothing and the
        ' GetProcessID call below raises.
        Try
            cIZBaseApp = objPart.application.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = objPart.application.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        iProcessID = cIZBaseApp.GetProcessID()
        icOpen = New IPROGetICOpenDialogs.GetICOpenWindows

        ' Editing is refused while any dialog of the host process is still open, so this dialog
        ' never stacks on another.
        If icOpen.AreAllDialogsClosed(iProcessID) = False Then
            Exit Sub
        End If

        ' In the add-in build the license is verified against the running application; Expired,
        ' FULL and Trial all set bCanEDIT to True, and any other result leaves it False.
        If lic.IsIronCADAddinVersion Then
            lic.SilentMode = False
            Select Case lic.VerifyIronCADAddInLicense(cIZBaseApp)
                Case IPROLic.LicenseAddinType.Expired_License
                    'Consenti il drag&drop
                    bCanEDIT = True

                Case IPROLic.LicenseAddinType.FULL, IPROLic.LicenseAddinType.Trial
                    bCanEDIT = True
            End Select
        Else
            lic.SilentMode = True
            ' In the standalone build the license file in the application folder is checked
            ' silently, and editing is allowed only when the returned type minus the verification
            ' value equals the fixed constant below.
            licType = lic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", licVerify)
            If licType - licVerify <> 15061985 Then
                bCanEDIT = False
            Else
                bCanEDIT = True
            End If
        End If

        ' GetData returns False when the shape has no variable block or the block belongs to
        ' another class or version; in that case nothing is opened.
        If GetData(objPart) Then
            m_objShapeMain = objPart

            'Load data in the dialog box
            LoadData()

            'Access to the information on BOM
            If GetBOMInformation() Then

                Dim dlg As New dlgBearings
                Dim hWndMain As Integer
                hWndMain = objPart.application.hwnd
                Dim oWindow As New Win32HWNDWrapper(hWndMain)     'Wrapper to make the modal window for parent shape
                ' The dialog opens even without a valid license, but flagged as expired.
                dlg.LicenseExpired = Not bCanEDIT
                dlg.OnEdit = True
                ' The dialog receives this instance with its state already loaded, together with
                ' the clicked shape.
                dlg.ComponentToEdit = Me
                dlg.PartToEdit = objPart
                dlg.Show(oWindow)

            End If
        End If

    End Sub

    'Create the shape
    Public Function Create(ByVal objParent As Object) As Object

        'Default direction (up vector)
        m_iDirection = 0

        ' m_iShapeType 0 creates a part; any other value creates an assembly. The new shape is
        ' also kept in m_objShapeMain.
        If m_iShapeType = 0 Then
            m_objShapeMain = CreatePart(objParent)
        Else
            m_objShapeMain = CreateAssembly(objParent)
        End If

        Return m_objShapeMain

    End Function

#Region " Dimensions "

    ''' <summary>
    ''' Adds an empty compound shape to the parent's shape history and fills it through
    ''' CreateInPart.
    ''' </summary>
    Private Function CreatePart(ByVal objParent As Object) As Object

        Dim objItemShapes As Object
        Dim objShape As Object
        Dim sceUt As New ICAOCommon.SceneUtils

        'Get the collection of parts of the parent shape
        objItemShapes = sceUt.GetShapeHistory(objParent)

        'Crea la nuova forma
        objShape = objItemShapes.Shapes(EyeShapeTypes.triCompoundShape).Add
        ' Assigned before CreateInPart because the geometry routines work on m_objShapeMain.
        m_objShapeMain = objShape

        CreateInPart(m_objShapeMain)

        sceUt = Nothing

        Return m_objShapeMain

    End Function

    ''' <summary>
    ''' Adds a group shape to the parent's first history component (index 1) and fills it through
    ''' CreateInAssembly.
    ''' </summary>
    Private Function CreateAssembly(ByVal objParent As Object) As Object

        'Get the FIRST component of the parent
        Dim objComponent As Object = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim objShape As Object = objComponent.Shapes(EyeShapeTypes.triGroupShape).Add

        'Create the geometry
        m_objShapeMain = objShape

        CreateInAssembly(m_objShapeMain)

        Return m_objShapeMain

    End Function

    ''' <summary>
    ''' Rebuilds the contents of an assembly shape from the library row. Returns setBOMInformations'
    ''' result, or False when the row lookup fails, in which case the shape is left unchanged apart
    ''' from its reset behavior.
    ''' </summary>
    Private Function CreateInAssembly(ByRef objShape As Object) As Boolean

        Dim strBearingData As String
        Dim strColonneINI As String
        Dim strValues() As String
        Dim sceUt As ICAOCommon.SceneUtils
        Dim objItemShapes As Object
        Dim objProfile As Object
        Dim iItem As Integer

        Dim cUnitUtils As ICAOCommon.UnitUtils
        Dim dblInsertPoint As Double

        Dim bRes As Boolean
        Dim objTmp As Object


        'Generate a unique ID for the shape
        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        'Set the x type of shape
        ResetShapeBehavior(objShape)

        'Set the global variable Described by the shape to modify, will be useful to avoid passing it as a function parameter
        m_objShapeMain = objShape

        'Get data from the component in the library
        strColonneINI = ""
        strBearingData = ""

        ' The row file path is the standard's data folder, then component folder 0, then
        ' m_strDataFile; GetComponentData finds the row whose code equals m_strCodice in unit
        ' m_iUnit and splits it into strValues.
        strColonneINI = GetLibraryDataFolder(m_iIDNorma)
        strBearingData = GetLibraryCompFolder(0)

        If GetComponentData(strColonneINI & strBearingData & m_strDataFile, m_strCodice, m_iUnit, strValues) = True Then

            'Objects letter
            m_strPNData = strValues(UBound(strValues)).Trim

            ' In an assembly the child shapes live in the group's first history component, so that
            ' collection is cleared rather than the group itself.
            objTmp = m_objShapeMain.Components(EyeShapeComponentTypes.triHistory).Item(1)

            'Retrieve the collection of parts of the parent shape
            sceUt = New ICAOCommon.SceneUtils

            objItemShapes = objTmp.Shapes

            'Delete all objects from the page group
            For iItem = objItemShapes.Count To 1 Step -1
                ' Items are visited from Count down to 1 so each deletion does not shift the
                ' indexes still to be visited.
                objProfile = objItemShapes.Item(iItem)
                If objProfile Is Nothing = False Then
                    sceUt.DeleteShape(objProfile)
                End If
            Next

            'Release the shapeutils object
            sceUt = Nothing

            'Create the row
            CreateComponent(strValues, True)

            ' The page is updated after drawing so the new geometry exists before the behavior and
            ' tri-ball are set on it.
            m_objShapeMain.page.update(True)

            'Assintruiscila variable behavior that describes where the asset
            SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'Calculate the distance of the tri-ball
            cUnitUtils = New ICAOCommon.UnitUtils
            ' Thickness is held in millimetres but the tri-ball needs page units; the tri-ball is
            ' then placed at (0, 0, thickness), on the bearing's top face along the shape's Z
            ' axis.
            dblInsertPoint = cUnitUtils.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            SetTriBallPosition(m_objShapeMain, 0, 0, dblInsertPoint)

            'Set information on the BOM
            bRes = setBOMInformations(m_objShapeMain)
        Else

        End If

        ' bRes keeps its default False when GetComponentData fails.
        Return bRes

    End Function

    ''' <summary>
    ''' Same sequence as CreateInAssembly, except that the children to clear come from the shape
    ''' history that GetShapeHistory returns for a part.
    ''' </summary>
    Private Function CreateInPart(ByRef objShape As Object) As Boolean

        Dim strBearingData As String
        Dim strColonneINI As String
        Dim strValues() As String
        Dim objSceUt As Object

        Dim objShapeHist As Object
        Dim objShapeList As Object
        Dim objProfile As Object
        Dim iItem As Integer

        Dim cUnitUtils As ICAOCommon.UnitUtils
        Dim dblInsertPoint As Double

        Dim bRes As Boolean

        'Generate a unique ID for the shape
        If m_lngCompID = 0 Then
            m_lngCompID = GenerateUniqueID()
        End If

        'Set the x type of shape
        ResetShapeBehavior(objShape)

        'Set the global variable Described by the shape to modify, will be useful to avoid passing it as a function parameter
        m_objShapeMain = objShape

        'Get data from the component in the library
        strColonneINI = ""
        strBearingData = ""

        strColonneINI = GetLibraryDataFolder(m_iIDNorma)
        strBearingData = GetLibraryCompFolder(0)

        ' Failure of the row lookup skips every step below and returns False.
        If GetComponentData(strColonneINI & strBearingData & m_strDataFile, m_strCodice, m_iUnit, strValues) = True Then

            'Objects letter
            m_strPNData = strValues(UBound(strValues)).Trim

            ' Declared as Object, so the SceneUtils calls below are bound late.
            objSceUt = New ICAOCommon.SceneUtils

            'Call the history getshapehistory (could be an assembly or history component in other memberships)
            objShapeHist = objSceUt.GetShapeHistory(objShape)
            ' Only the history's current shapes are removed; the part shape itself stays and is
            ' refilled.
            objShapeList = objShapeHist.Shapes

            'Delete all objects from the page group
            For iItem = objShapeList.Count To 1 Step -1
                ' Walks backwards for the same reason as in the assembly path: deletions must not
                ' shift indexes still to be visited.
                objProfile = objShapeList.Item(iItem)
                If Not objProfile Is Nothing Then
                    objSceUt.DeleteShape(objProfile)
                End If
            Next

            objSceUt = Nothing

            'Create the row
            CreateComponent(strValues, True)

            m_objShapeMain.page.update(True)

            'Assintruiscila variable behavior that describes where the asset
            SetShapeBehavior(m_objShapeMain, CLASS_ID)

            'Calculate the distance of the tri-ball
            cUnitUtils = New ICAOCommon.UnitUtils
            ' Same conversion as the assembly path: millimetres to page units for the tri-ball Z
            ' offset.
            dblInsertPoint = cUnitUtils.ConvertUnits(m_objShapeMain.page, m_dblThickness, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            SetTriBallPosition(m_objShapeMain, 0, 0, dblInsertPoint)

            'Set information on the BOM
            bRes = setBOMInformations(m_objShapeMain)
        Else

        End If

        ' False when the row was not found, otherwise setBOMInformations' result.
        Return bRes

    End Function

    ''' <summary>
    ''' Regenerates an existing bearing after its settings change. When the current shape type
    ''' (compound or group) no longer matches m_iShapeType, the shape is deleted and rebuilt under
    ''' the same parent with the same position and rotation, and objShape is replaced ByRef with the
    ''' new shape; otherwise the shape is refilled in place.
    ''' </summary>
    Public Function CreateComponents(ByRef objShape As Object) As Boolean

        Dim objSceUt As New ICAOCommon.SceneUtils
        Dim objPrgr As Object
        Dim dblRotationValue, dblx, dbly, dblz As Double
        Dim dblPosX, dblPosY, dblPosZ As Double

        'Check if the current form is a assembly or part
        If objShape.type = EyeShapeTypes.triCompoundShape Then

            'If the part must become an assembly
            If m_iShapeType = 1 Then
                ' References to the shape about to be deleted are dropped so no field points at it
                ' afterwards.
                m_objShapeMain = Nothing
                m_cIZElement = Nothing

                'Reset the work area for interuptors
                ResetInteractor(objShape.page)

                'Get the parent of the group
                objPrgr = objSceUt.GetShapeParent(objShape)

                'Store the position and rotation of the shape
                GetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)
                ' Position and rotation are captured before deletion because the deleted shape can
                ' no longer be read.
                GetShapeRotation(objShape, dblx, dbly, dblz, dblRotationValue)

                'Delete the previous shape
                objSceUt.DeleteShape(objShape)

                'Create the new shape in assembly
                objShape = CreateAssembly(objPrgr)


                'Change the position and rotation of the new assembly rspetto the original
                SetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)
                ' Restores the captured rotation; the function exits here because CreateAssembly
                ' has already built the geometry.
                SetShapeRotation(objShape, dblx, dbly, dblz, dblRotationValue)
                Exit Function
            End If

        Else

            'If we change the form to become individual Part from member of an assembly
            If m_iShapeType = 0 Then
                ' Mirror case: a group shape turning into a single part follows the same delete,
                ' recreate and restore sequence.
                m_objShapeMain = Nothing
                m_cIZElement = Nothing

                'Reset the work area for interuptors
                ResetInteractor(objShape.page)

                'Get the parent of the group
                objPrgr = objSceUt.GetShapeParent(objShape)

                'Store the position and rotation of the shape
                GetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)
                GetShapeRotation(objShape, dblx, dbly, dblz, dblRotationValue)

                'Delete the previous shape
                objSceUt.DeleteShape(objShape)

                'Create the new shape as part
                objShape = CreatePart(objPrgr)

                'Change the position and rotation of the new part rspetto the original
                SetShapePosition(objShape, dblPosX, dblPosY, dblPosZ)
                ' Restores rotation and exits, since CreatePart has already run CreateInPart.
                SetShapeRotation(objShape, dblx, dbly, dblz, dblRotationValue)
                Exit Function

            End If
        End If

        'If it is a part we need to create a profile together
        If m_iShapeType = 0 Then
            ' Shape type unchanged: the existing shape is cleared and rebuilt in place, keeping
            ' its position and ID.
            CreateInPart(objShape)
        Else
            CreateInAssembly(objShape)
        End If

    End Function
#End Region

#Region " Create components "

    ''' <summary>
    ''' Fills the BOM part number, description and shape name from library templates, writes them to
    ''' the element, rebuilds its custom properties, saves the variable block and sets authored
    ''' state and density. It returns True whenever it reaches the end; exceptions from the element
    ''' calls propagate.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        Dim objCustProp As interop.ICApiIronCAD.IZCustomPropMgr
        Dim cIZElement As IZElement
        Dim strINIFile As String
        Dim strDatSig As String = ""
        Dim strMaterialFile As String = ""

        strDatSig = GetLibraryDataFolder(m_iIDNorma)
        m_objShapeMain = objShape

        Dim strPartNameTMP As String = ""
        ' Templates are read from library INI file 0 in the standard's data folder, keyed by
        ' bearing type.
        strINIFile = GetLibraryINIFile(0)

        Dim i As Integer
        Dim iCount As Integer
        Dim objWP As interop.ICApiIronCAD.IZAssembly
        Dim objPart As interop.ICApiIronCAD.IZPart
        Dim c As Object

        Dim iTCSC As Integer
        Dim iTCSCC As Integer
        Dim iIDX As Integer

        Dim objProps As interop.ICApiIronCAD.IZPartProperty

        Dim strMaterialCl As String
        Dim strMaterialDs As String

        ' Mode 1 keeps the part number and description already in the fields, so only naming, BOM
        ' writing and custom properties follow.
        If Not m_iAutoPartNumber = 1 Then

            Dim strDbDescription As String = ""
            Dim strDbPartNumber As String = ""

            If GetPartNumberAndDescription(strDatSig, strINIFile, 2, m_iBearingType, strDbPartNumber, strDbDescription) Then

                ' Tabs are removed and spaces trimmed so the template compares and splits cleanly.
                strDbPartNumber = strDbPartNumber.Trim.Replace(vbTab, "")

                strMaterialCl = ""
                strMaterialDs = ""
                Dim bRefExist As Boolean = False

                ' An "@" splits the template into part number (left) and shape name (right). For
                ' example "TA <C>@Bearing <C>" with code "10x24x9" gives part number template "TA
                ' <C>" and name "Bearing 10x24x9".
                If strDbPartNumber.Contains("@") Then
                    Dim symbol() As Char = {"@"c}
                    Dim strResultArray() As String
                    strResultArray = strDbPartNumber.Split(symbol, System.StringSplitOptions.RemoveEmptyEntries)
                    strDbPartNumber = strResultArray(0).Trim
                    bRefExist = True
                    strPartNameTMP = strResultArray(1).Trim

                    ' <C> becomes the code, <M> the material code, <N> the standard, <ND> its
                    ' description and <X> the object letter; <Mc> and <Md> are blanked in the
                    ' name. "<N>" cannot match inside "<ND>", so the order of the two replacements
                    ' is harmless.
                    strPartNameTMP = strPartNameTMP.Replace("<C>", m_strCodice)
                    strPartNameTMP = strPartNameTMP.Replace("<M>", m_strMatCode)
                    strPartNameTMP = strPartNameTMP.Replace("<N>", m_strNorma)
                    strPartNameTMP = strPartNameTMP.Replace("<ND>", m_strNormDescr)
                    strPartNameTMP = strPartNameTMP.Replace("<X>", m_strPNData)
                    strPartNameTMP = strPartNameTMP.Replace("<Mc>", "")
                    strPartNameTMP = strPartNameTMP.Replace("<Md>", "")
                End If
                ' Modes 0 and 2 regenerate the part number from the template.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 2 Then
                    m_strPartNumber = strDbPartNumber
                    m_strPartNumber = m_strPartNumber.Replace("<C>", m_strCodice)
                    m_strPartNumber = m_strPartNumber.Replace("<M>", m_strMatCode)
                    m_strPartNumber = m_strPartNumber.Replace("<N>", m_strNorma)
                    m_strPartNumber = m_strPartNumber.Replace("<ND>", m_strNormDescr)


                    ' The material file is read only when the template asks for material class or
                    ' description; strMaterialFile is empty, so the path is the data folder plus
                    ' m_strFileMaterial.
                    If m_strPartNumber.Contains("<Mc>") Or m_strPartNumber.Contains("<Md>") Then

                        GetMaterialInfo(strDatSig & strMaterialFile & m_strFileMaterial, m_strMatCode, strMaterialCl, strMaterialDs)
                        m_strPartNumber = m_strPartNumber.Replace("<Mc>", strMaterialCl)
                        m_strPartNumber = m_strPartNumber.Replace("<Md>", strMaterialDs)

                    End If
                    ' Without an "@" the shape name defaults to the generated part number.
                    If Not bRefExist Then
                        strPartNameTMP = m_strPartNumber
                    End If

                    'Numbering insertion thru prefix
                    If m_bUsePNPrefix Then
                        m_strPartNumber = m_strPNPrefix & m_strPartNumber
                    End If

                End If
                ' Modes 0 and 3 regenerate the description.
                If m_iAutoPartNumber = 0 Or m_iAutoPartNumber = 3 Then
                    strDbDescription = strDbDescription.Trim.Replace(vbTab, "")

                    m_strDescription = strDbDescription
                    m_strDescription = m_strDescription.Replace("<C>", m_strCodice)
                    m_strDescription = m_strDescription.Replace("<M>", m_strMatCode)
                    m_strDescription = m_strDescription.Replace("<N>", m_strNorma)
                    m_strDescription = m_strDescription.Replace("<ND>", m_strNormDescr)

                    If m_strDescription.Contains("<Mc>") Or m_strDescription.Contains("<Md>") Then


                        ' Reuses the material values already read for the part number, so the
                        ' material file is read at most once per call.
                        If strMaterialCl = "" And strMaterialDs = "" Then
                            GetMaterialInfo(strDatSig & strMaterialFile & m_strFileMaterial, m_strMatCode, strMaterialCl, strMaterialDs)
                        End If
                        m_strDescription = m_strDescription.Replace("<Mc>", strMaterialCl)
                        m_strDescription = m_strDescription.Replace("<Md>", strMaterialDs)

                    End If

                End If
            End If
        Else

        End If

        ' When set, the description wins over both the "@" name and the part-number name.
        If m_bSetPartNameUsingDescr Then
            strPartNameTMP = m_strDescription
        End If
        'se è esistito il testo ITS prevale questo testo con l'ultimo aggiornamento dello standard declassati
        If Not strPartNameTMP = "" Then
            m_objShapeMain.name = strPartNameTMP

            'Cicla tra tutti i link dell'oggetto e assegna il nome
            c = m_objShapeMain.Links

            If Not c Is Nothing Then

                iCount = c.Count
                ' Link collections are 1-based; every link gets the same name as the shape.
                For i = 1 To iCount
                    c.Item(i).Name = strPartNameTMP
                Next
            End If
        End If

        'Map the shape to a variable IZElement
        cIZElement = XformShapeToIZElement(m_objShapeMain)
        ' Cached in the field so later callers can reach the element through IZElementPart.
        m_cIZElement = cIZElement

        ' Assemblies and parts expose the BOM fields through different interfaces, so the element
        ' is cast to the matching one.
        If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

            objWP = cIZElement
            objWP.BOMDescription = m_strDescription
            objWP.BOMPartNumber = m_strPartNumber
            objWP.IncludedInBOM = m_bAddToBOM

        Else

            objPart = cIZElement
            objPart.BOMDescription = m_strDescription
            objPart.BOMPartNumber = m_strPartNumber
            objPart.IncludedInBOM = m_bAddToBOM

        End If

        'Custom Data

        If m_tDCustoms Is Nothing Then
            ' Default capacity of 26 slots (0 to 25) when no array came from GetBOMInformation or
            ' a caller.
            ReDim m_tDCustoms(25)
        End If

        objCustProp = cIZElement.CustomPropMgr(True)

        ' Count is read once at loop start and the first entry is removed that many times, which
        ' empties the manager.
        For iTCSC = 1 To objCustProp.Count
            objCustProp.RemoveAt(1)
        Next

        ' Measure and standard are always the first two properties, and they are mirrored into
        ' slots 0 and 1 so the loop below can skip them by title.
        objCustProp.AddCustomProp(My.Resources.CUSTOM_MEASURE, m_strCodice, True)
        objCustProp.AddCustomProp(My.Resources.CUSTOM_NORME, m_strNorma, True)

        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_MEASURE
        m_tDCustoms(0).strValue = m_strCodice

        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_NORME
        m_tDCustoms(1).strValue = m_strNorma

        ' GetCustomDefined fills the array with the library's property titles and values for this
        ' bearing type; placeholders are then replaced from slot 2 on, leaving the two fixed
        ' entries untouched.
        If GetCustomDefined(strDatSig, strINIFile, m_iBearingType, m_tDCustoms, 2) Then

            For iTCSCC = 2 To m_tDCustoms.Length - 1
                If Not m_tDCustoms(iTCSCC).strValue = "" Then
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<C>", m_strCodice)
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<M>", m_strMatCode)
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<N>", m_strNorma)
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<ND>", m_strNormDescr)
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<X>", m_strPNData)
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<Mc>", "")
                    m_tDCustoms(iTCSCC).strValue = m_tDCustoms(iTCSCC).strValue.Replace("<Md>", "")
                End If
            Next

        End If

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For iIDX = 0 To m_tDCustoms.Length - 1
                    ' Measure, standard and length titles are skipped so the two fixed properties
                    ' are not added twice; entries with an empty title or value are also skipped.
                    If Not m_tDCustoms(iIDX).strTitle = My.Resources.CUSTOM_MEASURE And Not m_tDCustoms(iIDX).strTitle = My.Resources.CUSTOM_NORME And Not m_tDCustoms(iIDX).strTitle = My.Resources.CUSTOM_LENGTH Then
                        If Not m_tDCustoms(iIDX).strTitle = "" And Not m_tDCustoms(iIDX).strValue = "" Then
                            objCustProp.AddCustomProp(m_tDCustoms(iIDX).strTitle, m_tDCustoms(iIDX).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        ' Saved after the BOM data so the stored block matches the final part number settings.
        SetData(m_objShapeMain)
        'Imposta il nuovo stato nella sagoma di rivestimento
        m_objShapeMain.AuthoredState = m_bAuthoredState

        ' Density is set only on parts; for a part the cast or assignment runs in a Try, so
        ' failure leaves the density unchanged and does not stop the call.
        If Not m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Try
                objProps = cIZElement
                objProps.MassDensity = 780.0
            Catch ex As Exception

            End Try
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads bore, outside diameter and thickness from row columns 1 to 3 (in m_iUnit) into
    ''' millimetre fields. When bUpdateGeometry is True it also builds the full dimension set,
    ''' converts it to scene units and calls the creator for the bearing type, passing the detail
    ''' flag, shape type and the numeric value of column 8. Val yields 0 for non-numeric text, which
    ''' makes GetBearingDimensions fall back to the table.
    ''' </summary>
    Private Sub CreateComponent(ByVal strValues() As String, ByVal bUpdateGeometry As Boolean)

        Dim cBearingStandard As ICAOStandard.BearingStandards
        Dim cUnitUtils As ICAOCommon.UnitUtils
        Dim dblDimensions() As Double = Nothing
        Dim dblConvDimensions() As Double = Nothing

        cBearingStandard = New ICAOStandard.BearingStandards
        ' The standard object must know it is handling thrust bearings before its dimension table
        ' is loaded.
        cBearingStandard.TypeOfBearing = BearingStandards.BearingTypes.THRUSTBEARINGS

        cUnitUtils = New ICAOCommon.UnitUtils

        Select Case m_iBearingType

            'Type TA
            Case ThrustBearingsType.TA

                'extract the value
                m_dblBoreDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                ' Conversion uses the current shape's page, so m_objShapeMain must already be set.
                m_dblOutsideDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICUnit.UNIT_MILLIMETERS)

                ' False is used by LoadData to refresh the fields without touching the scene.
                If bUpdateGeometry Then
                    'Get the dimensions
                    cBearingStandard.Bearing = BearingStandards.MeasurementsTriBall.TA
                    ' Builds a 1-based array; index 0 is not used by the creators.
                    GetBearingDimensions(dblDimensions, cBearingStandard)

                    'Convert the dimensions
                    ConverArrayFromMMToScene(m_objShapeMain.page, dblDimensions, dblConvDimensions)

                    'Create the row
                    CreateTA(m_objShapeMain, dblConvDimensions(1), dblConvDimensions(2), dblConvDimensions(3), dblConvDimensions(4), dblConvDimensions(5), dblConvDimensions(6), dblConvDimensions(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            ' TDA uses one more dimension than TA: two strip radii plus the inner hole diameter,
            ' so eight converted values are passed.
            Case ThrustBearingsType.TDA

                'extract the value
                m_dblBoreDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    'Get the dimensions
                    cBearingStandard.Bearing = BearingStandards.MeasurementsTriBall.TDA
                    GetBearingDimensions(dblDimensions, cBearingStandard)

                    'Convert the dimensions
                    ConverArrayFromMMToScene(m_objShapeMain.page, dblDimensions, dblConvDimensions)

                    'Crea il cuscinetto
                    CreateTDA(m_objShapeMain, dblConvDimensions(1), dblConvDimensions(2), dblConvDimensions(3), dblConvDimensions(4), dblConvDimensions(5), dblConvDimensions(6), dblConvDimensions(7), dblConvDimensions(8), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            ' TP passes seven values: the three main sizes, round diameter, second strip radius,
            ' fillet radius and hole count.
            Case ThrustBearingsType.TP

                'extract the value
                m_dblBoreDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    'Get the dimensions
                    cBearingStandard.Bearing = BearingStandards.MeasurementsTriBall.TP
                    GetBearingDimensions(dblDimensions, cBearingStandard)

                    'Convert the dimensions
                    ConverArrayFromMMToScene(m_objShapeMain.page, dblDimensions, dblConvDimensions)

                    'Crea il cuscinetto
                    CreateTP(m_objShapeMain, dblConvDimensions(1), dblConvDimensions(2), dblConvDimensions(3), dblConvDimensions(4), dblConvDimensions(5), dblConvDimensions(6), dblConvDimensions(7), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

            ' TS uses the longest array, ten values, including bearing house and fillet count.
            Case ThrustBearingsType.TS

                'extract the value
                m_dblBoreDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(1)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblOutsideDiameter = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(2)), m_iUnit, ICUnit.UNIT_MILLIMETERS)
                m_dblThickness = cUnitUtils.ConvertUnits(m_objShapeMain.page, Val(strValues(3)), m_iUnit, ICUnit.UNIT_MILLIMETERS)

                If bUpdateGeometry Then
                    'Get the dimensions
                    cBearingStandard.Bearing = BearingStandards.MeasurementsTriBall.TS
                    GetBearingDimensions(dblDimensions, cBearingStandard)

                    'Convert the dimensions
                    ConverArrayFromMMToScene(m_objShapeMain.page, dblDimensions, dblConvDimensions)

                    'Create the row
                    BearingsThrust.CreateTS(m_objShapeMain, dblConvDimensions(1), dblConvDimensions(2), dblConvDimensions(3), dblConvDimensions(4), dblConvDimensions(5), dblConvDimensions(6), dblConvDimensions(7), dblConvDimensions(8), dblConvDimensions(9), dblConvDimensions(10), m_bIsFullDetailed, m_iShapeType, Val(strValues(8)))
                End If

        End Select

    End Sub

    'Get the dimensions of the thrust bearing
    Private Sub GetBearingDimensions(ByRef dblDimensions() As Double, ByVal cBearingStandard As ICAOStandard.BearingStandards)

        ' The table must be loaded before any GetDimension call.
        cBearingStandard.SetDimensionsTable()

        'Internalbore 
        If m_iBearingType = ThrustBearingsType.TA Or m_iBearingType = ThrustBearingsType.TDA Or m_iBearingType = ThrustBearingsType.TP Or m_iBearingType = ThrustBearingsType.TS Then

            ' Indexes 1 to 3 are bore, outside diameter and thickness; index 0 stays 0. Any
            ' bearing type outside the four known ones leaves the array unset.
            ReDim dblDimensions(4)
            cBearingStandard.BoreDiameter = m_dblBoreDiameter
            dblDimensions(1) = m_dblBoreDiameter

            ' A positive outside diameter from the row is used directly; otherwise both outside
            ' diameter and thickness come from the table for the given bore.
            If m_dblOutsideDiameter > 0 Then
                cBearingStandard.OutsideDiameter = m_dblOutsideDiameter
                dblDimensions(2) = m_dblOutsideDiameter

                ' A zero thickness in the row is replaced by the table value for the given bore
                ' and outside diameter. For example bore 10, outside 24, thickness 9 are all kept
                ' as given.
                If m_dblThickness > 0 Then
                    cBearingStandard.Thickness = m_dblThickness
                    dblDimensions(3) = m_dblThickness
                Else
                    cBearingStandard.Thickness = 0
                    dblDimensions(3) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Thickness)
                End If
            Else
                cBearingStandard.OutsideDiameter = 0
                dblDimensions(2) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.OutsideDiameter)
                dblDimensions(3) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.Thickness)
            End If

        End If

        If m_iBearingType = ThrustBearingsType.TA Then

            ' ReDim Preserve keeps indexes 1 to 3; TA fills 4 to 7, so index 8 stays 0.
            ReDim Preserve dblDimensions(8)

            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.CIRCLERADIUS)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS)

            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLES)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLEDIAMETER)

        End If

        If m_iBearingType = ThrustBearingsType.TDA Then

            ' TDA fills 4 to 8 with strip radii, hole count, inner hole diameter and hole
            ' diameter.
            ReDim Preserve dblDimensions(9)

            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS2)

            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLES)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.INNERDIAMHOLE)
            dblDimensions(8) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLEDIAMETER)

        End If

        If m_iBearingType = ThrustBearingsType.TP Then

            ' TP fills 4 to 7; index 8 stays 0.
            ReDim Preserve dblDimensions(8)

            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.ROUNDDIAMETER)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS2)

            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.FILLETRADIUS)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLES)

        End If

        If m_iBearingType = ThrustBearingsType.TS Then

            ' TS fills 4 to 10; index 11 stays 0.
            ReDim Preserve dblDimensions(11)

            dblDimensions(4) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS)
            dblDimensions(5) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.CIRCLERADIUS)

            dblDimensions(6) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS3)
            dblDimensions(7) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.STRIPCIRCLERADIUS4)
            dblDimensions(8) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.BEARINGHOUSE)

            dblDimensions(9) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.HOLES)
            dblDimensions(10) = cBearingStandard.GetDimension(BearingStandards.BearingDimensions.NUMBEROFFILLETS)

        End If


    End Sub

    ''' <summary>
    ''' Finds the stored row again and refreshes the millimetre dimension fields and object letter
    ''' without redrawing, so the dialog opened by DblClick starts from current values.
    ''' </summary>
    Private Function LoadData() As Boolean

        Dim strValues() As String = Nothing
        Dim strColonneINI As String
        Dim strBearingData As String

        strColonneINI = ""
        strBearingData = ""

        strColonneINI = GetLibraryDataFolder(m_iIDNorma)
        strBearingData = GetLibraryCompFolder(0)

        ' When the row is no longer found, the fields keep the values read by GetData.
        If GetComponentData(strColonneINI & strBearingData & m_strDataFile, m_strCodice, m_iUnit, strValues) = True Then

            'Object letter
            m_strPNData = strValues(UBound(strValues)).Trim

            'Ricrea el profile
            CreateComponent(strValues, False)

        End If

    End Function

#End Region

    'Get the InformationBOM
    Private Function GetBOMInformation() As Boolean
        ' Reloads the BOM fields and custom properties from the element of m_objShapeMain into
        ' this object's fields. Any exception, such as a property whose value is Nothing, returns
        ' False, and the fields read before the failure keep their new values.
        Dim cIZElement As interop.ICApiIronCAD.IZElement
        Dim objCustProp As interop.ICApiIronCAD.IZCustomPropMgr
        Dim objIZEadd As interop.ICApiIronCAD.IZAssembly
        Dim objIZEadd2 As interop.ICApiIronCAD.IZPart
        Dim strPropName As String
        Dim objPropValue As Object

        Dim iTCSC As Integer

        Try

            cIZElement = XformShapeToIZElement(m_objShapeMain)

            'Map the shape to a variable IZElement
            m_cIZElement = cIZElement

            ' The BOM fields sit on different interfaces for assemblies and parts.
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then

                objIZEadd = m_cIZElement

                m_strDescription = objIZEadd.BOMDescription
                m_strPartNumber = objIZEadd.BOMPartNumber
                m_bAddToBOM = objIZEadd.IncludedInBOM


            Else

                objIZEadd2 = m_cIZElement

                m_strDescription = objIZEadd2.BOMDescription
                m_strPartNumber = objIZEadd2.BOMPartNumber
                m_bAddToBOM = objIZEadd2.IncludedInBOM


            End If

            objCustProp = cIZElement.CustomPropMgr(True)

            'Custom Data

            ReDim m_tDCustoms(25)
            ' The array grows beyond 26 slots when the element has more than 25 properties, with
            ' five spare slots.
            If objCustProp.Count > 25 Then ReDim m_tDCustoms(objCustProp.Count + 5)

            ' Properties are read by 0-based index into slots of the same number, replacing any
            ' earlier array content.
            For iTCSC = 0 To objCustProp.Count - 1

                strPropName = ""
                objPropValue = Nothing
                objCustProp.GetAt(iTCSC, strPropName, objPropValue)

                m_tDCustoms(iTCSC).strTitle = strPropName
                m_tDCustoms(iTCSC).strValue = objPropValue.ToString

            Next

            Return True

        Catch ex As Exception

        End Try

        Return False
    End Function

    'Save the characteristics of the bearing
    Private Sub SetData(ByVal objShape As Object)

        ' Writes the bearing state into the shape's first variable component, adding one if none
        ' exists. Name slot 1 and number slot 0 (version 2) are what GetData checks, so changing
        ' them breaks reopening of existing shapes.
        Dim objComp As Object

        'Create an instance of the plugin in the compute
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            ' A new variable component is created only for a shape that has none; otherwise the
            ' first one is overwritten.
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        'Costruisci la variabile behavior
        objComp.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "IPThrustBearing"
        'Design code
        objComp.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strDesCode

        ' GetData accepts only version 2.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2        'Code Version

        objComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value = m_iBearingType    'Bearing type
        ' Stored as Double because number variables take numeric values; GetData turns it back
        ' into a Long.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        objComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        'idnormativa 
        objComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iIDNorma

        'Variables data
        objComp.Variable(EyeVariableComponentVariables.triName, 7).value = m_dblBoreDiameter.ToString.Replace(",", ".")
        objComp.Variable(EyeVariableComponentVariables.triName, 8).value = m_dblOutsideDiameter.ToString.Replace(",", ".")
        ' CInt(True) is -1 in Visual Basic; GetData assigns it back to a Boolean, where any
        ' nonzero value is True.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value = CInt(m_bIsFullDetailed)

        objComp.Variable(EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objComp.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objComp.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objComp.Variable(EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objComp.Variable(EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial
        objComp.Variable(EyeVariableComponentVariables.triName, 18).Value = m_strNormDescr

        'Prefix numbering
        objComp.Variable(EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objComp.Variable(EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix

        ' Saving the unit lets the row be looked up again in the same unit.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 50).Value = m_iUnit

    End Sub

    'Read the characteristics of the bearing
    Private Function GetData(ByVal objShape As Object) As Boolean


        ' Returns True only after loading every field from a block written by SetData with the
        ' matching class name and version 2; otherwise it returns the default False and the fields
        ' are unchanged.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' Both checks must pass, so blocks of other components or versions are ignored.
            If objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "IPThrustBearing" And objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2 Then

                'Design code
                m_strDesCode = objComp.Variable(EyeVariableComponentVariables.triName, 2).Value
                m_iBearingType = objComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value
                ' The stored Double comes back as a Long, restoring the ID saved by SetData.
                m_lngCompID = objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value


                m_iIDNorma = objComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value

                m_iAutoPartNumber = objComp.Variable(EyeVariableComponentVariables.triNumber, 4).Value

                ' Val parses the dot-separated text written by SetData.
                m_dblBoreDiameter = Val(objComp.Variable(EyeVariableComponentVariables.triName, 7).value)
                m_dblOutsideDiameter = Val(objComp.Variable(EyeVariableComponentVariables.triName, 8).value)
                m_bIsFullDetailed = objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value

                m_strNorma = objComp.Variable(EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objComp.Variable(EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = objComp.Variable(EyeVariableComponentVariables.triName, 15).Value
                m_strMatCode = objComp.Variable(EyeVariableComponentVariables.triName, 16).Value
                m_strFileMaterial = objComp.Variable(EyeVariableComponentVariables.triName, 17).Value
                m_strNormDescr = objComp.Variable(EyeVariableComponentVariables.triName, 18).Value

                m_bUsePNPrefix = objComp.Variable(EyeVariableComponentVariables.triNumber, 47).Value
                m_strPNPrefix = objComp.Variable(EyeVariableComponentVariables.triName, 47).Value

                m_iUnit = objComp.Variable(EyeVariableComponentVariables.triNumber, 50).Value

                ' A missing or undefined unit falls back to millimetres so the row lookup has a
                ' usable unit.
                If m_iUnit = ICUnit.UNIT_UNDEFINED Then m_iUnit = ICUnit.UNIT_MILLIMETERS

                m_bAuthoredState = objShape.AuthoredState

                ' The shape type comes from the real shape, not from stored data: compound means
                ' part (0), anything else assembly (1).
                If objShape.type = EyeShapeTypes.triCompoundShape Then m_iShapeType = 0 Else m_iShapeType = 1

                Return True

            End If

        End If

    End Function

    ''' <summary>
    ''' Reads the element's custom properties into a new array of Count + 1 slots, calling GetAt
    ''' with indexes 1 to Count and storing each pair at the same index, so slot 0 stays empty.
    ''' </summary>
    Private Function GetCustomData(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Boolean
        Dim strPropName As String
        Dim objPropValue As Object
        Dim iTCSC As Integer
        Dim objCustProp As interop.ICApiIronCAD.IZCustomPropMgr

        objCustProp = cIZElem.CustomPropMgr(True)

        'Custom Data
        ReDim m_tDCustoms(objCustProp.Count)

        For iTCSC = 1 To objCustProp.Count

            strPropName = ""
            objPropValue = Nothing
            objCustProp.GetAt(iTCSC, strPropName, objPropValue)

            m_tDCustoms(iTCSC).strTitle = strPropName
            ' CStr converts the property value to text; a value of Nothing gives an empty string.
            m_tDCustoms(iTCSC).strValue = CStr(objPropValue)

        Next iTCSC

    End Function

End Class
