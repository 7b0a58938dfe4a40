/*
 * Declares the dispatch interface for one style object: identity and ownership properties, drawing
 * attributes (color, width, end and join conditions, corner tidying), two read-only symbol
 * objects, and a list of gap values. Every member carries MethodImplOptions.PreserveSig and is
 * invoked through IDispatch by its DispId. Gaps can be handled one at a time by index through
 * GetGap and SetGap, or as a whole array through SetGaps and GetGaps. GapCount reports how many
 * gaps there are.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LinearStyle.
    /// </summary>
    [ComImport]
	[Guid("3DE2D027-922D-11CF-AC2E-00A024581E5C")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LinearStyle
	{
    	
		# region LinearStyle Properties
		[DispId(0x00000001)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000001)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		/// <summary>
		/// Index and Type are read-only. Name can also be set, and it is marshaled as a BSTR in
		/// both directions.
		/// </summary>
		[DispId(0x00000002)]
		int Index
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000002)]
			get;
		}

		[DispId(0x00000003)]
		string Name
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000003)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000003)]
			[param: In, MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(0x00000004)]
		object Parent
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000004)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(0x00000005)]
		EyeObjectType Type
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000005)]
			get;
		}

		/// <summary>
		/// ID and Owner are flagged FRestricted in the type library, which marks them as not meant
		/// for macro-language clients. From C# they can still be read and written, with Owner
		/// marshaled as a bare IUnknown rather than IDispatch.
		/// </summary>
		[DispId(0x00000007)]
		int ID
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[TypeLibFunc(TypeLibFuncFlags.FRestricted)] [DispId(0x00000007)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[TypeLibFunc(TypeLibFuncFlags.FRestricted)] [DispId(0x00000007)]
			[param: In]
			set;
		}

		[DispId(0x0000000A)]
		object Owner
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[TypeLibFunc(TypeLibFuncFlags.FRestricted)] [DispId(0x0000000A)]
			[return: MarshalAs(UnmanagedType.IUnknown)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[TypeLibFunc(TypeLibFuncFlags.FRestricted)] [DispId(0x0000000A)]
			[param: In, MarshalAs(UnmanagedType.IUnknown)]
			set;
		}

		/// <summary>
		/// IsUsed and IsOverride are read-only flags reported by the COM object. No member of this
		/// interface sets them.
		/// </summary>
		[DispId(0x00000065)]
		bool IsUsed
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000065)]
			get;
		}

		[DispId(0x00000066)]
		bool IsOverride
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000066)]
			get;
		}

		[DispId(0x00000067)]
		string Description
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000067)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000067)]
			[param: In, MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(0x000000C9)]
		int Color
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000C9)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000C9)]
			[param: In]
			set;
		}

		[DispId(0x000000CA)]
		double Width
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CA)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CA)]
			[param: In]
			set;
		}

		/// <summary>
		/// GapCount has no setter. Among this interface's members, only SetGaps takes a count of
		/// gaps.
		/// </summary>
		[DispId(0x000000CB)]
		int GapCount
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CB)]
			get;
		}

		[DispId(0x000000CC)]
		EyeStyleEndCondition EndCondition
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CC)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CC)]
			[param: In]
			set;
		}

		[DispId(0x000000CD)]
		EyeStyleJoinCondition JoinCondition
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CD)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CD)]
			[param: In]
			set;
		}

		[DispId(0x000000CE)]
		bool TidyCorners
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CE)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CE)]
			[param: In]
			set;
		}

		/// <summary>
		/// StartSymbol and EndSymbol have no setters. Each returns an IDispatch reference, which
		/// the caller must use late-bound or cast to a matching interface.
		/// </summary>
		[DispId(0x000000CF)]
		object StartSymbol
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000CF)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(0x000000D0)]
		object EndSymbol
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x000000D0)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}
		# endregion
    	
		# region LinearStyle Methods

		/// <summary>
		/// GetGap returns one gap value as a double, and SetGap writes one. Both take an integer
		/// Index that is passed unchanged to the COM object, with no range check on the .NET side.
		/// </summary>
		[DispId(0x000000FA)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		double GetGap([In] int  Index);

		[DispId(0x000000FB)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void SetGap([In] int  Index, [In] double  gapValue);

		/// <summary>
		/// SetGaps takes Count separately from the Gaps array, and nothing on this side checks that
		/// Count equals Gaps.Length. GetGaps returns both through out parameters, so the caller
		/// gets the count and the array from the same call.
		/// </summary>
		[DispId(0x000000FC)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void SetGaps([In] int  Count, [In] double[] Gaps);

		[DispId(0x000000FD)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void GetGaps(out int  Count, out double[] Gaps);
   		# endregion
   	}
}
