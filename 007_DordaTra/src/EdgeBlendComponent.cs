/*
 * A dispatch interface for an edge blend component. It reports its application, shape and integer
 * type, and it reads and writes objects through an indexer keyed by two VARIANT arguments. It also
 * adds an edge from three coordinates plus three further VARIANT arguments.
 */
namespace DordaTra
{

    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport(), Guid("00028F61-0000-0000-C000-000000300046"), TypeLibType(0x1000), InterfaceType(2)]
    public interface EdgeBlendComponent
    {
        [DispId(0x10001)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// The indexer's Type parameter is a VARIANT argument of its own, separate from the Type
        /// property above. The getter returns an IDispatch object and the setter takes one.
        /// </summary>
        [DispId(0x10004)]
        [IndexerName("Variable")]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        /// <summary>
        /// X, Y and Z go across as doubles, while u, v and w are VARIANTs, which leaves their types
        /// to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void AddEdge(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object u, [MarshalAs(UnmanagedType.Struct)] object v, [MarshalAs(UnmanagedType.Struct)] object w);
    }
}
