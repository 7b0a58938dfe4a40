/*
 * Declares a COM dispatch collection of drawing elements with its owning application, a Count, a
 * default Item accessor at DispId 0, and a Remove method.
 */
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	[ComImport, Guid("3de04023-922d-11cf-ac2e-00a024581e5c"), DefaultMember("Item"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface Elements
	{
		[DispId(1)]
		object Application
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(1)] get;
		}

		[DispId(2)]
		int Count
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(2)] get;
		}

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(0)]
		object Item([In] int Index);
		/// <summary>
		/// Remove takes its argument as a VARIANT, so any boxed value or COM object can be passed.
		/// How that value is matched to an element is decided by the server.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
		void Remove([MarshalAs(UnmanagedType.Struct), In] object Element);
	}
}
