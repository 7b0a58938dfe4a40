/*
 * Declares a read-only dispatch collection with an element count and an Item method. Item is
 * marked as the default member through both DefaultMember and DispId 0.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LinkedPages.
    /// </summary>
    [ComImport]
	[Guid("3DE05032-922D-11CF-AC2E-00A024581E5C")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[DefaultMember("Item")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LinkedPages
	{
    	
		# region LinkedPages Properties
		[DispId(0x00000001)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000001)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(0x00000002)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000002)]
			get;
		}
		# endregion
    	
		# region LinkedPages Methods

		/// <summary>
		/// Unlike LinearStyles.Item, Index here is a plain int rather than a VARIANT, so only
		/// integer positions can be passed. The interface does not extend IEnumerable, so it cannot
		/// be walked with foreach.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Item([In] int  Index);
   		# endregion
   	}
}
