/*
 * Declares a dispatch interface with four read-only properties and two bool-returning methods, all
 * called through IDispatch by DispId with PreserveSig set. Page returns an IDispatch reference and
 * Loaded returns a flag. LoadPage and ChangeSource are the only methods, and ChangeSource takes a
 * new FullName string and a ValidateSource flag.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LinkedPage.
    /// </summary>
    [ComImport]
	[Guid("3DE05030-922D-11CF-AC2E-00A024581E5C")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LinkedPage
	{
    	
		# region LinkedPage Properties
		[DispId(0x00000001)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000001)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(0x00000002)]
		string FullName
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000002)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		[DispId(0x00000003)]
		bool Loaded
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000003)]
			get;
		}

		[DispId(0x00000004)]
		object Page
		{
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)] [DispId(0x00000004)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}
		# endregion
    	
		# region LinkedPage Methods

		[DispId(0x00000005)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		bool LoadPage();

		/// <summary>
		/// FullName is marshaled as a BSTR and ValidateSource as a plain bool. The bool result is
		/// whatever the COM object returns, so a false result reaches the caller as a value, not as
		/// an exception.
		/// </summary>
		[DispId(0x00000006)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		bool ChangeSource([In][MarshalAs(UnmanagedType.BStr)] string  FullName, [In] bool  ValidateSource);
   		# endregion
   	}
}
