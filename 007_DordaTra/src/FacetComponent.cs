/*
 * Declares a COM dispatch interface for a component that holds faces and can create a polygonal
 * mesh. Its Application, Shape, Type and Variable members reuse ids 0x10001 to 0x10004, the same
 * ids as on FaceFinishComponent. faces and CreatePolygonalMesh use the low ids 1 and 2.
 */
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    [ComImport, Guid("00028F61-0000-0000-C002-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface FacetComponent
    {
        [DispId(0x10001)]
        object Application { [DispId(0x10001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Type is sent as an int, and the mesh comes back as an IDispatch object.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreatePolygonalMesh(int Type);

        [DispId(0x10002)]
        object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10003)] get; }

        /// <summary>
        /// The name faces is lower-case, but the call binds by DispId 1, so its case has no effect
        /// on the COM side.
        /// </summary>
        [DispId(1)]
        object faces { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Same shape as FaceFinishComponent's Variable indexer, with two VARIANT keys and an
        /// IDispatch value in both directions.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
    }
}
