/*
 * Describes what lies under the pointer during a drag and drop: the hit shape path, hit
 * classification, hit point and normal, the page, mouse button and modifier key state, and the
 * tree shapes involved. Every member reads state except NotificationObject and DropMethod, which
 * can also be written. Point and normal components are each fetched by an integer ShapePathIndex
 * passed with the call. GetFastenerParent is the one method that hands back a second result
 * through an out parameter.
 */
namespace DordaTra
{

    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport(), Guid("3DE04010-922D-11CF-AC2E-00A024581E5C"), TypeLibType(0x1000), InterfaceType(2)]
    public interface DragDropHook
    {
        /// <summary>
        /// The shape path arrives as an untyped IDispatch object and has to be cast before its
        /// members can be used.
        /// </summary>
        [DispId(1)]
        object ShapePath { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(2)]
        EyeSpecialHitPointTypes SpecialHitPointType { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(3)]
        EyeHitResultTypes HitResultType { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(4)]
        EyeHitElementTypes HitElementType { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(5)]
        object HitElement { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Both strings cross as BSTRs in each direction. These two are the only settable members
        /// of this interface.
        /// </summary>
        [DispId(6)]
        string NotificationObject { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(7)]
        string DropMethod { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// The X coordinate is declared as an indexer named HitPointX, so it is read as
        /// hook[index]. Y and Z below are plain get_ methods, and all three take the same
        /// ShapePathIndex argument.
        /// </summary>
        [IndexerName("HitPointX")]
        [DispId(8)]
        double this[[In] int ShapePathIndex] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// SpecialName and the get_ prefix mark these as parameterized property getters, but C#
        /// calls them as ordinary methods, for example get_HitPointY(0).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(9)]
        double get_HitPointY([In] int ShapePathIndex);
        [DispId(10)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double get_HitPointZ([In] int ShapePathIndex);
        /// <summary>
        /// The normal components follow the same per-index pattern as the hit point, one call per
        /// axis.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(11)]
        double get_HitNormalX([In] int ShapePathIndex);
        [DispId(12)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double get_HitNormalY([In] int ShapePathIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(13)]
        double get_HitNormalZ([In] int ShapePathIndex);
        [DispId(14)]
        object Page { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(15)]
        object Application { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Each button and modifier is a separate boolean, so holding Shift and Control together
        /// reads as two true values.
        /// </summary>
        [DispId(0x10)]
        bool LeftButtonDown { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(0x11)]
        bool RightButtonDown { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(0x12)]
        bool ShiftPressed { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(0x13)]
        bool ControlPressed { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(20)]
        bool AltPressed { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// HitTreeShape and DroppedTreeShape are separate IDispatch objects, one for the shape that
        /// was hit and one for the dropped shape.
        /// </summary>
        [DispId(0x15)]
        object HitTreeShape { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0x16)]
        object DroppedTreeShape { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0x17)]
        bool HitShapeSelected { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// Returns the fastener parent as IDispatch and, through the out parameter, a VARIANT named
        /// MatrixArray, which the caller must unwrap to reach its contents.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x18)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetFastenerParent([MarshalAs(UnmanagedType.Struct)] out object MatrixArray);
    }
}
