/*
 * Declares a late-bound COM dispatch interface for an edge, with read-only geometry values: a
 * geometry type, a point, a direction, a major axis, a radius ratio and a major radius. It also
 * exposes pick state and an integer id. None of the getters has a managed body. The runtime
 * forwards each call through IDispatch using the member's DispId, so the numbers, not the names or
 * their order, tie each property to the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	/// <summary>
	/// ComImport with this Guid binds the interface to an existing COM type. InterfaceIsIDispatch
	/// means every call is dispatched by DispId rather than through a vtable slot.
	/// </summary>
	[ComImport, Guid("3de04012-922d-11cf-ac2e-00a024581e5c"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface EdgeSolid
	{
		[DispId(1)]
		EyeGeometryTypes GeometryType
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(1)] get;
		}

		[DispId(2)]
		double PointX
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(2)] get;
		}

		[DispId(3)]
		double PointY
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(3)] get;
		}

		[DispId(4)]
		double PointZ
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(4)] get;
		}

		[DispId(5)]
		double DirectionX
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(5)] get;
		}

		[DispId(6)]
		double DirectionY
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(6)] get;
		}

		[DispId(7)]
		double DirectionZ
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(7)] get;
		}

		[DispId(8)]
		double MajorAxisX
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(8)] get;
		}

		[DispId(9)]
		double MajorAxisY
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(9)] get;
		}

		[DispId(10)]
		double MajorAxisZ
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(10)] get;
		}

		[DispId(11)]
		double RadiusRatio
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(11)] get;
		}

		[DispId(12)]
		double MajorRadius
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(12)] get;
		}

		/// <summary>
		/// This indexer is exposed as a property named Part. Its single argument is marshalled as a
		/// VARIANT and marked optional for COM callers. The result comes back as an IDispatch that
		/// the caller must cast to a concrete interface.
		/// </summary>
		[IndexerName("Part"), DispId(13)]
		object this[[In, Optional, MarshalAs(UnmanagedType.Struct)] object TreeShape]
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(14)]
		bool Picked
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(14)] get;
		}

		[DispId(15)]
		double PickPointX
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(15)] get;
		}

		/// <summary>
		/// DispIds 0x10 to 0x12 are 16 to 18 in decimal, continuing the run that ends with
		/// PickPointX at 15.
		/// </summary>
		[DispId(0x10)]
		double PickPointY
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x10)] get;
		}

		[DispId(0x11)]
		double PickPointZ
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x11)] get;
		}

		[DispId(0x12)]
		int PersID
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x12)] get;
		}
	}
}
