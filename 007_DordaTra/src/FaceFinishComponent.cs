/*
 * Declares a late-bound COM dispatch interface through which managed code reads and writes a
 * finish value for a face at a given point. Each member is invoked through IDispatch by its
 * DispId, and the runtime supplies the bodies. Changing a DispId therefore breaks the call, while
 * renaming a member does not. The SurfaceFinish getter and setter take the point as three doubles
 * and u, v and w as VARIANT arguments. Application, Shape, Type and the Variable indexer use ids
 * 0x10001 to 0x10004, the same ids FacetComponent uses.
 */
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    /// <summary>
    /// The Guid is the interface id that a cast from a COM object asks for, so it has to match the
    /// server's.
    /// </summary>
    [ComImport, Guid("00028F61-0000-0000-C000-020000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface FaceFinishComponent
    {
        [DispId(0x10001)]
        object Application { [DispId(0x10001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// C# cannot declare a named property with six parameters, so the getter and setter are
        /// written as explicit SpecialName methods that share DispId 1.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object get_SurfaceFinish(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object u, [MarshalAs(UnmanagedType.Struct)] object v, [MarshalAs(UnmanagedType.Struct)] object w);
        /// <summary>
        /// p6 is the value to store, sent as an IDispatch pointer; the six arguments before it are
        /// the same as the getter's.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1), SpecialName]
        void set_SurfaceFinish(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object u, [MarshalAs(UnmanagedType.Struct)] object v, [MarshalAs(UnmanagedType.Struct)] object w, [MarshalAs(UnmanagedType.IDispatch)] object p6);

        [DispId(0x10002)]
        object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(2)]
        object FacetComponent { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// IndexerName exposes this indexer as Variable; Type and Index go as VARIANTs, and the
        /// result and assigned value go as IDispatch pointers.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10003)] get; }
    }
}
