' CAD host stand-in: the typed host API members the add-ins call that the project's own partial copies
' (010_NorveNix/src/interop/ICApiIronCAD, linked into this assembly) do not declare.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    Public Enum eZElementType
        Z_ELEMENT_UNKNOWN = 0
        Z_ELEMENT_ASSEMBLY = 2
        Z_ELEMENT_PART = 1
        Z_ELEMENT_SHEETMETAL_PART = 20
        Z_ELEMENT_PROFILE_PART = 4
        Z_ELEMENT_FACET_PART = 25
        Z_ELEMENT_WIRE = 18
        Z_ELEMENT_FEATURE_COMPOUND = 7
    End Enum
    Public Enum eZDocType
        Z_SCENE = 0
        Z_DRAWING = 1
    End Enum
    Public Enum eZAppType
        Z_IRONCAD = 0
        Z_INOVATE = 1
    End Enum
    Public Enum eZProductType
        Z_PT_IRONCAD = 0
        Z_PT_INOVATE = 1
    End Enum
    Public Enum eZEnvType
        Z_ENV_NONE = 0
        Z_ENV_SCENE = 1
        Z_ENV_DRAWING = 2
    End Enum
    Public Enum eZRibbonBarType
        Z_RIBBONBAR = 0
    End Enum
    Public Enum ezControlType
        Z_CONTROL_BUTTON = 0
    End Enum
    Public Enum eZParamType
        Z_PARAMETER_TYPE_LENGTH = 0
        Z_PARAMETER_TYPE_ANGLE = 1
        Z_PARAMETER_TYPE_SCALAR = 2
    End Enum
    Public Enum eZSubSelectionType
        Z_SUBSELECTION_NONE = 0
    End Enum
    Public Enum eZElementState
        Z_HIDDEN = 1
        Z_SUPPRESSED = 2
    End Enum
    Public Enum eZDirtyFlag
        Z_DIRTY_GEOMETRY = 1
        Z_DIRTY_GRAPHICS = 2
    End Enum
    Public Enum eZConnectorType
        Z_CONNECTOR_AXES = 0
    End Enum
    Public Enum eZEntityType
        Z_ENTITY_FACE = 1
        Z_ENTITY_EDGE = 2
        Z_ENTITY_VERTEX = 3
    End Enum
    Public Enum eZSurfaceType
        Z_SURFACE_PLANE = 1
        Z_SURFACE_CYLINDER = 2
        Z_SURFACE_SPHERE = 4
    End Enum
    Public Enum eZLengthUnit
        eZLengthUnit_mm = 0
        eZLengthUnit_cm = 1
        eZLengthUnit_m = 2
        eZLengthUnit_inc = 3
        eZLengthUnit_ft = 4
        eZLengthUnit_yd = 5
        eZLengthUnit_Millimeters = 0
        eZLengthUnit_Centimeters = 1
        eZLengthUnit_Meters = 2
        eZLengthUnit_Inches = 3
        eZLengthUnit_Feet = 4
        eZLengthUnit_Yards = 5
    End Enum
    Public Enum eZMassUnit
        eZMassUnit_g = 0
        eZMassUnit_kg = 1
        eZMassUnit_lb = 2
        eZMassUnit_oz = 3
    End Enum
    Public Enum eZAngleUnit
        eZAngleUnit_deg = 0
        eZAngleUnit_rad = 1
    End Enum
    Public Enum eZImageFormat
        Z_IMAGE_BMP = 0
        Z_IMAGE_JPG = 1
    End Enum
    Public Enum eZModelType
        Z_MODEL_STEREOLITHOGRAPHY = 1
        Z_MODEL_VRML = 2
        Z_MODEL_WAVEFRONG_OBJ = 3
        Z_MODEL_CATPRODUCT = 4
        Z_MODEL_3DPDF = 5
        Z_MODEL_ACIS = 6
        Z_MODEL_PARASOLID = 7
        Z_MODEL_STEP = 8
        Z_MODEL_IGES = 9
    End Enum
    Public Enum eZEndOfLineType
        Z_PC = 0
        Z_UNIX = 1
        Z_MAC = 2
    End Enum
    Public Enum eZIgesOutputFormat
        Z_IGES_SOLID = 0
        Z_IGES_TRIMMED_SURFACE = 1
        Z_IGES_CURVE = 2
    End Enum
    Public Enum eZIgesCustomizationFavor
        Z_IGES_DEFAULT = 0
    End Enum
    Public Enum eZSTEPExportUnit
        Z_STEP_MM = 0
    End Enum
    Public Enum eZTextureConvertType
        Z_TEXTURE_NONE = 0
    End Enum
    Public Enum eZVRMImageExportType
        Z_VRML_IMAGE_NONE = 0
    End Enum
    Public Enum eZLightType
        Z_POINT_LIGHT = 0
        Z_SPOT_LIGHT = 1
        Z_AREA_LIGHT = 2
    End Enum
    Public Enum eZPrintRange
        Z_PRINT_RANGE_ALL = 0
    End Enum
    Public Enum eZProjectionType
        Z_PROJECT_NORM = 0
    End Enum
    Public Enum eZExportDrawingType
        Z_TD_EXPORT_JPG = 0
    End Enum
    Public Enum eZTDExportColorDepth
        Z_COLOR_DEPTH_24BIT = 24
    End Enum
    Public Enum eZTDExportCurveRepresentation
        Z_EXPORT_TRUE_CURVES = 0
    End Enum
    Public Enum eZTDExportJPGQuality
        Z_JPG_QUALITY_HIGHEST = 0
    End Enum
    Public Enum eZAxis
        Z_AXIS_X = 0
        Z_AXIS_Y = 1
        Z_AXIS_Z = 2
    End Enum

    ' ---- members the 010 copies lack, added to the same interfaces ----
    Partial Public Interface IZBaseApp
        ReadOnly Property EnvironmentMgr() As ZEnvironmentMgr
        ReadOnly Property CatalogMgr() As IZCatalogMgr
        ReadOnly Property Item(ByVal bstrFileName As String) As stdole.IPictureDisp
        ReadOnly Property ProductType() As eZProductType
        ReadOnly Property [Type]() As eZAppType
        Function OpenFile2(ByVal bstrFileName As String, ByVal vbA As Boolean, ByVal vbB As Boolean, ByVal vbAsReadOnly As Boolean) As IZDoc
        Sub [Exit]()
    End Interface

    Partial Public Interface IZElement
        Function GetParent() As IZElement
        Function GetChildrenCount() As Integer
        Function GetChildren() As Object
        Function GetOwnerPart() As IZElement
        Function GetStateStatus(ByVal eState As eZElementState) As Boolean
        Sub SetSuppressState(ByVal vbSuppress As Boolean)
        Sub SetDirtyFlag(ByVal eFlag As eZDirtyFlag)
        Sub Remove()
        Sub RemoveEx(ByVal vbFlag As Boolean)
    End Interface

    Partial Public Interface IZDoc
        ReadOnly Property [Type]() As eZDocType
        Sub Close()
        Sub Save()
        Sub SaveAs(ByVal bstrFileName As String)
        ReadOnly Property PrintControl() As IZPrintControl
    End Interface

    Partial Public Interface IZCustomPropMgr
        Sub RemoveAt(ByVal lIndex As Integer)
    End Interface

    Partial Public Interface IZPart
        Function GetBody(Optional ByVal vbFlag As Boolean = True) As IZBody
        Property IsHidden() As Boolean
        Function GetExternallyLinkedInfo(ByVal vbFlag As Boolean) As String
        Sub Export(ByVal bstrFileName As String, ByVal eType As Object)
        Sub CheckInterference(ByVal piElement As IZElement, ByRef pvbInterfere As Boolean, ByRef pArray As Object)
        Property FacetSurfaceSmoothness() As Integer
        ReadOnly Property SurfaceFinish() As IZSurfaceFinish
    End Interface

    Partial Public Interface IZPartProperty
    End Interface

    Partial Public Interface IZDrawingDoc
        Function GetTDSheets() As Object
        Function GetLinkedScenes() As Object
        Function GetLinkedScenesCount() As Integer
        ReadOnly Property ActiveSheet() As IZTDSheet
        ReadOnly Property TDExportControl() As IZTDExportControl
    End Interface

    Partial Public Interface IZExtensibility
        Function GetExtensionObject(ByVal bstrCLSID As String, ByVal vbSharedBetweenLinks As Boolean) As Object
    End Interface

    Partial Public Interface IZMathUtility
        Function CreateMathMatrix(ByVal varData As Object) As ZMathMatrix
        Function CreateTranslationMathMatrix(ByVal piVector As IZMathVector) As ZMathMatrix
        Function CreateRotationMathMatrixAboutAxis(ByVal dAngle As Double, ByVal piPoint As IZMathPoint, ByVal piAxis As IZMathVector) As ZMathMatrix
        Function CreateMathMatrixTransformPointVectorTo(ByVal piFromPt As IZMathPoint, ByVal piFromVec As IZMathVector, ByVal piToPt As IZMathPoint, ByVal piToVec As IZMathVector) As ZMathMatrix
        Function CreateMathMatrixTransformXYZToUVWSystem(ByVal piOrigin As IZMathPoint, ByVal piX As IZMathVector, ByVal piZ As IZMathVector, ByVal piOrigin2 As IZMathPoint, ByVal piX2 As IZMathVector, ByVal piZ2 As IZMathVector) As ZMathMatrix
    End Interface

    Partial Public Interface IZSceneDoc
        ReadOnly Property SelectionMgr() As ZSelectionMgr
        ReadOnly Property CameraMgr() As IZCameraMgr
        ReadOnly Property ConfigurationMgr() As IZConfigurationMgr
        ReadOnly Property LightMgr() As IZLightMgr
        ReadOnly Property WindowMgr() As IZWindowMgr
        Function CreateAssembly() As IZAssembly
        Function GetTopElement() As IZElement
        Function GetFirstChild() As IZElement
        Function GetNextChild() As IZElement
        Function ImportModel(ByVal bstrFileName As String, ByVal vbLinked As Boolean) As IZElement
        Sub ExportImage2(ByVal bstrFileName As String, ByVal eFormat As eZImageFormat, ByVal lWidth As Integer, ByVal lHeight As Integer, ByVal vbFlag As Boolean, ByVal varExtra As Object)
        Sub ExportImageEx(ByVal bstrFileName As String, ByVal eFormat As eZImageFormat, ByVal lWidth As Integer, ByVal lHeight As Integer, ByVal vbFlag As Boolean, ByVal varExtra As Object)
        Function GetDirectLinksInfo() As Object
        Sub Redraw()
        Sub Update()
    End Interface

    Public Interface IZSceneDocUtility
        Function GetElementById(ByVal lId As Integer) As IZElement
        Function RayTest(ByVal piContext As ZRayTestContext) As IZArray
    End Interface

    Public Interface IZSceneDocProperty
        ReadOnly Property LengthUnit() As eZLengthUnit
        ReadOnly Property MassUnit() As eZMassUnit
        ReadOnly Property AngleUnit() As eZAngleUnit
    End Interface

    Public Interface IZSelectionMgr
        Function CreateInteractor() As CZInteractor
        Sub AddElementToSelection(ByVal piElement As IZElement, ByVal vbAdd As Boolean)
        Sub RemoveAllFromSelection()
        Function GetSelectedElements() As Object
        Function GetSelectedElementsZArray() As ZArray
        ReadOnly Property SelectionsAvailable() As Boolean
        Sub UnhideAllElements()
        Sub SelectAllTopLevelElements()
        Sub RemoveElementFromSelection(ByVal piElement As IZElement)
        Sub HideSelectedElements()
    End Interface
    Public Interface ZSelectionMgr
        Inherits IZSelectionMgr
    End Interface
    Public Interface CZInteractor
        Inherits IZInteractor
    End Interface

    Public Interface IZArray
        Sub Count(ByRef plCount As Integer)
        Sub [Get](ByVal lIndex As Integer, ByRef ppiObject As Object)
    End Interface
    Public Interface ZArray
        Inherits IZArray
    End Interface

    Public Interface IZAssembly
        Function AddChild(ByVal piElement As IZElement) As IZElement
        Function AddChildFromExternalFile(ByVal bstrFileName As String, ByVal vbAsLinked As Boolean) As IZElement
        Property BOMPartNumber() As String
        Property BOMDescription() As String
        Property IncludedInBOM() As Boolean
        Property IsHidden() As Boolean
        Sub Disassemble()
        Sub Export(ByVal bstrFileName As String, ByVal eType As Object)
        Function GetExternallyLinkedInfo(ByVal vbFlag As Boolean) As String
        Sub RegenerateParts(ByVal vbFlag As Boolean)
        Sub SaveAs(ByVal bstrFileName As String, ByVal vbLinkToScene As Boolean)
        Sub SetExpansionStateInBOM(ByVal vbExpand As Boolean, ByVal vbFlag As Boolean)
        Sub Update()
    End Interface
    Public Interface IZAssemblyProperty
        Sub GetMassProperties(ByVal dDensity As Double, ByVal vbLocal As Boolean, ByVal dAccuracy As Double, ByRef pdVolume As Double, ByRef pdArea As Double, ByRef pdMass As Double, ByRef pvarCenter As Object)
    End Interface
    Public Interface IZSheetMetalPart
        ReadOnly Property IsFolded() As Boolean
    End Interface
    Public Interface IZWire
        Function GetBody(ByVal vbFlag As Boolean) As IZBody
        Sub GetLength(ByRef pdLength As Double)
    End Interface

    Public Interface IZSceneElement
        ReadOnly Property ParameterMgr() As IZParameterMgr
        Function GetTransformToGlobal() As ZMathMatrix
        Function GetTransformToParent() As ZMathMatrix
        Function GetPositionTransform() As ZMathMatrix
        Sub SetTransformToParent(ByVal piMatrix As IZMathMatrix)
        Sub SetPositionTransform(ByVal piMatrix As IZMathMatrix)
        Sub SetAnchorTransform(ByVal piMatrix As IZMathMatrix)
        Function CreateCopies(ByVal lNumber As Integer, ByVal piMatrix As IZMathMatrix) As Object
        Function CreateLinks(ByVal lNumber As Integer, ByVal piMatrix As IZMathMatrix) As Object
        Function GetInternallyLinkedElements() As Object
        Sub Unlink()
    End Interface

    Public Interface IZAttributeMgr
        Function CreateAttributeSet(ByVal bstrName As String) As IZAttributeSet
        Function GetAttributeSet(ByVal bstrName As String) As IZAttributeSet
        Sub RemoveAttributeSet(ByVal bstrName As String)
    End Interface
    Public Interface ZAttributeMgr
        Inherits IZAttributeMgr
    End Interface
    Public Interface IZAttribute
        ReadOnly Property AttributeName() As String
        Property AttributeValue() As Object
        ReadOnly Property AttributeSet() As IZAttributeSet
    End Interface
    Public Interface ZAttribute
        Inherits IZAttribute
    End Interface
    Public Interface ZCustomPropMgr
        Inherits IZCustomPropMgr
    End Interface
    Public Interface ZParameter
        Inherits IZParameter
    End Interface
    Public Interface ZGeneralOptions
        Inherits IZGeneralOptions
    End Interface
    Public Interface IZFrame
        ReadOnly Property HWND() As Integer
        Sub GetWindowRect(ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer)
        ReadOnly Property Title() As String
    End Interface
    Public Interface ZFrame
        Inherits IZFrame
        Property Visible() As Boolean
    End Interface
    Public Interface ZMenu
    End Interface
    Public Interface IZConfiguration
        ReadOnly Property Id() As Integer
        Sub Activate(ByVal vbFlag As Boolean)
    End Interface
    Public Interface ZConfiguration
        Inherits IZConfiguration
    End Interface
    Partial Public Interface IZConfigurationMgr
        ReadOnly Property DefaultConfiguration() As ZConfiguration
        Function CreateConfiguration(ByVal bstrName As String, ByVal vbA As Boolean, ByVal vbB As Boolean, ByVal vbC As Boolean) As ZConfiguration
        Function GetConfigurationByName(ByVal bstrName As String) As ZConfiguration
        Sub Remove(ByVal lId As Integer)
    End Interface

    Public Interface IZConnectorMgr
        Function GetConnectorsCount() As Integer
        Function GetConnectorIdByIndex(ByVal lIndex As Integer) As Integer
        Function GetConnectorName(ByVal lId As Integer) As String
        Function GetConnectorNameByIndex(ByVal lIndex As Integer) As String
        Function CreateConnector(ByVal eType As eZConnectorType, ByVal bstrName As String, ByVal piMatrix As IZMathMatrix) As Integer
        Function GetConnectorTransform(ByVal lId As Integer) As ZMathMatrix
        Function GetConnectorTransformByIndex(ByVal lIndex As Integer) As ZMathMatrix
        Sub SetConnectorTransform(ByVal lId As Integer, ByVal piMatrix As IZMathMatrix)
        Sub SetConnectorTransformByIndex(ByVal lIndex As Integer, ByVal piMatrix As IZMathMatrix)
        Function GetConnectorPosition(ByVal lId As Integer) As ZMathPoint
        Sub RemoveConnectorByIndex(ByVal lIndex As Integer)
        Sub AttachToConnector(ByVal lId As Integer, ByVal piElement As IZElement)
    End Interface

    Public Interface IZMathPoint
        Property X() As Double
        Property Y() As Double
        Property Z() As Double
        Sub SetPosition(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        Sub TransformBy(ByVal piMatrix As IZMathMatrix)
    End Interface
    Public Interface ZMathPoint
        Inherits IZMathPoint
    End Interface
    Public Interface IZMathVector
        Property X() As Double
        Property Y() As Double
        Property Z() As Double
        ReadOnly Property Length() As Double
        Function Dot(ByVal piVector As IZMathVector) As Double
        Sub TransformBy(ByVal piMatrix As IZMathMatrix)
    End Interface
    Public Interface ZMathVector
        Inherits IZMathVector
    End Interface
    Public Interface IZMathMatrix
        Property Data() As Object
        ReadOnly Property Mirrored() As Boolean
        Function Copy() As ZMathMatrix
        Sub GetTranslation(ByRef pdX As Double, ByRef pdY As Double, ByRef pdZ As Double)
        Sub Invert()
        Sub MirrorAboutXYPlane()
        Sub MultiplyBy(ByVal piMatrix As IZMathMatrix)
        Function MultiplyByPoint(ByVal piPoint As IZMathPoint) As ZMathPoint
    End Interface
    ''' <summary>
    ''' Because of ComImport and CoClass, New ZMathMatrix() in this stub creates the managed
    ''' IronCADStandIn.MathMatrix in-process, so no COM class is registered or activated. A real
    ''' interop interface tagged with CoClass instead activates the registered COM object behind
    ''' that class.
    ''' </summary>
    <ComImport(), Guid("1B7B9E5A-5C2E-4F33-9C1E-2F7A3A0D0001"), CoClass(GetType(IronCADStandIn.MathMatrix))>
    Public Interface ZMathMatrix
        Inherits IZMathMatrix
    End Interface

    Public Interface IZRayTestEntityResult
    End Interface
    ''' <summary>What a ray test reports (flags, summed into ZRayTestContext.RayTestRequestTypes).</summary>
    Public Enum ZRayTestRequestTypes
        ZRayTestRequest_StopOnFirstFeature = 1
        ZRayTestRequest_IterateOverHits = 2
        ZRayTestRequest_StopOnFirstInstance = 4
    End Enum
    ''' <summary>
    ''' As with ZMathMatrix, New ZRayTestContext() here builds the managed
    ''' IronCADStandIn.RayTestContext in-process, not a COM object activated through the registry.
    ''' </summary>
    <ComImport(), Guid("1B7B9E5A-5C2E-4F33-9C1E-2F7A3A0D0002"), CoClass(GetType(IronCADStandIn.RayTestContext))>
    Public Interface ZRayTestContext
        Property MaxHitNumber() As Integer
        Property RayDirection() As IZMathVector
        Property RayPoint() As IZMathPoint
        Property RayRadius() As Double
        Property RayTestRequestTypes() As Integer
        Property SortResults() As Boolean
    End Interface

    Public Interface IZBody
        Function GetBoundingBox() As Object
        Function GetEdges() As IZArray
        Function GetFaceIds() As Object
        Sub FindClosestToPoint(ByVal piPoint As IZMathPoint, ByRef pdDistance As Double, ByRef ppiPoint As Object, ByRef peType As Object, ByRef plSubId As Integer, ByRef ppiVector As Object)
    End Interface
    Public Interface IZBodyFace
        ReadOnly Property [Type](ByVal lFaceId As Integer) As eZSurfaceType
        Sub GetCylinderData(ByVal lFaceId As Integer, ByRef pvbIsCylinder As Boolean, ByRef ppiCenter As Object, ByRef ppiAxis As Object, ByRef pdRadius As Double)
        Sub GetSphereData(ByVal lFaceId As Integer, ByRef pvbIsSphere As Boolean, ByRef ppiCenter As Object, ByRef pdRadius As Double)
    End Interface
    Public Interface IZBodyEdge
        Sub GetEdgeFaceIds(ByVal lEdgeId As Integer, ByRef pvarFaceIds As Object)
    End Interface
    Public Interface IZEdgeCurve
        Sub Evaluate(ByVal dParam As Double, ByRef ppiPoint As Object, ByRef ppiTangent As Object, ByRef ppiFirstD As Object)
        Sub GetLength(ByVal dStart As Double, ByVal dEnd As Double, ByRef pdLength As Double)
        Sub GetParameterRange(ByRef pdStart As Double, ByRef pdEnd As Double)
    End Interface
    Public Interface IZPartFeatureMgr
        ReadOnly Property GetFeaturesCount() As Integer
        Function GetFeatureAt(ByVal lIndex As Integer) As IZElement
    End Interface
    Public Interface IZFeature
        Sub CopyFeatureTo(ByVal piPart As IZPart)
    End Interface
    Public Interface IZSizeBox
        Sub Reset(ByVal vbFlag As Boolean)
    End Interface

    Public Interface IZSurfaceFinish
        Property Color() As Integer
        ReadOnly Property Reflection() As Object
        Function CreateTexture(ByVal bstrFileName As String) As IZTexture
        Sub RemoveTexture()
    End Interface
    Public Interface ZSurfaceFinish
        Inherits IZSurfaceFinish
    End Interface
    Public Interface IZTexture
        ReadOnly Property Projection() As Object
    End Interface

    Public Interface IZCameraMgr
        ReadOnly Property ActiveCamera() As IZCamera
    End Interface
    Public Interface IZCamera
        Property Perspective() As Boolean
        Property Position() As Object
        Property CenterOfInterest() As Object
        Property Up() As Object
        Property FieldOfView() As Double
    End Interface
    Public Interface IZWindowMgr
        ReadOnly Property ActivePane() As Object
        ReadOnly Property ActiveWindow() As IZWindow
    End Interface
    Public Interface IZWindow
    End Interface
    Public Interface IZLightMgr
        ReadOnly Property Count() As Integer
        Function Add(ByVal eType As eZLightType) As IZLight
        Sub Remove(ByVal lIndex As Integer)
    End Interface
    Public Interface IZLight
        Property Color() As Integer
        Property Intensity() As Double
        Property [On]() As Boolean
        Property ShadowType() As Integer
        Sub SetArea(ByVal a As Double, ByVal b As Double)
        Sub SetAttenuation(ByVal a As Double, ByVal b As Double, ByVal c As Double)
        Sub SetGel(ByVal a As Double, ByVal b As Double, ByVal c As String)
        Sub SetGlow(ByVal vbOn As Boolean, ByVal a As Double, ByVal b As Double, ByVal lColor As Integer)
        Sub SetRaytraceRadius(ByVal a As Double, ByVal b As Double)
        Sub SetShadowBuffer(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double)
        Sub SetSpotlight(ByVal a As Double, ByVal b As Double, ByVal c As Double)
        Sub SetVolumetric(ByVal vbOn As Boolean, ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal lColor As Integer, ByVal e As Double)
    End Interface

    Public Interface IZCatalogMgr
        ReadOnly Property ActiveCatalog() As IZCatalog
    End Interface
    Public Interface IZCatalog
        Function AddEntry(ByVal varShape As Object) As IZCatalogEntry
    End Interface
    Public Interface IZCatalogEntry
        Property Name() As String
    End Interface

    Public Interface IZTDSheet
        ReadOnly Property Label() As String
        ReadOnly Property DefaultCurveType() As Integer
        Property ZeroWidthLines() As Boolean
        ReadOnly Property TDExportControl() As IZTDExportControl
        Function GetTDViews() As Object
    End Interface
    Public Interface IZTDView
        ReadOnly Property Label() As String
        ReadOnly Property Scale() As Double
    End Interface
    Public Interface IZTDLinkedScene
        ReadOnly Property FullPathName() As String
        Sub ChangeSource(ByVal bstrFileName As String, ByVal vbFlag As Boolean)
    End Interface
    Public Interface IZTDExportControl
        Property CurveRepresentation() As Integer
        Property DPI() As Integer
        Property ExportColors() As Boolean
        Property ICPrefix() As Boolean
        Property IgnoreViewScale() As Boolean
        Property Height() As Integer
        Property Width() As Integer
        Property ColorDepth() As Integer
        Property JPGQuality() As Integer
        Property Transparency() As Boolean
        Sub SetDwgDxfBasedOnViewScale(ByVal vbOn As Boolean, ByVal dScale As Double)
        Sub ExportSheet(ByVal piSheet As Object, ByVal bstrFileName As String, ByVal eType As Integer)
    End Interface

    Public Interface IZPrintControl
        Property Printer() As Integer
        Property Copies() As Integer
        Property PrintMethod() As Integer
        Property PrintMode() As Integer
        Property PrintQuality() As Integer
        Property PrintRangeString() As String
        Property PrintRangeType() As eZPrintRange
        Property ScaleToFitPage() As Boolean
        Property FittedPagePrint() As Boolean
        Property UseZeroWidthLines() As Boolean
        Sub PrintDocument()
        Function GetAvailablePrintersZArray() As ZArray
        Function GetAvailablePrintersCount() As Integer
        Function GetAvailablePrinters() As Object
    End Interface
    Public Interface ZPrintControl
        Inherits IZPrintControl
    End Interface
    Public Interface IZPrinter
        ReadOnly Property Name() As String
    End Interface

    Public Interface IZBaseAppSetupsExport
    End Interface
    Partial Public Interface IZBaseAppSetups
        ReadOnly Property IgesExportSetup() As Object
        ReadOnly Property ObjExportSetup() As Object
        ReadOnly Property StepExportSetup() As Object
        ReadOnly Property StlExportSetup() As Object
        ReadOnly Property WrlExportSetup() As Object
    End Interface

    ' ---- add-in servers, commands, environments ----
    Public Interface IZAddinServer
        Sub InitSelf(ByVal piAddinSite As ZAddinSite)
        Sub DeInitSelf()
    End Interface
    Public Interface ZAddinSite
        ReadOnly Property Application() As IZBaseApp
        Function CreateCommandHandler(ByVal bstrName As String, ByVal bstrText As String, ByVal bstrToolTip As String, ByVal bstrDescription As String, ByVal piIcon16 As stdole.IPictureDisp, ByVal piIcon32 As stdole.IPictureDisp) As ZCommandHandler
    End Interface
    Public Interface ZCommandHandler
        Event OnClick()
        Event OnUpdate()
        Property Enabled() As Boolean
        ReadOnly Property ControlDescriptor() As Object
    End Interface
    Public Interface ZEnvironmentMgr
        Default ReadOnly Property Item(ByVal eType As eZEnvType) As IZEnvironment
        ReadOnly Property ActiveEnvironment() As IZEnvironment
    End Interface
    Public Interface IZEnvironment
        ReadOnly Property EnvType() As eZEnvType
        Function AddControlBar(ByVal piAddinSite As ZAddinSite, ByVal bstrName As String) As ZControlBar
        Function GetRibbonBar(ByVal eType As eZRibbonBarType) As ZRibbonBar
    End Interface
    Public Interface ZControlBar
        ReadOnly Property Controls() As ZControls
    End Interface
    Public Interface ZControls
        Function Add(ByVal eType As ezControlType, ByVal varDescriptor As Object, ByVal varBefore As Object) As IZControl
    End Interface
    Public Interface IZControl
    End Interface
    Public Interface ZRibbonBar
        Sub AddButton(ByVal varDescriptor As Object)
    End Interface
    Public Interface ZAppEventsObj
        Event DocumentWithFrameOpened(ByVal piNewDoc As IZDoc)
        Event DocumentCreated(ByVal piNewDoc As IZDoc)
        Event ActiveDocChanged(ByVal piNewDoc As IZDoc)
        Event AppDestroyNotify()
        Event DocumentClosed(ByVal strFileName As String)
        Event DocumentLoaded(ByVal strFileTitle As String, ByVal strFilePath As String)
        Event DocumentOpened(ByVal piNewDoc As IZDoc)
        Event DocumentPreClose(ByVal piNewDoc As IZDoc)
    End Interface

End Namespace

Namespace Global.stdole
    ''' <summary>Stand-in for the OLE picture type the command icons are passed as (no member is called).</summary>
    Public Interface IPictureDisp
    End Interface
End Namespace
