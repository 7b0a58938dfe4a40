/*
 * Declares a late-bound COM dispatch interface with four read-only properties and a two-argument
 * indexer. Each call goes through IDispatch using the DispId on the member, so the .NET names
 * matter only to C# callers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra 
{
	#pragma warning disable 1591
	
	// Begin Dispatch Interface Declarations --------------------------------------

    /// <summary>
    /// Interface LightComponent.
    /// </summary>
    [ComImport]
	[Guid("00028F61-0000-0000-C000-100050000046")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface LightComponent
	{
    	
		# region LightComponent Properties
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
		/// LightType uses DispId 1, while Application, Shape, Type and the indexer use 0x10001 and
		/// up. These ids, not the property names, select which member of the COM object answers.
		/// </summary>
		[DispId(1)]
		System.Int32 LightType
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1)]
			get;
		}
		# endregion
    	
		# region LightComponent Methods

		/// <summary>
		/// The indexer takes two VARIANT arguments (MarshalAs Struct) and appears to other .NET
		/// languages under the name Variable. Its get returns an IDispatch reference and its set
		/// accepts one.
		/// </summary>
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
