/*
 * Declares a read-only COM dispatch interface that reports a face's geometry as separate doubles:
 * a reference point, a normal, a major axis, a radius ratio and two radii, plus a pick flag and
 * pick point. Each value is its own IDispatch call by DispId, so a full vector takes three calls.
 * Geometry type comes back as an EyeGeometryTypes value. The Part indexer returns a further
 * dispatch object for an optional argument, and PersID gives an integer id. No member has a
 * setter.
 */
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    [ComImport, Guid("3DE04014-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface FaceSolid
    {
        /// <summary>
        /// The result is typed as EyeGeometryTypes, so a code outside that enum's named members
        /// still converts without error and must be checked by the caller.
        /// </summary>
        [DispId(1)]
        EyeGeometryTypes GeometryType { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }

        /// <summary>
        /// PointX, PointY and PointZ are three separate dispatch calls, so a caller building one
        /// point makes all three.
        /// </summary>
        [DispId(2)]
        double PointX { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }

        [DispId(3)]
        double PointY { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }

        [DispId(4)]
        double PointZ { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)] get; }

        [DispId(5)]
        double NormalX { [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(6)]
        double NormalY { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)] get; }

        [DispId(7)]
        double NormalZ { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)] get; }

        [DispId(8)]
        double MajorAxisX { [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(9)]
        double MajorAxisY { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)] get; }

        [DispId(10)]
        double MajorAxisZ { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)] get; }

        /// <summary>
        /// RadiusRatio, MajorRadius and MinorRadius are independent getters, and the interface
        /// computes nothing from them; every value comes from the server.
        /// </summary>
        [DispId(11)]
        double RadiusRatio { [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(12)]
        double MajorRadius { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)] get; }

        [DispId(13)]
        double MinorRadius { [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// IndexerName exposes this as Part. TreeShape is marked Optional and sent as a VARIANT,
        /// and the result is returned as an IDispatch object.
        /// </summary>
        [IndexerName("Part"), DispId(14)]
        object this[[Optional, In, MarshalAs(UnmanagedType.Struct)] object TreeShape] { [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Picked is a bool read through dispatch; the PickPoint getters that follow continue the
        /// numbering at 0x10 to 0x12.
        /// </summary>
        [DispId(15)]
        bool Picked { [DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x10)]
        double PickPointX { [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x11)]
        double PickPointY { [DispId(0x11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        [DispId(0x12)]
        double PickPointZ { [DispId(0x12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// PersID is a plain int getter at 0x13, the last id in this interface's run starting from
        /// 1.
        /// </summary>
        [DispId(0x13)]
        int PersID { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x13)] get; }
    }
}
