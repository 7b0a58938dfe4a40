/*
 * Declares integer-backed enumerations that name option codes, flag bits and component-variable
 * selectors. It also declares ExportSetup, a COM dispatch interface whose members read and write
 * export options keyed by an integer Type argument. The enums hold no state and call nothing; they
 * only fix names for numbers. Most list explicit values, so those numbers, not the declaration
 * order, are what reach ExportSetup's int parameters or other callers. ExportSetup has no body
 * here: the runtime binds it to a COM object by its GUID and routes every member by DispId, so a
 * get/set pair sharing a DispId acts as one indexed property.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	/// <summary>
	/// Values are spaced unevenly, so stepping by 1 from a member never lands on another one. Only
	/// 500, 1000 and 3000 have names, and default(EyeAccuracyTypes) is 0, which has none.
	/// </summary>
	public enum EyeAccuracyTypes : int
	{
		triCoarse = 500,
		triNormal = 1000,
		triFine = 3000
	}

	/// <summary>
	/// Consecutive from 0, so default(Eye3DSImageExportTypes) equals tri3DSConvertToTGA. Casting an
	/// int outside 0 to 4 yields an unnamed value without any error.
	/// </summary>
	public enum Eye3DSImageExportTypes : int
	{
		tri3DSConvertToTGA = 0,
		tri3DSConvertToTIFF = 1,
		tri3DSConvertToJPEG = 2,
		tri3DSConvertToGIF = 3,
		tri3DSConvertToBMP = 4
	}

	/// <summary>
	/// Zero is triNoEditHandles, so an uninitialized field of this type reads as no handles active.
	/// </summary>
	public enum EyeActivatedEditHandles : int
	{
		triNoEditHandles = 0,
		triProfileEditHandles = 1,
		triHeightEditHandles = 2
	}

	/// <summary>
	/// Only the selector 1 is named; 0 and every other int cast to this type have no member.
	/// </summary>
	public enum EyeAddOnComponentVariables : int
	{
		triClassID = 1
	}

	/// <summary>
	/// The Guid identifies the COM interface, and ComImport marks it as defined outside .NET.
	/// InterfaceIsIDispatch sends every call through IDispatch by each member's DispId, so those
	/// numbers, not member names or order, must match the COM object.
	/// </summary>
	[Guid("00028F61-0000-0000-C010-000000100046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface ExportSetup
	{
		/// <summary>
		/// Read-only: only a getter is declared, so C# offers no way to assign DispId 1.
		/// </summary>
		[DispId(1)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1)]
			get;
		}

		/// <summary>
		/// C# allows only one indexer per parameter signature, and every option here is keyed by a
		/// single int, so only DispId 2 can be an indexer. IndexerName makes its accessors compile
		/// as get_OutputCamera and set_OutputCamera, and callers write setup[type] or setup[type] =
		/// true.
		/// </summary>
		[IndexerName("OutputCamera")]
		[DispId(2)]
		bool this[int Type]
		{
			// Both accessors carry DispId 2, so COM sees one property that is read and written
			// with Type as its index.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
			[DispId(2)]
			set;
		}

		/// <summary>
		/// The remaining options can't be indexers, so each one is a SpecialName get_/set_ method
		/// pair on one DispId that callers invoke directly. For example, set_OutputBackground(type,
		/// true) writes the option and get_OutputBackground(type) reads it back.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(3)]
		bool get_OutputBackground(int Type);

		/// <summary>
		/// p1 is the new value, and Type is the same key the matching getter takes.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(3)]
		void set_OutputBackground(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(4)]
		bool get_OutputLights(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(4)]
		void set_OutputLights(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(5)]
		bool get_OutputTextureData(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(5)]
		void set_OutputTextureData(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(6)]
		bool get_WriteImagesToDirectory(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(6)]
		void set_WriteImagesToDirectory(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(7)]
		bool get_WriteManifest(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(7)]
		void set_WriteManifest(int Type, bool p1);

		/// <summary>
		/// Values are plain ints in both directions, so an enum member must be cast by the caller,
		/// and nothing on this side checks the range.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(8)]
		int get_ImageType(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(8)]
		void set_ImageType(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(9)]
		int get_Convert(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(9)]
		void set_Convert(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(10)]
		int get_JPEGQuality(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(10)]
		void set_JPEGQuality(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(11)]
		int get_GroupObjects(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(11)]
		void set_GroupObjects(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(12)]
		bool get_ColorMesh(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(12)]
		void set_ColorMesh(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(13)]
		int get_EndOfLine(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(13)]
		void set_EndOfLine(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(14)]
		bool get_Colors(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(14)]
		void set_Colors(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(15)]
		int get_EntryType(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(15)]
		void set_EntryType(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(16)]
		bool get_OutputMaterialFile(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(16)]
		void set_OutputMaterialFile(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(17)]
		bool get_Tessellate(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(17)]
		void set_Tessellate(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(18)]
		bool get_GroupByMaterials(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(18)]
		void set_GroupByMaterials(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(19)]
		bool get_MakeConvex(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(19)]
		void set_MakeConvex(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(20)]
		bool get_MinimizeFileSize(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(20)]
		void set_MinimizeFileSize(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(21)]
		bool get_ExportAsGZIP(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(21)]
		void set_ExportAsGZIP(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(22)]
		bool get_ResizeIfLarger(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(22)]
		void set_ResizeIfLarger(int Type, bool p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(23)]
		int get_PixelsSquare(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(23)]
		void set_PixelsSquare(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(24)]
		int get_TessellateResolution(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(24)]
		void set_TessellateResolution(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(25)]
		int get_FileVersion(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(25)]
		void set_FileVersion(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(26)]
		int get_IGESCustomization(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(26)]
		void set_IGESCustomization(int Type, int p1);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(27)]
		int get_IGESFormat(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(27)]
		void set_IGESFormat(int Type, int p1);

		/// <summary>
		/// Last dispatch member: DispIds 1 to 28 are each used by exactly one property or accessor
		/// pair, so a new member needs an id that the COM object answers to.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(28)]
		bool get_AllNurbs(int Type);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(28)]
		void set_AllNurbs(int Type, bool p1);
	}

	/// <summary>
	/// Powers of two, so events combine with bitwise OR. For example, triAddOnUpdate |
	/// triAddOnPostUpdate is 4 + 16 = 20, and (value &amp; 16) != 0 tests for post-update. The enum
	/// lacks [Flags], so ToString on 20 prints "20" rather than the names.
	/// </summary>
	public enum EyeAddOnEventTypes : int
	{
		triAddOnDrop = 1,
		triAddOnDblClick = 2,
		triAddOnUpdate = 4,
		triAddOnPreUpdate = 8,
		triAddOnPostUpdate = 16
	}

	/// <summary>
	/// No explicit values: triOleMethod is 0, triCommand 1 and triFunction 2, so inserting a member
	/// before the end renumbers the ones after it.
	/// </summary>
	public enum EyeAddOnTypes
	{
		triOleMethod,
		triCommand,
		triFunction
	}

	/// <summary>
	/// Members are listed out of numeric order. triSystemOutOfMemory is 0, so
	/// default(EyeAddonExecuteReturnTypes) and any zero-initialized variable of this type equal it.
	/// </summary>
	public enum EyeAddonExecuteReturnTypes : int
	{
		triErrorBadFormat = 11,
		triErrorFileNotFound = 2,
		triErrorPathNotFound = 3,
		triErrorCreatingOleObject = 22,
		triSystemOutOfMemory = 0,
		triErrorLoadingDLL = 23,
		triErrorFindingFunction = 24
	}

	/// <summary>
	/// Starts at 1, so 0, the default, has no member.
	/// </summary>
	public enum EyeAnimationInterpolationTypes : int
	{
		triInterpLinear = 1,
		triInterpSmooth = 2
	}

	public enum EyeAnimationOrientationVectorTypes : int
	{
		triVecDirectional = 1,
		triVecPositional = 2,
		triVecToOtherPath = 3,
		triVecAlongPath = 4,
		triVecBankToPath = 5
	}

	public enum EyeAnimationSegmentTypes : int
	{
		triTrack = 1,
		triTrackGroup = 2,
		triModelSource = 3,
		triModelGroup = 4,
		triMotionEffect = 5,
		triMaterialEffect = 6,
		triTimeEffect = 7,
		triModelSocket = 8
	}

	/// <summary>
	/// The nonzero members are single bits 2, 4 and 8, while triEmptyTrk is 0 and the default.
	/// Combined bits such as 6 have no member name.
	/// </summary>
	public enum EyeAnimationTrackTypes : int
	{
		triEmptyTrk = 0,
		triEffectTrk = 2,
		triModelTrk = 4,
		triMixedTrk = 8
	}

	/// <summary>
	/// Numbering starts at 2, so 1 is unnamed; the seven members run contiguously up to 8.
	/// </summary>
	public enum EyeAttachmentPointComponentVariables : int
	{
		triAttachPtX = 2,
		triAttachPtY = 3,
		triAttachPtZ = 4,
		triAttachPtRotX = 5,
		triAttachPtRotY = 6,
		triAttachPtRotZ = 7,
		triAttachPtRotAngle = 8
	}

	/// <summary>
	/// Bits 1, 2 and 4 combine, so bold plus underline is 1 | 4 = 5.
	/// </summary>
	public enum EyeBOMCellFormatFlags : int
	{
		triBOMCellFormatBold = 1,
		triBOMCellFormatItalics = 2,
		triBOMCellFormatUnderline = 4
	}

	public enum EyeBOMExportFormats : int
	{
		triBOMExportTabDelimitedText = 1,
		triBOMExportCommaSeparatedText = 2,
		triBOMExportExcel = 3,
		triBOMExportTemplate = 4
	}

	public enum EyeBehaviorComponentVariables : int
	{
		triMoveControl = 1,
		triDropEvent = 2,
		triDoubleClickEvent = 3,
		triUpdateEvent = 4,
		triPreUpdateEvent = 5,
		triPostUpdateEvent = 6
	}

	public enum EyeBendComponentVariables : int
	{
		triBendAngle = 1,
		triBendRadius = 2,
		triBendFirstSegmentExtent = 3,
		triBendSecondSegmentExtent = 4,
		triBendFirstSegmentLength = 5,
		triBendSecondSegmentLength = 6,
		triBendReliefWidth = 7,
		triBendReliefDepth = 8,
		triBendReliefType = 9,
		triBendDirection = 10,
		triBendFirstCornerRelief = 11,
		triBendSecondCornerRelief = 12
	}

	/// <summary>
	/// Values 1, 2 and 4 skip 3, so each name is a single bit.
	/// </summary>
	public enum EyeBevelTypes : int
	{
		triConstantRadiusBlend = 1,
		triVariableRadiusBlend = 2,
		triBevelChamfer = 4
	}

	public enum EyeCTThreadType : int
	{
		triCTSimplified = 0,
		triCTSchematic = 1
	}

	public enum EyeCameraProjectionTypes
	{
		triPerspective,
		triOrthographic
	}

	public enum EyeConnectionPointComponentVariables : int
	{
		triPointX = 1,
		triPointY = 2,
		triPointZ = 3
	}

	/// <summary>
	/// triArc = 2 is declared after triBezier = 3, but values, not order, count. Enum.GetValues
	/// therefore returns Line, Arc, Bezier, Ellipse, BSpline.
	/// </summary>
	public enum EyeCurveTypes : int
	{
		triLine = 1,
		triBezier = 3,
		triArc = 2,
		triEllipse = 4,
		triBSpline = 5
	}

	public enum EyeCurvedStockReferencePathLocation : int
	{
		triReferencePathLocUnspecified = 0,
		triReferencePathLocTop = 1,
		triReferencePathLocCenter = 2,
		triReferencePathLocBottom = 3
	}

	public enum EyeDatumTypes : int
	{
		triHorizontalDatum = 0,
		triVerticalDatum = 1
	}

	/// <summary>
	/// Contiguous from 0 to 5, with triDPCosmeticThreads as the default.
	/// </summary>
	public enum EyeDefaultProperty : int
	{
		triDPCosmeticThreads = 0,
		triDPItemBubbles = 1,
		triDPViews = 2,
		triDPWeldSymbols = 3,
		triDPDimensions = 4,
		triDPItemDatumFeatures = 5
	}

	public enum EyeDimAngleUnit : int
	{
		triDimUnitDegreeMinuteSecond = 0,
		triDimUnitDegreeDecimal = 1,
		triDimUnitRadian = 2
	}

	public enum EyeDimArcLengthStyle : int
	{
		triDimNormal = 0,
		triDimAcute = 1,
		triDimObtuse = 2
	}

	public enum EyeDimArcLengthSymbolPosition : int
	{
		triDimAbove = 0,
		triDimBefore = 1
	}

	/// <summary>
	/// triDimNoArrow is 7, the highest value, not 0, so the default is triDimOpenArrow.
	/// </summary>
	public enum EyeDimArrowType : int
	{
		triDimOpenArrow = 0,
		triDimTickArrow = 1,
		triDimFilledArrow = 2,
		triDimUnfilledArrow = 3,
		triDimDotArrow = 4,
		triDimCircleArrow = 5,
		triDimSemiFilledArrow = 6,
		triDimNoArrow = 7
	}

	public enum EyeDimDiameterType : int
	{
		triDimDiamUseLine = 0,
		triDimDiamUseLeader = 1,
		triDimDiamUseLineAndLeader = 2,
		triDimDiamUseExtension = 3
	}

	/// <summary>
	/// Bits encode the styles: italic 1, bold 2, underline 4. Each combined name is their sum, for
	/// example triDimFontUnderlineItalicBold = 4 + 1 + 2 = 7 and triDimBoldItalic = 2 + 1 = 3.
	/// </summary>
	public enum EyeDimFontType : int
	{
		triDimFontRegular = 0,
		triDimFontItalic = 1,
		triDimFontBold = 2,
		triDimBoldItalic = 3,
		triDimFontUnderline = 4,
		triDimFontUnderlineItalic = 5,
		triDimFontUnderlineBold = 6,
		triDimFontUnderlineItalicBold = 7
	}

	public enum EyeDimLengthUnit : int
	{
		triDimUnitCentimeter = 0,
		triDimUnitFeet = 1,
		triDimUnitInch = 2,
		triDimUnitMillimeter = 3,
		triDimUnitYard = 4,
		triDimUnitMeter = 5
	}

	public enum EyeDimLinePosType : int
	{
		triDimLinePosIn = 0,
		triDimLinePosOut = 1
	}

	/// <summary>
	/// Implicit 0 to 3: horizontal is 0 and the default, while triDimOrientInvalid is last at 3.
	/// </summary>
	public enum EyeDimOrientation
	{
		triDimOrientHorizontal,
		triDimOrientVertical,
		triDimOrientParallel,
		triDimOrientInvalid
	}

	public enum EyeDimRadialType : int
	{
		triDimRadialUseLine = 0,
		triDimRadialUseLeader = 1,
		triDimRadialUseLineAndLeader = 2
	}

	/// <summary>
	/// Implicit 0 to 3: triDimTextCenter is 0 and the default, and triDimTextInvalid is 3.
	/// </summary>
	public enum EyeDimTextPosType
	{
		triDimTextCenter,
		triDimTextOutside,
		triDimTextInside,
		triDimTextInvalid
	}

	public enum EyeDimToleranceFontSizeType : int
	{
		triDimToleranceFontSizeUseDimension = 0,
		triDimToleranceFontSizeAligned = 1,
		triDimToleranceFontSizeCustom = 2,
		triDimToleranceFontSizePoints = 3
	}

	/// <summary>
	/// Limit is 0 and plus-and-minus is 1 here, whereas EyeDimensionToleranceType uses 1 and 2.
	/// Casting one enum to the other by value therefore maps limit to an unnamed 0 and
	/// plus-and-minus to triToleranceLimit.
	/// </summary>
	public enum EyeDimToleranceStyle : int
	{
		triDimToleranceLimit = 0,
		triDimTolerancePlusAndMinus = 1
	}

	/// <summary>
	/// Implicit members take the previous value plus one. triDimensionX through triNormalY become 2
	/// to 6, which lines up with the explicit triNormalZ = 7, and triPostfix through
	/// triExtensionDirZ become 12 to 16. No member has 8, 9, 17 or 20.
	/// </summary>
	public enum EyeDimensionComponentVariables : int
	{
		triDimensionType = 1,
		triDimensionX,
		triDimensionY,
		triDimensionZ,
		triNormalX,
		triNormalY,
		triNormalZ = 7,
		triLocked = 10,
		triPrefix = 11,
		triPostfix,
		triExtensionDistance,
		triExtensionDirX,
		triExtensionDirY,
		triExtensionDirZ,
		triValue = 18,
		triHandleFixedPt = 19,
		triHandleDisplayType = 21
	}

	/// <summary>
	/// triOppositeHandle is implicitly 2, and 0 is unnamed.
	/// </summary>
	public enum EyeDimensionFixedHandlePointTypes : int
	{
		triMidPoint = 1,
		triOppositeHandle
	}

	public enum EyeDimensionHandleDisplayTypes : int
	{
		triBothHandles = 0,
		triFirstHandle = 1,
		triSecondHandle = 2,
		triNoHandleDisplay = 3
	}

	public enum EyeDimensionToleranceType : int
	{
		triToleranceLimit = 1,
		triTolerancePlusMinus
	}

	/// <summary>
	/// Linear is 1, then Angular 2, Radial 3 and Diameter 4; 0 is unnamed.
	/// </summary>
	public enum EyeDimensionTypes : int
	{
		triLinear = 1,
		triAngular,
		triRadial,
		triDiameter
	}

	public enum EyeDrawingElementTypes : int
	{
		triDwgElementPageText = 1,
		triDwgElementView,
		triDwgElementBOM,
		triDwgElementPageGeometry
	}

	/// <summary>
	/// triRadius1 jumps to 3, so triRadius2 is 4 and triBevelType is 5; no member has 2.
	/// </summary>
	public enum EyeEdgeBevelComponentVariables : int
	{
		triEdgeBevelOperationType = 1,
		triRadius1 = 3,
		triRadius2,
		triBevelType
	}

	/// <summary>
	/// Every member after triCamEyeX = 1 is implicit, running up to triDisplayModelEdges = 23.
	/// Inserting or reordering a member renumbers every one after it.
	/// </summary>
	public enum EyeEmbeddedPageComponentVariables : int
	{
		triCamEyeX = 1,
		triCamEyeY,
		triCamEyeZ,
		triCamEyeUpX,
		triCamEyeUpY,
		triCamEyeUpZ,
		triCamToX,
		triCamToY,
		triCamToZ,
		triCamProjection,
		triCamAngle,
		triCamScale,
		triTransparent,
		triRenderStyle,
		triAccuracy,
		triVisibleSilhStyle,
		triInvisibleSilhStyle,
		triVisibleStyle,
		triInvisibleStyle,
		triBorderStyle,
		triScaleBehavior,
		triDisplayDimensions,
		triDisplayModelEdges
	}

	/// <summary>
	/// Here triEndNone is 0 and the default, unlike EyeDimArrowType, where no arrow is 7.
	/// </summary>
	public enum EyeEndSymbolType : int
	{
		triEndNone = 0,
		triEndClosedArrow = 1,
		triEndOpenArrow = 2,
		triEndCircle = 3,
		triEndSquare = 4,
		triEndDiamond = 5,
		triEndTick = 6,
		triEndReverseArrow = 7,
		triEndSemiFilledArrow = 8,
		triEndExtendedTick = 9,
		triEndDot = 10
	}

	/// <summary>
	/// No base type is written, so the underlying type is still int. It starts at 1, so the default
	/// 0 is unnamed.
	/// </summary>
	public enum EyeEventActions
	{
		triDefault = 1,
		triEditProperties = 2,
		triEditText = 3,
		triEditEmbeddedObject = 4,
		triExecuteAddOn = 5
	}

	public enum EyeExportDrawingColorDepth : int
	{
		triExportMinimizeStorage = 0,
		triExport8Bit = 1,
		triExport24Bit = 2
	}

	/// <summary>
	/// triExportDefault is 2, not 0, so default(EyeExportDrawingCurveRepresentation) is
	/// triExportLinearizedCurves.
	/// </summary>
	public enum EyeExportDrawingCurveRepresentation : int
	{
		triExportLinearizedCurves = 0,
		triExportTrueCurves = 1,
		triExportDefault = 2
	}

	/// <summary>
	/// The grades rise from 0 to 4 in declaration order, so comparing values numerically orders
	/// them from draft to highest.
	/// </summary>
	public enum EyeExportDrawingJPEGQuality : int
	{
		triJpegQualityDraft = 0,
		triJpegQualityLow = 1,
		triJpegQualityMedium = 2,
		triJpegQualityHigh = 3,
		triJpegQualityHighest = 4
	}
}
