/*
 * Declares a COM dispatch interface for a drawing element. It reports its owning application and
 * element type and returns components through an indexed property. It also reads or writes a data
 * object keyed by a GUID string and a master flag.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	[ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3de04025-922d-11cf-ac2e-00a024581e5c")]
	public interface Element
	{
		[DispId(1)]
		object Application
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(1)] get;
		}

		[DispId(2)]
		EyeDrawingElementTypes Type
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(2)] get;
		}

		/// <summary>
		/// This C# indexer is exposed under the name Components. The optional Type argument travels
		/// as a VARIANT, and the result is an IDispatch the caller must cast.
		/// </summary>
		[IndexerName("Components"), DispId(3)]
		object this[[In, Optional, MarshalAs(UnmanagedType.Struct)] object Type]
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		/// <summary>
		/// get_DataObject and set_DataObject share DispId 4 and are marked SpecialName, so together
		/// they form one parameterized property. The setter's last argument, p2, is the value being
		/// stored and is passed as IDispatch.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName] [return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(4)]
		object get_DataObject([MarshalAs(UnmanagedType.BStr), In] string ObjectGUID, [In] bool IsMaster);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(4)]
		void set_DataObject([MarshalAs(UnmanagedType.BStr), In] string ObjectGUID, [In] bool IsMaster, [MarshalAs(UnmanagedType.IDispatch), In] object p2);
	}
}
