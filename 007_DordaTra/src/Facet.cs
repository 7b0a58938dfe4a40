/*
 * Declares a COM dispatch interface for a planar facet, with four plane coefficients, an outline
 * count, and methods to add or fetch an outline. PlaneA through PlaneD are four separate calls.
 * Outlines are reached through AddOutline or through Outline with an index, and both return
 * IDispatch objects.
 */
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    [ComImport, Guid("14207926-9F7B-11CF-B2F0-0020AFD83F7D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Facet
    {
        [DispId(1)]
        object Application { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }

        /// <summary>
        /// PlaneA to PlaneD are four separate doubles read one call at a time; nothing here
        /// combines them.
        /// </summary>
        [DispId(3)]
        double PlaneA { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(4)]
        double PlaneB { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(5)]
        double PlaneC { [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(6)]
        double PlaneD { [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(7)]
        int NumberOfOutlines { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)] get; }

        /// <summary>
        /// The last argument goes as a VARIANT, and the new outline comes back as an IDispatch
        /// object.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddOutline([MarshalAs(UnmanagedType.Struct)] object last);

        /// <summary>
        /// Index is a plain int, unlike AddOutline's VARIANT argument, and the interface does not
        /// fix its base.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Outline(int Index);
    }
}
