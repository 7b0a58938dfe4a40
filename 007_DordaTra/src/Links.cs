/*
 * Declares a dispatch interface with three read-only properties and three methods, all called
 * through IDispatch by DispId. Unlike LinearStyles and LinkedPages, Item here uses DispId 3 rather
 * than 0, and the type has no DefaultMember attribute, so this interface declares no default
 * member.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface Links.
    /// </summary>
    [ComImport]
	[Guid("00028FD2-0000-0000-C000-000000000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface Links
	{
    	
		# region Links Properties

		[DispId(1)]
		System.Int32 Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1)]
			get;
		}

		[DispId(2)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(2)]
			get;
		}

		[DispId(5)]
		object Parent
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(5)]
			get;
		}
		# endregion
    	
		# region Links Methods

		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		object Item(System.Int32  Index);

		/// <summary>
		/// IsMember takes a Shape as an IDispatch reference and returns a bool. Export passes
		/// filename as a BSTR and format as a raw Int32, which is forwarded unchanged.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		bool IsMember([MarshalAs(UnmanagedType.IDispatch)] object Shape);

		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		void Export([MarshalAs(UnmanagedType.BStr)] System.String filename, System.Int32 format);
		# endregion
   	}
}
