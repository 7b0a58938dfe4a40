/*
 * Gives fixed integer codes to many option sets, one enum per set: export and import formats,
 * shape and component kinds, component variables, rendering, printing, sheet metal, text, units
 * and page events. Every member has an explicit value, so code that stores or passes these values
 * depends on each number, not on where the member sits in the list. None of the enums shares a
 * type with another, and sets that cover the same idea often number it differently. Several enums
 * use single-bit values meant to be OR'd together, but none carries the Flags attribute, so a
 * combined value's ToString prints the number unless it equals a named member.
 */
namespace DordaTra
{
	/// <summary>
	/// The values run without a gap from 0 to 19, so a range check of 0 to 19 is the same as
	/// Enum.IsDefined. The default value 0 is triExportDrawingBmpWin.
	/// </summary>
	public enum EyeExportDrawingTypes {
		triExportDrawingBmpWin = 0,
		triExportDrawingBmpOS2 = 1,
		triExportDrawingDwgR13 = 2,
		triExportDrawingDwgR14 = 3,
		triExportDrawingDxfR13 = 4,
		triExportDrawingDxfR14 = 5,
		triExportDrawingEps = 6,
		triExportDrawingEpsRLE = 7,
		triExportDrawingGif = 8,
		triExportDrawingGifInterlaced = 9,
		triExportDrawingJpg = 10,
		triExportDrawingPcx = 11,
		triExportDrawingPng = 12,
		triExportDrawingPngInterlaced = 13,
		triExportDrawingTga = 14,
		triExportDrawingTifLZW = 15,
		triExportDrawingTif = 16,
		triExportDrawingDwgR2000 = 17,
		triExportDrawingDxfR2000 = 18,
		triExportDrawingPDF = 19,
	}
	public enum EyeExportEndOfLine {
		triPC = 0,
		triUnix = 1,
		triMac = 2,
	}
	public enum EyeExportEntryTypes {
		tri3DFACE = 0,
		triPolylineMesh = 1,
	}
	/// <summary>
	/// Numbering starts at 1, so default(EyeExportFormats) is 0, which no member names, and
	/// Enum.IsDefined returns false for it. The same format has a different number here than in
	/// EyeImportFormats: Stp is 4 here and 1 there. Converting between the two through an int cast
	/// therefore picks the wrong format.
	/// </summary>
	public enum EyeExportFormats {
		triExportSat1_7 = 1,
		triExportSat1_6 = 2,
		triExportSat1_5 = 3,
		triExportStp = 4,
		triExportBas = 5,
		triExportIgs = 6,
		triExport3ds = 7,
		triExportDxf = 8,
		triExportObj = 9,
		triExportPov = 10,
		triExportRaw = 11,
		triExportStl = 12,
		triExportWrl = 13,
		triExportSat2_0 = 14,
		triExportSat2_1 = 15,
		triExportSat3_0 = 16,
		triExportSat4_0 = 17,
		triExportSat5_0 = 18,
		triExportX_t7_0 = 19,
		triExportX_t8_0 = 20,
		triExportX_t9_0 = 21,
		triExportX_t10_0 = 22,
		triExportX_t11_0 = 23,
	}
	/// <summary>
	/// triConvertAll is declared before triConvertUnsupported, but Enum.GetValues sorts by number,
	/// so triConvertUnsupported (0) comes first. It is also the default value.
	/// </summary>
	public enum EyeExportToFileTypes {
		triConvertAll = 1,
		triConvertUnsupported = 0,
	}
	/// <summary>
	/// Each member is a distinct bit from 1 to 64, so any mix can be OR'd into one value. For
	/// example, triEAFLoopAnimation | triEAFFitView gives 2 | 8 = 10, which no single member names.
	/// </summary>
	public enum EyeExportedAnimationFlags {
		triEAFTransparentBackground = 1,
		triEAFLoopAnimation = 2,
		triEAFInterlaced = 4,
		triEAFFitView = 8,
		triEAFDefaultAnimationXAxis = 16,
		triEAFDefaultAnimationYAxis = 32,
		triEAFDefaultAnimationZAxis = 64,
	}
	/// <summary>
	/// Only one member, valued 1, is defined, so the default value 0 does not match any member.
	/// </summary>
	public enum EyeExportedAnimationFormats {
		triAnimatedGIF = 1,
	}
	public enum EyeExportedImageFlags {
		triEIFFitGeometry = 1,
	}
	/// <summary>
	/// The values 1, 3, 7 and 9 leave gaps, so casting an int such as 2 or 5 gives a value that is
	/// not defined. Check with Enum.IsDefined before use if the int comes from outside.
	/// </summary>
	public enum EyeExportedImageFormats {
		triBMP = 1,
		triJPEG = 3,
		triTIFF = 7,
		triGIF = 9,
	}
	/// <summary>
	/// No member is 0, so an uninitialized field of this type holds a value that is not defined
	/// rather than a real condition.
	/// </summary>
	public enum EyeExtrudeCondition {
		triExtrudeToFaces = 1,
		triExtrudeToSurface = 2,
		triExtrudeThroughPart = 3,
		triExtrudeToNextFaces = 4,
		triExtrudeDistance = 5,
	}
	public enum EyeExtrudeDirection {
		triExtrudeForwardCondition = 1,
		triExtrudeBackwardCondition = 2,
	}
	/// <summary>
	/// triExtrudeErrorNone is 0 and is also the default, so a result that is never assigned reads
	/// as no error.
	/// </summary>
	public enum EyeExtrudeErrors {
		triExtrudeErrorNone = 0,
		triExtrudeErrorUnknown = 1,
		triExtrudeErrorUnsupportedFaces = 2,
		triExtrudeErrorUnsuccesful = 3,
	}
	/// <summary>
	/// triBold | triItalic gives 3, which is not a member. A switch over this type must handle
	/// combined values on its own.
	/// </summary>
	public enum EyeFontStyles {
		triBold = 1,
		triItalic = 2,
	}
	/// <summary>
	/// Values fall into bands: surfaces from 1 to 9, curves from 10 to 14, and the point at 15.
	/// Each surface or curve band ends with a NotSupported member, so a test such as value &lt;= 9
	/// for surfaces depends on this order staying as it is.
	/// </summary>
	public enum EyeGeometryTypes {
		triSurfacePlane = 1,
		triSurfaceCylinder = 2,
		triSurfaceSphere = 3,
		triSurfaceCone = 4,
		triSurfaceTorus = 5,
		triSurfaceCylindricalEllipse = 6,
		triSurfaceConicEllipse = 7,
		triSurfaceSpline = 8,
		triSurfaceNotSupported = 9,
		triCurveLine = 10,
		triCurveCircle = 11,
		triCurveEllipse = 12,
		triCurveSpline = 13,
		triCurveNotSupported = 14,
		triPointPoint = 15,
	}
	public enum EyeGetDocumentFromServerOptions {
		triCheckOut = 1,
	}
	/// <summary>
	/// Members are numbered 0 to 2 in declaration order, so triGroupByMaterial is the default
	/// value.
	/// </summary>
	public enum EyeGroupExportTypes {
		triGroupByMaterial = 0,
		triGroupByMaterialAndProx = 1,
		triGroupByFaces = 2,
	}
	public enum EyeHitElementTypes {
		triElementHitTypeNone = 0,
		triElementHitTypeVertex = 1,
		triElementHitTypeEdge = 2,
		triElementHitTypeFace = 3,
	}
	public enum EyeHitResultTypes {
		triHitResultNone = 0,
		triHitResultSpace = 1,
		triHitResultShape = 2,
		triHitResultPath = 3,
		triHitResultFacet = 4,
		triHitResultSolid = 5,
		triHitResult2DView = 6,
		triHitResult2DBox = 7,
		triHitResult2DLine = 8,
	}
	/// <summary>
	/// The char-count fits run from 0 to 4, one less than the count each name states, and
	/// triIBBestFit follows at 5.
	/// </summary>
	public enum EyeIBFit {
		triIBOneChar = 0,
		triIBTwoChar = 1,
		triIBThreeChar = 2,
		triIBFourChar = 3,
		triIBFiveChar = 4,
		triIBBestFit = 5,
	}
	public enum EyeIBShape {
		triIBCircular = 0,
		triIBRectangular = 1,
		triIBNone = 2,
		triIBSplitCircular = 3,
		triIBTriangular = 4,
		triIBDiamond = 5,
		triIBPentagon = 6,
		triIBHexagon = 7,
		triIBTriangleFlag = 8,
		triIBConcentricCircle = 9,
	}
	public enum EyeIBStartDir {
		triIBLeft = 0,
		triIBRight = 1,
	}
	/// <summary>
	/// The values run without a gap from 0 to 14, with triIGESStandard at 0 as the default.
	/// </summary>
	public enum EyeIGESCustomizationTypes {
		triIGESStandard = 0,
		triIGESJAMA_IS = 1,
		triIGESANSYS = 2,
		triIGESMSC_NASTRAN = 3,
		triIGESCOSMOS = 4,
		triIGESWorkingModel = 5,
		triIGESProCAM = 6,
		triIGESESPRIT = 7,
		triIGESMasterCam = 8,
		triIGESSurfCam = 9,
		triIGESSmartCam = 10,
		triIGESAlphaCam = 11,
		triIGESProEngineer = 12,
		triIGESAutoCAD = 13,
		triIGESSDRC = 14,
	}
	public enum EyeIGESFormats {
		triIGESSolid = 0,
		triIGESTrimmedSurface = 1,
		triIGESCurve = 2,
	}
	/// <summary>
	/// The import numbers start at 0 and are separate from EyeExportFormats. Sat is 0 here but has
	/// several numbered versions there, so never cast one enum into the other.
	/// </summary>
	public enum EyeImportFormats {
		triImportSat = 0,
		triImportStp = 1,
		triImportXmt = 2,
		triImportIgs = 3,
		triImportTmd = 4,
		triImport3ds = 5,
		triImportPrj = 6,
		triImportDxf = 7,
		triImportObj = 8,
		triImportRaw = 9,
		triImportStl = 10,
		triImportWrl = 11,
		triImportCob = 12,
		triImportScn = 13,
	}
	/// <summary>
	/// The order differs from EyeUnits: feet is 0 here, while millimeter is 0 there and feet is 4.
	/// Converting between them needs an explicit mapping, not an int cast.
	/// </summary>
	public enum EyeImportLengthUnit {
		triImportFeet = 0,
		triImportInches = 1,
		triImportYards = 2,
		triImportCentimeter = 3,
		triImportMeter = 4,
		triImportMillimeter = 5,
	}
	public enum EyeImportSheetSize {
		triImportUseDrawingLimits = 0,
		triImportUseClosestStandard = 1,
		triImportUseCustom = 2,
	}
	public enum EyeImportSplitTypes {
		triSingleModel = 0,
		triSplitByProximity = 1,
		triSplitByColor = 2,
		triSplitByLayer = 3,
	}
	public enum EyeInitDimensionType {
		triXComponent = 0,
		triYComponent = 1,
		triZComponent = 2,
	}
	public enum EyeIntellishapeShellingTypes {
		triNoShelling = 0,
		triBothEndsOpen = 1,
		triBottomOpen = 2,
		triTopOpen = 3,
		triBothEndsClosed = 4,
	}
	public enum EyeLayoutLineStyles {
		triSolid = 0,
		triInvisible = 1,
		triDashed = 2,
		triDotted = 3,
	}
	/// <summary>
	/// The numbers skip 4 to 6 and 10 to 12, so a loop from 1 up to 17 meets values that are not
	/// defined. Enumerate with Enum.GetValues instead.
	/// </summary>
	public enum EyeLightComponentVariables {
		triLightOn = 1,
		triLightShadowType = 2,
		triLightIntensity = 3,
		triLightRed = 7,
		triLightGreen = 8,
		triLightBlue = 9,
		triLightSpotConcentration = 13,
		triLightSpotConeAngle = 14,
		triLightSpotFallOffAngle = 15,
		triLightShadowFuzz = 16,
		triLightShadowResolution = 17,
	}
	/// <summary>
	/// triOff is 0, so the default value reads as off.
	/// </summary>
	public enum EyeLightOnTypes {
		triOff = 0,
		triOn = 1,
	}
	public enum EyeLightTypes {
		triAmbient = 1,
		triDirectional = 2,
		triCone = 3,
		triPoint = 4,
	}
	public enum EyeLinkBehavior {
		triLinkSaveAll = 1,
		triLinkSaveModified = 2,
		triLinkCopyAll = 3,
		triLinkCopyModified = 4,
		triLinkSaveNone = 5,
	}
	public enum EyeLoftSectionComponentVariables {
		triPositionOnCurve = 1,
		triSpinAngle = 2,
	}
	public enum EyeMatchTypes {
		triNoMatch = 0,
		triMatch = 1,
	}
	/// <summary>
	/// Close, Open and Save use the same numbers, 1 to 3, as the first three members of
	/// EyePageEventTypes. They are still separate types, and only the shared numbers line up.
	/// </summary>
	public enum EyeModelBookEventTypes {
		MB_Close = 1,
		MB_Open = 2,
		MB_Save = 3,
	}
	/// <summary>
	/// Only the value 0 is named, so any other number cast to this type is not defined.
	/// </summary>
	public enum EyeMirrorType {
		eyeMirrorNone = 0,
	}
	/// <summary>
	/// The values are 1 and 3 with no 2, so a cast of 2 is not defined.
	/// </summary>
	public enum EyeCustomShapeTaperOrientation {
		eCUSTOMSHAPETAPER_LEFT = 1,
		eCUSTOMSHAPETAPER_RIGHT = 3,
	}
	public enum EyeMoveBehaviorTypes {
		triNoMove = 1,
		triMoveOnSurface = 2,
		triMoveInSpace = 3,
	}
	public enum EyeObjectType {
		triUnknownObject = 0,
		triLinearStyleObject = 1,
		triAreaStyleObject = 2,
		triDimensionStyleObject = 3,
		triLayerObject = 4,
		triTextStyleObject = 5,
		triAnnotationStyleObject = 6,
		triDimensionObject = 7,
		triHoleTableStyleObject = 8,
		triColorLineObject = 9,
		triLineWithEndsObject = 10,
		triLineWEndsNFontObject = 11,
		triLineTypeStyleObject = 12,
		triCenterlineStyleObject = 13,
		triCosmeticThreadStyleObject = 14,
		triViewStyleObject = 15,
		triFontStyleObject = 16,
		triLayerStyleObject = 17,
		triHatchAreaStyleObject = 18,
		triReferenceIntStyleObject = 19,
		triBendlineStyleObject = 20,
		triBreaklineStyleObject = 21,
		triPageTextStyleObject = 22,
		triHoleItemStyleObject = 23,
		triRefCurveStyleObject = 24,
		triSheetCurveStyleObject = 25,
		triViewCurveStyleObject = 26,
		triSectionLineStyleObject = 27,
		triDetailLineStyleObject = 28,
		triFCFStyleObject = 29,
		triDatumFeatureStyleObject = 30,
		triItemBubbleStyleObject = 31,
		triDatumTargetStyleObject = 32,
		triSurfaceTextureStyleObject = 33,
		triLeaderTextStyleObject = 34,
		triWeldSymbolStyleObject = 35,
		triHoleOriginStyleObject = 36,
		triTDDimensionStyleObject = 37,
		triKRCarlineStyleObject = 38,
		triKRReflineStyleObject = 39,
		triBendLineCalloutStyle = 40,
	}
	public enum EyeOleObjectLinkTypes {
		triLink = 1,
		triEmbedded = 2,
	}
	/// <summary>
	/// Each member is a single bit. triPMeshConvex is int.MinValue, which is the sign bit
	/// 0x80000000, so any value with that bit set is negative. Use bit masks rather than
	/// greater-than tests with these flags. triPMeshManifold is 0x20000000. The bit for 4 is not
	/// named.
	/// </summary>
	public enum EyePMeshFlags {
		triPMeshCoordinate = 1,
		triPMeshNormal = 2,
		triPMeshNatParam = 8,
		triPMeshConvex = -2147483648,
		triPMeshManifold = 536870912,
	}
	public enum EyePMeshVertexTypes {
		triFaceEdge = 1,
	}
	/// <summary>
	/// The values run without a gap from 1 to 11, and the first three match EyeModelBookEventTypes.
	/// </summary>
	public enum EyePageEventTypes {
		PAGE_Close = 1,
		PAGE_Open = 2,
		PAGE_Save = 3,
		PAGE_OnSelection = 4,
		PAGE_OnMButtonDblClick = 5,
		PAGE_OnLButtonClick = 6,
		PAGE_OnRButtonClick = 7,
		PAGE_OnLButtonDblClick = 8,
		PAGE_BeforeDropToScene = 9,
		PAGE_AfterDropToScene = 10,
		PAGE_ShapeCreated = 11,
	}
	/// <summary>
	/// Every member except triPgSelectionContextAny is a distinct bit from 1 to 512. Any is 0, so
	/// OR-ing it into a value changes nothing, and Enum.HasFlag(triPgSelectionContextAny) returns
	/// true for every value. Test for it with equality instead.
	/// </summary>
	public enum EyePageSelectionContexts {
		triPgSelectionContextAny = 0,
		triPgSelectionContextAssembly = 1,
		triPgSelectionContextPart = 2,
		triPgSelectionContextPartByGroup = 4,
		triPgSelectionContextIntelliShape = 8,
		triPgSelectionContextIntelliShapeByGroup = 16,
		triPgSelectionContextFace = 32,
		triPgSelectionContextEdge = 64,
		triPgSelectionContextVertex = 128,
		triPgSelectionContextFaceByIntellishape = 256,
		triPgSelectionContextFaceByFeature = 512,
	}
	public enum EyePageTypes {
		triPage = 1,
		triScene = 2,
	}
	/// <summary>
	/// triParameterTypeNone is 0 and is the default.
	/// </summary>
	public enum EyeParameterTypes {
		triParameterTypeNone = 0,
		triParameterTypeLength = 1,
		triParameterTypeAngle = 2,
		triParameterTypeScalar = 3,
	}
	public enum EyePathComponentVariables {
		triPathX = 1,
		triPathY = 2,
		triLengthA = 3,
		triLengthB = 4,
		triLengthC = 5,
		triLengthD = 6,
		triLengthE = 7,
		triPathAngle = 8,
		triScalarA = 9,
		triScalarB = 10,
	}
	/// <summary>
	/// The number 8 is skipped, so triMirror is 9.
	/// </summary>
	public enum EyePositionAndAnchorComponentVariables {
		triX = 1,
		triY = 2,
		triZ = 3,
		triRotX = 4,
		triRotY = 5,
		triRotZ = 6,
		triRotAngle = 7,
		triMirror = 9,
	}
	public enum EyePrintMethods {
		triPrintMethodRaster = 1,
		triPrintMethodVector = 2,
	}
	public enum EyePrintModes {
		triPrintModeFine = 1,
		triPrintModeNormal = 2,
		triPrintModeDraft = 3,
	}
	/// <summary>
	/// triPrintOrientationUnsupported is 0, so an unset value reads as unsupported.
	/// </summary>
	public enum EyePrintOrientations {
		triPrintOrientationUnsupported = 0,
		triPrintOrientationLandscape = 1,
		triPrintOrientationPortrait = 2,
	}
	/// <summary>
	/// triPrinterPaperSizeUnsupported is 0 and is the default. The named sizes run without a gap
	/// from 1 to 12.
	/// </summary>
	public enum EyePrinterPaperSizes {
		triPrinterPaperSizeUnsupported = 0,
		triPrinterPaperSizeLetter = 1,
		triPrinterPaperSizeLegal = 2,
		triPrinterPaperSizeA4 = 3,
		triPrinterPaperSizeCSheet = 4,
		triPrinterPaperSizeDSheet = 5,
		triPrinterPaperSizeESheet = 6,
		triPrinterPaperSizeA3 = 7,
		triPrinterPaperSizeA4Small = 8,
		triPrinterPaperSizeA5 = 9,
		triPrinterPaperSizeB4 = 10,
		triPrinterPaperSizeB5 = 11,
		triPrinterPaperSizeB = 12,
	}
	/// <summary>
	/// The values run without a gap from 0 to 24, with triPrinterStatusUnsupported as the default.
	/// </summary>
	public enum EyePrinterStatus {
		triPrinterStatusUnsupported = 0,
		triPrinterStatusActive = 1,
		triPrinterStatusManualFeed = 2,
		triPrinterStatusNoToner = 3,
		triPrinterStatusNotAvailable = 4,
		triPrinterStatusOffline = 5,
		triPrinterStatusOutOfMemory = 6,
		triPrinterStatusOutputBinFull = 7,
		triPrinterStatusPagePunt = 8,
		triPrinterStatusPaperJam = 9,
		triPrinterStatusPaperOut = 10,
		triPrinterStatusPaperProblem = 11,
		triPrinterStatusPaused = 12,
		triPrinterStatusPendingDeletion = 13,
		triPrinterStatusPrinting = 14,
		triPrinterStatusProcessing = 15,
		triPrinterStatusTonerLow = 16,
		triPrinterStatusPowersave = 17,
		triPrinterStatusUserIntervention = 18,
		triPrinterStatusWaiting = 19,
		triPrinterStatusWarmingUp = 20,
		triPrinterStatusBusy = 21,
		triPrinterStatusDoorOpen = 22,
		triPrinterStatusError = 23,
		triPrinterStatusInitializing = 24,
	}
	/// <summary>
	/// triAnchorName (3) is declared before triAnchorDescription (2). Code that sorts or iterates
	/// by value sees Description first.
	/// </summary>
	public enum EyePropertiesComponentVariables {
		triFlags = 1,
		triAnchorName = 3,
		triAnchorDescription = 2,
	}
	/// <summary>
	/// Members 0 to 7 are consecutive modes that fit in the low three bits. The others are single
	/// bits above them: 16, 32, 64, 2048, 4096, 8192 and 1048576. One mode can therefore be OR'd
	/// with these bits without overlap. For example, triSmoothShading | triCastShadows = 5 | 16 =
	/// 21, and value &amp; 7 returns 5. triAntialiasedWireframe is declared out of numeric order.
	/// </summary>
	public enum EyeRenderingStyles {
		triNoRendering = 0,
		triWireframe = 1,
		triAntialiasedWireframe = 2048,
		triNoRenderingZForShadow = 2,
		triNoRenderingDiffuseColor = 3,
		triConstantShading = 4,
		triSmoothShading = 5,
		triShowTextures = 6,
		triRealisticShading = 7,
		triCastShadows = 16,
		triCastShadowsSoft = 32,
		triCastShadowsRay = 64,
		triAntialias = 4096,
		triRayTracing = 8192,
		triLayoutStyle = 1048576,
	}
	public enum EyeSaveShapeOptions {
		triSaveExternally = 1,
		triExternallyLinkToSavedShape = 2,
	}
	/// <summary>
	/// triOpenedCurve is 0, so the default value reads as an open curve.
	/// </summary>
	public enum EyeScalarATypes {
		triOpenedCurve = 0,
		triClosedCurve = 1,
	}
	/// <summary>
	/// Each member is a distinct bit, 1, 2, 4 or 8, so any subset fits in the low four bits.
	/// </summary>
	public enum EyeScalarBTypes {
		triRealGeometry = 1,
		triConstructionGeometry = 2,
		triInfiniteConstruction = 4,
		triReferencePath = 8,
	}
	public enum EyeScaleBehaviorTypes {
		triFitToSizeBox = 0,
		triPreserveLength = 1,
	}
	public enum EyeSelectActionType {
		triSelectOnly = 0,
		triSelectAdd = 1,
		triSelectRemove = 2,
	}
	/// <summary>
	/// Each member is a distinct bit from 1 to 32, so several kinds can be OR'd together and tested
	/// with a mask. For example, triShape | triFace = 3.
	/// </summary>
	public enum EyeSelectedItemsTypes {
		triShape = 1,
		triFace = 2,
		triSolidFaces = 4,
		triSolidEdges = 8,
		triSolidVertices = 16,
		triTreeShape = 32,
	}
	public enum EyeServerTypes {
		triServerDefault = 1,
	}
	public enum EyeShadowFuzzTypes {
		triSharpShadowEdges = 0,
		triFuzzyShadowEdges = 1,
	}
	/// <summary>
	/// Values are not contiguous, because 28, 35 to 37, 39, 41, 45 and 52 are skipped. Use
	/// Enum.IsDefined rather than a range check, except against the top value.
	/// </summary>
	public enum EyeShapeComponentTypes {
		triAll = 0,
		triSizeBox = 1,
		triGroup = 2,
		triPath = 3,
		triPosition = 4,
		triAnchor = 5,
		triPathMgr = 6,
		triShapeFinish = 7,
		triLight = 8,
		triAttachPoint = 9,
		triFacet = 10,
		triBrep = 11,
		triCompound = 12,
		triEdgeBevel = 13,
		triSweep = 14,
		triProfile = 15,
		triText = 16,
		triBall = 17,
		triStudio = 18,
		triLineStyle = 19,
		triSolidInstance = 20,
		triProjectedGeometry = 21,
		tri2DViewGroup = 22,
		triHistory = 23,
		triPathSweep = 24,
		triUIBehavior = 25,
		triOleObject = 26,
		triFaceFinish = 27,
		triProfileGroup = 29,
		triLoft = 30,
		triLoftSection = 31,
		triShelling = 32,
		triDimension = 33,
		triVariable = 34,
		triSmartDimension = 38,
		triUserHandle = 40,
		triEmbeddedPage = 42,
		triAddOn = 43,
		triProperties = 44,
		triFaceConstraint = 46,
		triStyleLayerMgr = 47,
		triStyleProperties = 48,
		triCamera = 49,
		triConnectionPoint = 50,
		triMotion = 51,
		triPageText = 53,
		triPathMasterComponent = 54,
		triFeatureControlFrame = 55,
		triDatumFeature = 56,
		triDatumTarget = 57,
		triRelation = 58,
		triDrawCenterLine = 59,
		triDrawReferenceGeom = 60,
		triBOM = 61,
		triSMPart = 62,
		triSMExtrude = 63,
		triComplex = 64,
		triDefAddOn = 65,
		triSMBend = 66,
		triSMForm = 67,
		triSMLance = 68,
		triItemBubble = 69,
		triExtGeomNotification = 70,
		triDrawingCosmeticThread = 71,
		triDrawingSurfaceTexture = 72,
		triParameters = 73,
		triGlobalFeatureManager = 74,
		triPartGlobalFeature = 75,
		triGlobalFeature = 76,
		triSectionFeature = 77,
		triWeldingSymbol = 78,
		triTDClippingRegion = 79,
		triTDClippingRegionManager = 80,
		triSMPunchInstance = 81,
		triPatternDefinition = 82,
		triPatternInstance = 83,
		triSMCurvedStock = 84,
		triSMCutop = 85,
		triWire = 86,
		triWrep = 87,
		triWireSweep = 88,
		triSurface = 89,
		triRuledSurface = 90,
		triFitSurface = 91,
		triMeshSurface = 92,
		triFilletSurface = 93,
		triSweepSurface = 94,
		triLoftSurface = 95,
		triTDRefInt = 96,
		triSpinSurface = 97,
		triExtModel = 98,
		triExtSurf = 99,
		triTDAlignedSectLine = 100,
		triTDHoleOrig = 101,
		triTDHoleItem = 102,
		triTDHoleTable = 103,
		triSMConic = 104,
		triVirtual = 105,
		triAssemblyFeat = 106,
		triAssemblyFeatAppliedCmpd = 107,
		triAssemblyFeatAppliedHist = 108,
		triAssemblyFeatAppliedPart = 109,
		triGuideCurve = 110,
		/// <summary>
		/// triMaxComponentNumber has the same value, 110, as triGuideCurve, so the two compare
		/// equal. Enum.GetName or ToString on 110 may return either name, and a switch cannot have
		/// a case for both.
		/// </summary>
		triMaxComponentNumber = 110,
	}
	public enum EyeShapeKernelTypes {
		triParaSolid = 1,
		triACIS = 2,
	}
	/// <summary>
	/// triUnite is 0 and is the default, while the absence of an operation is triNoOperation, which
	/// is 5.
	/// </summary>
	public enum EyeShapeOperationTypes {
		triUnite = 0,
		triSubtract = 1,
		triIntersect = 2,
		triBlend = 3,
		triChamfer = 4,
		triNoOperation = 5,
	}
	/// <summary>
	/// These numbers are separate from EyeShapeComponentTypes. For example, triSMConicShape is 16
	/// here, while triSMConic is 104 there.
	/// </summary>
	public enum EyeShapeTypes {
		triGroupShape = 1,
		triFacetShape = 2,
		triCompoundShape = 3,
		triGeneralSweepShape = 4,
		triExtrudeShape = 5,
		triTurnShape = 6,
		triLoftShape = 7,
		triBrepShape = 8,
		triProfileShape = 9,
		triEdgeBevelShape = 10,
		triSheetMetalExtrudeShape = 11,
		triComplexShape = 12,
		triSheetMetalFormShape = 13,
		triSheetMetalBendShape = 14,
		triSMCurvedStockShape = 15,
		triSMConicShape = 16,
	}
	public enum EyeSheetLayoutModes {
		triLayoutModeNone = 1,
		triLayoutModeGraphical = 2,
		triLayoutModeVHL = 3,
		triLayoutModePHL = 4,
	}
	public enum EyeSheetMetalBendCornerReliefOrientation {
		triBendCornerOrientNone = 0,
		triBendCornerOrientSegment1 = 1,
		triBendCornerOrientSegment0 = 2,
	}
	public enum EyeSheetMetalBendCornerReliefType {
		triBendCornerSquare = 0,
		triBendCornerLinear = 1,
		triBendCornerNoGap = 2,
	}
	/// <summary>
	/// Each member is a distinct bit from 1 to 512, so options combine with |. For example,
	/// triAutosize | triAlignInside | triAddFlatStock = 1 | 2 | 32 = 35.
	/// </summary>
	public enum EyeSheetMetalBendDropFlags {
		triAutosize = 1,
		triAlignInside = 2,
		triAlignOutside = 4,
		triRadiusSeam = 8,
		triRadiusFromPreferences = 16,
		triAddFlatStock = 32,
		triStockSegment0HandleShown = 64,
		triStockSegment1HandleShown = 128,
		triClosedCornerRelief0On = 256,
		triClosedCornerRelief1On = 512,
	}
	/// <summary>
	/// triReliefTypeNone is 0, so the default value means no relief.
	/// </summary>
	public enum EyeSheetMetalBendReliefs {
		triReliefTypeNone = 0,
		triReliefTypeCircular = 1,
		triReliefTypeRectangular = 2,
	}
	public enum EyeSheetMetalConicProfileLoc {
		triSMConicProfileMid = 0,
		triSMConicProfileLower = 1,
		triSMConicProfileUpper = 2,
	}
	public enum EyeSheetMetalConicRadiusType {
		triSMConicMidPlane = 0,
		triSMConicInside = 1,
		triSMConicOutside = 2,
	}
	public enum EyeSheetMetalFormDirection {
		triUp = 1,
		triDown = 2,
	}
	public enum EyeSheetMetalShapeType {
		triFlatStock = 1,
		triPunch = 2,
		triCurvedStock = 3,
		triConicStock = 4,
	}
	/// <summary>
	/// The indices are 0 and 1, so they can index a two-element array directly.
	/// </summary>
	public enum EyeSheetMetalStockSegmentIndicies {
		triStockSegment0 = 0,
		triStockSegment1 = 1,
	}
	public enum EyeShellAxialTypes {
		triNoShell = 0,
		triShell = 1,
	}
	/// <summary>
	/// The number 12 is skipped, so triType is 13.
	/// </summary>
	public enum EyeSizeboxComponentVariables {
		triLength = 1,
		triWidth = 2,
		triHeight = 3,
		triHideLengthHandles = 4,
		triHideWidthHandles = 5,
		triHideHeightHandles = 6,
		triLinkHandles = 7,
		triLengthFixedPt = 8,
		triWidthFixedPt = 9,
		triHeightFixedPt = 10,
		tri2DDiagFixedPt = 11,
		triType = 13,
		triDisplayType = 14,
		triFixAnchor = 15,
	}
	/// <summary>
	/// The values run without a gap from 0 to 3, with triBoxAndHandles as the default.
	/// </summary>
	public enum EyeSizeboxDisplayTypes {
		triBoxAndHandles = 0,
		triBoxOnly = 1,
		triHandles = 2,
		triNoDisplay = 3,
	}
	public enum EyeSizeboxFixedPoints {
		triFixAnchorPoint = 0,
		triFixOppositeHandle = 1,
		triFixCenterOfHandles = 2,
	}
	/// <summary>
	/// triNoLink is 0, so the default value leaves handles unlinked.
	/// </summary>
	public enum EyeSizeboxLinkHandles {
		triNoLink = 0,
		triLinkLengthToWidth = 1,
		triLinkWidthToHeight = 2,
		triLinkHeightToLength = 3,
		triLinkLengthWidthHeight = 4,
	}
	public enum EyeSizeboxTypes {
		tri3D = 0,
		tri2D = 1,
	}
	/// <summary>
	/// The numbers have many gaps, including 4, 9, 10, 12, 33 to 35, 39 to 42 and 58. Iterate with
	/// Enum.GetValues rather than by counting.
	/// </summary>
	public enum EyeSolidComponentVariables {
		triOperationType = 1,
		triBlendAll = 2,
		triBlendAllInters = 3,
		triChamferAllLeft = 5,
		triChamferAllRight = 6,
		triChamferAllIntersLeft = 7,
		triChamferAllIntersRight = 8,
		triCapHeight = 11,
		triShellType = 13,
		triShellThickness = 14,
		triShellTopOffset = 15,
		triShellBotOffset = 16,
		triBlendSide = 17,
		triBlendTop = 18,
		triBlendBot = 19,
		triBlendShell = 20,
		triChamferSideLeft = 21,
		triChamferSideRight = 22,
		triChamferTopLeft = 23,
		triChamferTopRight = 24,
		triChamferBotLeft = 25,
		triChamferBotRight = 26,
		triChamferShellLeft = 27,
		triChamferShellRight = 28,
		triMatchTop = 29,
		triMatchBot = 30,
		triMatchTopShell = 31,
		triMatchBotShell = 32,
		triMatchTopBot = 36,
		triAngle = 37,
		triShellAxial = 38,
		triDraftPlaneTop = 43,
		triDraftPlaneOrientTop = 44,
		triDraftPlaneBottom = 45,
		triDraftPlaneOrientBottom = 46,
		triDraftPlaneSide = 47,
		triXsectAlign = 48,
		triFacetApproxLevel = 49,
		triCapUOffSetTop = 50,
		triCapVOffSetTop = 51,
		triCapUOffSetBot = 52,
		triCapVOffSetBot = 53,
		triShellSideOffset = 54,
		triExtrudeDistUp = 55,
		triExtrudeDistDown = 56,
		triShellingThickness = 57,
		triMaximumMeshLength = 59,
		triFaceExtremeForBottomTaper = 60,
		triFaceExtremeForTopTaper = 61,
		triActivatedEditHandles = 62,
	}
	public enum EyeSpecialHitPointTypes {
		triSpecialHitPointNone = 0,
		triSpecialHitPointEdgeMidpoint = 1,
		triSpecialHitPointArcCenter = 2,
		triSpecialHitPointFaceCenter = 3,
	}
	public enum EyeStyleEndCondition {
		triRoundedEnd = 1,
		triSquaredEnd = 2,
		triFlatEnd = 3,
	}
	public enum EyeStyleJoinCondition {
		triRoundedJoin = 1,
		triMiteredJoin = 2,
		triBeveledJoin = 3,
	}
	public enum EyeSurfaceFinishTypes {
		triColor = 1,
		triBumps = 2,
		triDecal = 3,
	}
	/// <summary>
	/// The numbering starts at 6 and has gaps, so 0 to 5 and numbers such as 12 are not members.
	/// The default value 0 is not defined.
	/// </summary>
	public enum EyeTextComponentVariables {
		triTextStyle = 6,
		triTextDepth = 7,
		triBevelScale = 8,
		triBevelDepth = 9,
		triBevelNumFaces = 10,
		triContent = 11,
		triFontName = 15,
		triFontSize = 16,
		triFontStyle = 17,
		triTextHAlign = 19,
		triTextVAlign = 20,
		triPage2Model = 28,
		triEditBoxExtent = 33,
		triEditBoxPosition = 42,
		triPostScaleTranslate = 47,
		triBevelCurveAngle = 51,
	}
	/// <summary>
	/// triLeft is 0 and is the default horizontal alignment.
	/// </summary>
	public enum EyeTextHorizontalAlignmentTypes {
		triLeft = 0,
		triHCenter = 1,
		triRight = 2,
	}
	public enum EyeTextStyles {
		triText2DNoDepth = 1,
		triText3DSharpEdges = 2,
		triText3DChamferedEdges = 3,
		triText3DSmoothBevel = 4,
		triText3DCorniceBevel = 5,
	}
	/// <summary>
	/// triBottom is 0 and is the default vertical alignment. triVCenter is 3, which comes after
	/// triTop, so the numbers do not follow position on the page.
	/// </summary>
	public enum EyeTextVerticalAlignmentTypes {
		triBottom = 0,
		triBaseLine = 1,
		triTop = 2,
		triVCenter = 3,
	}
	public enum EyeTextureProjectionTypes {
		triBoxNormal = 1,
		triSlideProjection = 2,
		triCylindrical = 3,
		triSpherical = 4,
		triNatural = 5,
	}
	/// <summary>
	/// triNoTime is 0, so the default means no time effect.
	/// </summary>
	public enum EyeTimeEffectTypes {
		triNoTime = 0,
		triLinearTime = 1,
		triAccelerateTime = 2,
		triDecelerateTime = 3,
		triEaseInTime = 4,
		triEaseOutTime = 5,
		triEaseBothTime = 6,
		triGravityTime = 7,
	}
	public enum EyeTriBallComponentVariables {
		triBallX = 1,
		triBallY = 2,
		triBallZ = 3,
	}
	public enum EyeUnitTypes {
		triAngleUnits = 1,
		triLengthUnits = 2,
	}
	/// <summary>
	/// Length units take 0 to 5 and angle units take 6 and 7 in one enum. A value below 6 is a
	/// length unit, while 6 or 7 is an angle unit. This split depends on the current numbers.
	/// </summary>
	public enum EyeUnits {
		triLengthUnitMillimeter = 0,
		triLengthUnitCentimeter = 1,
		triLengthUnitMeter = 2,
		triLengthUnitInch = 3,
		triLengthUnitFeet = 4,
		triLengthUnitYard = 5,
		triAngleUnitDegrees = 6,
		triAngleUnitRadian = 7,
	}
	public enum EyeVRMImageExportTypes {
		triVRMConvertToJPEG = 0,
		triVRMConvertToGIF = 1,
		triVRMConvertToPNG = 2,
	}
	/// <summary>
	/// triVCustom is 0, so the default value is the custom scale.
	/// </summary>
	public enum EyeVScaleType {
		triVCustom = 0,
		triVStandard = 1,
		triVAutoScale = 2,
	}
	public enum EyeVariableComponentVariables {
		triNumber = 1,
		triName = 2,
	}
	public enum EyeVerbTypes {
		triVerbPrimary = 1,
		triVerbSecondary = 2,
		triVerbShow = 3,
		triVerbOpen = 4,
		triVerbHide = 5,
	}
	/// <summary>
	/// The values run without a gap from 1 to 14, so no view type is 0 and the default value is not
	/// defined.
	/// </summary>
	public enum EyeViewTypes {
		triViewTypeFront = 1,
		triViewTypeTop = 2,
		triViewTypeBottom = 3,
		triViewTypeRight = 4,
		triViewTypeLeft = 5,
		triViewTypeBack = 6,
		triViewTypeTopFrontRight = 7,
		triViewTypeTopFrontLeft = 8,
		triViewTypeBottomFrontRight = 9,
		triViewTypeBottomFrontLeft = 10,
		triViewTypeDetail = 11,
		triViewTypeSection = 12,
		triViewTypeCustom = 13,
		triViewTypeAuxiliary = 14,
	}
	public enum EyeWSReferenceLine {
		triWSAnsi = 0,
		triWSIsoAbove = 1,
		triWSIsoBelow = 2,
	}
	/// <summary>
	/// Numbering starts at 1, so the default 0 is not a defined window style.
	/// </summary>
	public enum EyeWindowStyle {
		triWindowStyleMinimized = 1,
		triWindowStyleMaximized = 2,
		triWindowStyleNormal = 3,
	}
	/// <summary>
	/// triPerpendicularToPath is 0, so an unset alignment reads as perpendicular.
	/// </summary>
	public enum EyeXSectionAlignTypes {
		triPerpendicularToPath = 0,
		triParallel = 1,
	}
}
