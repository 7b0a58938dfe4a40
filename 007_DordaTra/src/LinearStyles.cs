/*
 * Declares the dispatch interface for a collection of dispatch objects. The collection can be
 * counted, indexed, enumerated, added to and removed from, and it exposes an ActiveStyle that can
 * be read or set. It extends IEnumerable and maps GetEnumerator to the COM enumerator, so a
 * foreach over it walks the COM collection. DefaultMember names Item as the default member.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LinearStyles.
    /// </summary>
    [ComImport]
	[Guid("3DE00004-922D-11CF-AC2E-00A024581E5C")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[DefaultMember("Item")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LinearStyles : System.Collections.IEnumerable
	{
    	
		# region LinearStyles Properties
		[DispId(0x00000001)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000001)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(0x00000003)]
		object Parent
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000003)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		/// <summary>
		/// _Parent has only a setter, is FRestricted, and takes a bare IUnknown. It cannot be read
		/// back through this interface.
		/// </summary>
		[DispId(0x00000004)]
		object _Parent
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[TypeLibFunc(TypeLibFuncFlags.FRestricted)] [DispId(0x00000004)]
			[param: In, MarshalAs(UnmanagedType.IUnknown)]
			set;
		}

		[DispId(0x00000005)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000005)]
			get;
		}

		[DispId(0x00000006)]
		object ActiveStyle
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000006)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000006)]
			[param: In, MarshalAs(UnmanagedType.IDispatch)]
			set;
		}
		# endregion
    	
		# region LinearStyles Methods

		/// <summary>
		/// DispId 0 makes Item the dispatch default value, matching DefaultMember. Index is passed
		/// as a VARIANT, so any value that marshals to a VARIANT can be given, and the COM object
		/// decides how to interpret it.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item([In][MarshalAs(UnmanagedType.Struct)] object Index);

		/// <summary>
		/// DispId -4 is the standard new-enum member. The custom marshaler wraps the returned
		/// IEnumVARIANT as an IEnumerator, and new hides the inherited IEnumerable.GetEnumerator
		/// behind this marshaled version.
		/// </summary>
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[TypeLibFunc(64)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		new System.Collections.IEnumerator GetEnumerator();

		/// <summary>
		/// Add takes a BSTR name, an int color and a double width, and returns the new element as
		/// an IDispatch reference. Remove takes the same VARIANT kind of Index as Item.
		/// </summary>
		[DispId(0x00000032)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add([In][MarshalAs(UnmanagedType.BStr)] string Name, [In] int Color, [In] double Width);

		[DispId(0x00000033)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Remove([In] [MarshalAs(UnmanagedType.Struct)] object Index);
   		# endregion
   	}
}
