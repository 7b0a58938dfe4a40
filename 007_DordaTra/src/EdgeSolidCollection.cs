/*
 * Declares a COM dispatch collection of edge objects with a Count and an Item accessor. DispId 0
 * marks Item as the default member, so late-bound callers can index the collection directly.
 */
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	[ComImport, Guid("3de0401f-922d-11cf-ac2e-00a024581e5c"), DefaultMember("Item"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface EdgeSolidCollection
	{
		[DispId(1)]
		int Count
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(1)] get;
		}

		/// <summary>
		/// Item returns an untyped IDispatch, so the caller must cast each element. The valid Index
		/// range is decided by the server.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)]
		[DispId(0)]
		object Item([In] int Index);
	}
}
