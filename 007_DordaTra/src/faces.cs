	/*
	 * Declares the managed view of an existing COM dispatch interface for a collection of faces,
	 * with every member dispatched by DispId to the COM object. Count, application and parent are
	 * read-only; faces are created with a flag value, removed by index, looked up with eight
	 * VARIANT arguments, and tested for membership as IDispatch objects.
	 */
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;

namespace DordaTra
{
    [Guid("6F8632A0-9774-11CF-B2F0-0020AFD83F7D")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface faces
    {
        [DispId(1)]
        int Count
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
        [DispId(3)]
        object Parent
        {
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// Returns the new face as an IDispatch reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add(int flags);
        /// <summary>
        /// The int result is marshaled as an SCODE error value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Error)]
        int Remove(int Index);
        /// <summary>
        /// Every argument is marshaled as a VARIANT, and the eight must follow the COM method's
        /// parameter order.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([MarshalAs(UnmanagedType.Struct)] object Index, [MarshalAs(UnmanagedType.Struct)] object Y, [MarshalAs(UnmanagedType.Struct)] object Z, [MarshalAs(UnmanagedType.Struct)] object VecX, [MarshalAs(UnmanagedType.Struct)] object VecY, [MarshalAs(UnmanagedType.Struct)] object VecZ, [MarshalAs(UnmanagedType.Struct)] object MinDistance, [MarshalAs(UnmanagedType.Struct)] object DistanceToFace);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        bool IsMember([MarshalAs(UnmanagedType.IDispatch)] object face);
    }
}
