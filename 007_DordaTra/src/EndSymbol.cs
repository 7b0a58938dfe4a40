/*
 * Declares a COM dispatch interface for an end symbol whose width, length, size factor, symbol
 * type and fill flag can each be read and written. Each getter and setter pair shares one DispId,
 * and IDispatch tells a property get from a put by the invoke kind, not by a separate id.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
	[ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3de00008-922d-11cf-ac2e-00a024581e5c")]
	public interface EndSymbol
	{
		[DispId(1)]
		double Width
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(1)] get;
			// [param: In] on the setter marks the assigned value as passed only into the server;
			// nothing is copied back.
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
			[param: In]
			set;
		}

		[DispId(2)]
		double Length
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(2)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
			[param: In]
			set;
		}

		[DispId(3)]
		double SizeFactor
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(3)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
			[param: In]
			set;
		}

		/// <summary>
		/// Type is an enum, so it crosses the COM boundary as its underlying integer value.
		/// </summary>
		[DispId(4)]
		EyeEndSymbolType Type
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(4)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
			[param: In]
			set;
		}

		[DispId(5)]
		bool IsFilled
		{
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(5)] get;
			[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
			[param: In]
			set;
		}
	}
}
