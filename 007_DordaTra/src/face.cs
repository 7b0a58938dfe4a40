	/*
	 * Declares the managed view of an existing COM dispatch interface for a single face, so calls
	 * are routed through IDispatch by DispId rather than implemented in .NET. Polygonal mesh and
	 * finish can be read and written, while parent, application and index can only be read, and
	 * adjacency to another face is tested by passing that face as a VARIANT.
	 */
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
namespace DordaTra
{
    /// <summary>
    /// The GUID must equal the interface ID the COM server registers, or the cast fails.
    /// </summary>
    [Guid("7A0A66A0-99EB-11CF-B2F0-0020AFD83F7D")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface face
    {
        [DispId(1)]
        object PolygonalMesh
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1)]
            set;
        }
        [DispId(2)]
        object Finish
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(2)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(2)]
            set;
        }
        [DispId(3)]
        object Parent
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(3)]
            get;
        }
        [DispId(4)]
        object Application
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(4)]
            get;
        }
        [DispId(5)]
        int Index
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(5)]
            get;
        }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        bool IsFaceAdjacent([MarshalAs(UnmanagedType.Struct)] object face);
    }
}
