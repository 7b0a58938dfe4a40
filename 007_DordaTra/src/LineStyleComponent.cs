/*
 * Declares a dispatch interface with the same three read-only properties and two-argument indexer
 * at the same DispIds as LightComponent, plus two read-write integer properties, Pattern and
 * Color, at DispIds 1 and 2. Calls are resolved by DispId through IDispatch, so editing a DispId
 * here points the member at a different part of the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LineStyleComponent.
    /// </summary>
    [ComImport]
	[Guid("00028F61-0000-0000-C000-000000000048")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LineStyleComponent
	{
    	
		# region LineStyleComponent Properties
		[DispId(0x10001)]
		object Application
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0x10001)]
			get;
		}

		[DispId(0x10002)]
		object Shape
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0x10002)]
			get;
		}

		[DispId(0x10003)]
		System.Int32 Type
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0x10003)]
			get;
		}

		/// <summary>
		/// Pattern and Color are the only writable members here. A value assigned from C# is passed
		/// straight to the COM object's property put for that DispId, since an interface holds no
		/// .NET-side check.
		/// </summary>
		[DispId(1)]
		System.Int32 Pattern
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1)]
			set;
		}

		[DispId(2)]
		System.Int32 Color
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(2)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(2)]
			set;
		}
		# endregion
    	
		# region LineStyleComponent Methods

		[DispId(0x10004)]
		[IndexerName("Variable")]
		object this[
				[MarshalAs(UnmanagedType.Struct)]  object Type
				,
				[MarshalAs(UnmanagedType.Struct)]  object Index
		]
		{
			[DispId(0x10004)]
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
			[param: MarshalAs(UnmanagedType.IDispatch)]
			[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
			[DispId(0x10004)]
			set;
		}
   		# endregion
   	}
}
