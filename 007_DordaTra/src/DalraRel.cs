/*
 * Declares the COM interop types the runtime binds to an external component: one IUnknown-based
 * callback interface, three IDispatch-based interfaces and one coclass. The callback interface is
 * called by vtable slot in declaration order. The dispatch interfaces are reached by DispId. The
 * coclass forwards each extern method to the COM object the runtime creates for its Guid. No
 * member has a managed body, so the Guids, the DispId values and, for the vtable interface, the
 * member order must match the component, or calls reach the wrong member or fail at run time.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace DordaTra{
	/// <summary>
	/// Because this interface is IUnknown-based, each member maps to a vtable slot in the order
	/// declared here. Inserting, removing or reordering a member shifts every later slot. Without
	/// PreserveSig, a failing HRESULT from any member is raised as an exception.
	/// </summary>
	[ComImport, Guid("3DE0503A-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IToolCallback
	{
		/// <summary>
		/// Run, Done, Interrupt and Resume occupy the four slots that follow IUnknown's three
		/// methods, so Run is slot 3.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void Run();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void Done();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void Interrupt();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void Resume();
		/// <summary>
		/// Each mouse member takes nFlags, X and Y as 32-bit integers passed by value. [In] means
		/// they are only sent to the callee and nothing is copied back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnMouseMove([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnLButtonUp([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnLButtonDown([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnLButtonDblClk([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnRButtonDown([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnRButtonUp([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnMButtonDown([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnMButtonUp([In] int nFlags, [In] int X, [In] int Y);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnDraw();
		/// <summary>
		/// piRender is marshaled as an IDispatch pointer, so the object passed must be exposable
		/// through IDispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnHotDraw([In, MarshalAs(UnmanagedType.IDispatch)] object piRender);
		/// <summary>
		/// For OnCommandMsg and OnUpdateUI, the bool is the retval the runtime takes from the call
		/// after checking its HRESULT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool OnCommandMsg([In] int nID);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool OnUpdateUI([In] int nID);
	}
	/// <summary>
	/// Members of this dispatch interface are invoked through IDispatch by DispId. Declaration
	/// order does not matter, but each DispId must match the component's.
	/// </summary>
	[ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE200E6-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface IXSectionData
	{
		/// <summary>
		/// DispId 0xf is 15. SurfaceShape is passed as an IDispatch pointer, and the bool is the
		/// call's result.
		/// </summary>
		[DispId(0xf), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool ComputeCrossSectionProps([MarshalAs(UnmanagedType.IDispatch)] object SurfaceShape);
	}
	/// <summary>
	/// Nine of its thirteen members, DispIds 2 through 10, take an int Type argument, which makes
	/// them parameterized properties. C# allows only one of these per type, the indexer, so the
	/// rest appear as SpecialName get_/set_ method pairs that share one DispId.
	/// </summary>
	[ComImport, Guid("00028F61-0000-0000-C010-001000100046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface ImportSetup
	{
		/// <summary>
		/// Application has no setter, so assigning it does not compile.
		/// </summary>
		[DispId(1)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
			get;
		}
		/// <summary>
		/// IndexerName gives the indexer the metadata name ReplaceLights, while C# callers still
		/// write setup[type]. Both accessors use DispId 2.
		/// </summary>
		[IndexerName("ReplaceLights")]
		[DispId(2)]
		bool this[int Type]
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
			set;
		}
		/// <summary>
		/// get_ReplaceCamera and set_ReplaceCamera form one property at DispId 3: the getter takes
		/// Type, and the setter takes Type plus the new value p1. The same pattern holds through
		/// DispId 10.
		/// </summary>
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
		bool get_ReplaceCamera(int Type);
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
		void set_ReplaceCamera(int Type, bool p1);
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
		bool get_ReplaceBackground(int Type);
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
		void set_ReplaceBackground(int Type, bool p1);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		[DispId(5)]
		bool get_UseSmoothing(int Type);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		void set_UseSmoothing(int Type, bool p1);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6), SpecialName]
		double get_SmoothingAngle(int Type);
		[SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
		void set_SmoothingAngle(int Type, double p1);
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
		int get_Import(int Type);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		[DispId(7)]
		void set_Import(int Type, int p1);
		[DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		double get_CurveTessAngle(int Type);
		[DispId(8), SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void set_CurveTessAngle(int Type, double p1);
		[SpecialName]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
		bool get_ImportColors(int Type);
		[SpecialName]
		[DispId(9)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void set_ImportColors(int Type, bool p1);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(10)]
		bool get_CreateEndcaps(int Type);
		[SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
		void set_CreateEndcaps(int Type, bool p1);
		/// <summary>
		/// DefaultLengthUnit and SheetSize take no Type argument, so C# declares them as ordinary
		/// properties rather than as get_/set_ pairs.
		/// </summary>
		[DispId(11)]
		EyeImportLengthUnit DefaultLengthUnit
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
			set;
		}
		/// <summary>
		/// FontSearchPath also takes no Type. The getter returns a BSTR that the runtime converts
		/// to a managed string.
		/// </summary>
		[DispId(12)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_FontSearchPath();
		/// <summary>
		/// The setter takes the string by ref, marshaled as a BSTR, so whatever the callee leaves
		/// in that BSTR is copied back into the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		[DispId(12)]
		void set_FontSearchPath([MarshalAs(UnmanagedType.BStr)] ref string p0);
		[DispId(13)]
		EyeImportSheetSize SheetSize
		{
			[DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
			set;
		}
	}
	/// <summary>
	/// Instantiating this ComImport class makes the runtime create the COM object registered under
	/// this Guid. Each extern method then forwards to that object. ClassInterfaceType.None means no
	/// class interface is generated for it.
	/// </summary>
	[ComImport, Guid("0002C522-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId), ClassInterface(ClassInterfaceType.None)]
	public class DalraRelClass : IDalraRelApp, DalraRel
	{
		/// <summary>
		/// DispIds here mix hex and decimal: 0xc is 12, 0x18 is 24, 0x1b is 27, 0x1f is 31 and 0x21
		/// is 33. So CreateSurfaceFinish at 13 and CreateAnimationSegment at 14 follow Quit, and
		/// CreateDragAndDropHook at 30 precedes CreateBOMMasterNode at 31.
		/// </summary>
		[DispId(0xc), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Quit();
		/// <summary>
		/// Each Create method returns the new object marshaled from IDispatch. Callers cast it to
		/// an interface or use it late-bound.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object CreateSurfaceFinish();
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object CreateAnimationSegment([In] int Type);
		[DispId(0x18)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object CreateAddOn();
		/// <summary>
		/// InvokeObject sends Class and Method as BSTRs, flags as an int and the two objects as
		/// IDispatch pointers, and returns an int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1b)]
		public virtual extern int InvokeObject([In, MarshalAs(UnmanagedType.BStr)] string Class, [In, MarshalAs(UnmanagedType.BStr)] string Method, [In] int flags, [In, MarshalAs(UnmanagedType.IDispatch)] object Object1, [In, MarshalAs(UnmanagedType.IDispatch)] object Object2);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object CreateDragAndDropHook();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1f)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object CreateBOMMasterNode();
		/// <summary>
		/// get_Server is the getter of a parameterized property. The Optional Server argument is
		/// marshaled as a VARIANT because UnmanagedType.Struct is applied to object, so callers may
		/// leave it out.
		/// </summary>
		[DispId(0x21)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object get_Server([In, Optional, MarshalAs(UnmanagedType.Struct)] object Server);
	}
	/// <summary>
	/// Each property pairs a getter and a setter under one DispId, numbered 1 through 10 in
	/// declaration order. Every setter marks its value [In], so the value is only sent to the
	/// component.
	/// </summary>
	[ComImport, Guid("3DE0500C-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface ItemBubbleDefault
	{
		[DispId(1)]
		bool HasLeader
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
			get;
			[param: In]
			[DispId(1)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
		[DispId(2)]
		bool HasKnee
		{
			[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[param: In]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
			set;
		}
		/// <summary>
		/// StartingDirection, Shape and Fit carry the enum types EyeIBStartDir, EyeIBShape and
		/// EyeIBFit rather than raw integers, so callers pick values from those enums.
		/// </summary>
		[DispId(3)]
		EyeIBStartDir StartingDirection
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
			get;
			[param: In]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
			set;
		}
		[DispId(4)]
		EyeIBShape Shape
		{
			[DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[param: In]
			[DispId(4)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
		/// <summary>
		/// KneeLength, Length and Width are doubles, read and written directly through their
		/// DispIds 5, 6 and 7.
		/// </summary>
		[DispId(5)]
		double KneeLength
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
			get;
			[param: In]
			[DispId(5)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
		[DispId(6)]
		double Length
		{
			[DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[param: In]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
			set;
		}
		[DispId(7)]
		double Width
		{
			[DispId(7)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[param: In]
			[DispId(7)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
		[DispId(8)]
		bool UseDefaultKneeLength
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
			get;
			[param: In]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
			set;
		}
		[DispId(9)]
		bool UseDefaultGeometry
		{
			[DispId(9)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			get;
			[param: In]
			[DispId(9)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
		/// <summary>
		/// Fit, at DispId 10, is the last member. A property added after it needs the DispId the
		/// component assigns, not simply the next number.
		/// </summary>
		[DispId(10)]
		EyeIBFit Fit
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
			get;
			[param: In]
			[DispId(10)]
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			set;
		}
	}
}
