/*
 * Declares five COM dispatch interfaces through which managed code calls objects of an external
 * COM server: an extrude component, an extrude shape, a form component, a part component and a
 * segment. None of them holds logic. Each member call is sent through IDispatch::Invoke under its
 * DispId, so the numbers, not the C# names, must match what the server expects. A managed object
 * is obtained by casting a COM object to one of these types, which uses the interface's Guid as
 * the requested IID. Most values cross as VARIANTs or IDispatch pointers, typed here as object.
 */
namespace DordaTra
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because the interface is declared InterfaceIsIDispatch, the runtime does not call through a
    /// vtable. Each call is looked up by DispId and made through Invoke, so reordering members here
    /// changes nothing, but changing a DispId sends the call to a different server member.
    /// </summary>
    [ComImport, Guid("00028F05-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface SMExtrudeComponent
    {
        /// <summary>
        /// Shape, Type and the Variable indexer use the 0x10002 to 0x10004 DispIds, which are also
        /// repeated on the form and part component interfaces. The same DispIds therefore serve all
        /// three component types.
        /// </summary>
        [DispId(0x10002)] object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)] int Type { [DispId(0x10003), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// A getter and a setter share one DispId. Invoke tells them apart by the property-get or
        /// property-put flag, so both accessors must keep the same number.
        /// </summary>
        [DispId(2)] object CurrentToolParams { [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)] bool TableUsed { [DispId(3), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(5)] int RowIndex { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] set; }
        [DispId(6)] int TableID { [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] get; [DispId(6), MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// IndexerName only renames the hidden property behind the C# indexer to Variable, for
        /// reflection and other languages. C# callers still write component[type, index]. Both keys
        /// travel as VARIANTs, so any boxed value can be passed, and the getter returns an
        /// IDispatch object or accepts one on set.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        /// <summary>
        /// GetVBDimTable and IsTableAvailable are declared void, so whatever the server returns
        /// from them is not visible through this interface.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetVBDimTable();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void IsTableAvailable();
    }

    /// <summary>
    /// The extrude shape interface uses DispIds 1 to 0x1c for its general shape members and 0x3e8
    /// for Initialize, and only those numbers connect each member to the server.
    /// </summary>
    [ComImport, Guid("00028F23-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface SMExtrudeShape
    {
        [DispId(1)] object Application { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(2)] object Parent { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; }
        [DispId(3)] int Type { [DispId(3), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(5)] string Name { [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] set; }
        [DispId(6)] bool AutoUpdate { [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] set; }
        [DispId(9)] object AnalysisData { [DispId(9), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(10)] int SystemID { [DispId(10), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(10)] set; }
        [DispId(11)] string SystemName { [MethodImpl(MethodImplOptions.InternalCall), DispId(11)] get; }
        [DispId(15)] bool PhysicalSize { [DispId(15), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(15)] set; }
        [DispId(0x10)] bool CanInstance { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10)] set; }
        [DispId(0x11)] bool AuthoredState { [DispId(0x11), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x11), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x12)] object BoundingBox { [DispId(0x12), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x13)] int Dimensionality { [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(20)] bool IsPureFacet { [DispId(20), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(30)] bool Suppressed { [DispId(30), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(30)] set; }
        /// <summary>
        /// The Components indexer is read-only and takes an integer type code. It hands back
        /// whatever dispatch object the server returns, so callers must cast the result themselves.
        /// </summary>
        [IndexerName("Components"), DispId(0x22)]
        object this[int Type] { [DispId(0x22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object Copy([MarshalAs(UnmanagedType.Struct)] object Copy);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        void Update();
        /// <summary>
        /// get_Links is a parameterized property getter written as a plain method marked
        /// SpecialName, because C# cannot declare a named property that takes an argument. Callers
        /// invoke it as a method and pass SameComponent as a VARIANT.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [SpecialName, DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object get_Links([MarshalAs(UnmanagedType.Struct)] object SameComponent);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        void ResetSizeBox();
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Export([MarshalAs(UnmanagedType.BStr)] string filename, int format);
        /// <summary>
        /// UseParentsTranform is not marked Optional, so C# callers must always pass a value for
        /// it. It is marshaled as a VARIANT, whatever boxed type is supplied.
        /// </summary>
        [DispId(0x15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Shift(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object UseParentsTranform);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x16)]
        void Rotate(int axis, double Angle);
        /// <summary>
        /// The three direction components are passed by reference, so the caller supplies variables
        /// that the call writes the normal's values into.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x17)]
        void GetNormal(ref double XDir, ref double YDir, ref double ZDir);
        [DispId(0x18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void RealignAnchor();
        [DispId(0x19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void MoveUpShapeTree();
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Unlink();
        /// <summary>
        /// All seven arguments are by-reference doubles, so the point and rotation values come back
        /// through the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1b)]
        void GetPointTransformUp(ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        /// <summary>
        /// ChildShape is passed as an IDispatch pointer, so it must be a COM dispatch object such
        /// as another shape from this server. The seven doubles follow the same by-reference
        /// pattern as GetPointTransformUp.
        /// </summary>
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetPointTransformDown([MarshalAs(UnmanagedType.IDispatch)] object ChildShape, ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        /// <summary>
        /// ShapeType is a managed type outside this interface. Its value is sent as the argument
        /// under DispId 0x3e8, and the call's boolean result comes back to the caller.
        /// </summary>
        [DispId(0x3e8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Initialize(EyeSheetMetalShapeType ShapeType);
    }

    /// <summary>
    /// The form component repeats the extrude component's members and DispIds, adding Direction (7)
    /// and a writable SheetThickness (8).
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("00028F3C-0000-0000-C000-000000000046")]
    public interface SMFormComponent
    {
        [DispId(0x10002)] object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)] int Type { [DispId(0x10003), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(2)] object CurrentToolParams { [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(3)] bool TableUsed { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(5)] int RowIndex { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] set; }
        [DispId(6)] int TableID { [DispId(6), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(6), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(7)] int Direction { [MethodImpl(MethodImplOptions.InternalCall), DispId(7)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(7)] set; }
        [DispId(8)] double SheetThickness { [DispId(8), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(8)] set; }
        /// <summary>
        /// This Variable indexer has the same signature and DispId as the extrude component's, so
        /// code that reads or writes variables can treat either component the same way through late
        /// binding.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void GetVBDimTable();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void IsTableAvailable();
    }

    /// <summary>
    /// Here SheetThickness uses DispId 1 and is read-only, unlike the writable DispId 8 on the form
    /// component. Calls must go through the matching interface to reach the right member.
    /// </summary>
    [ComImport, Guid("00028F43-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface SMPartComponent
    {
        [DispId(0x10002)] object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)] int Type { [DispId(0x10003), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1)] double SheetThickness { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(5)] bool IsUnFolded { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Initialize();
        /// <summary>
        /// TreeShape is Optional, so callers may omit it. Marked [In], it is passed as a
        /// by-reference VARIANT but not copied back to the caller after the call.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void UnFoldPart([In, MarshalAs(UnmanagedType.Struct), Optional] ref object TreeShape);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void ReFoldPart();
    }

    /// <summary>
    /// This interface carries its own Guid, distinct from the pattern used by the other four
    /// interfaces. Its members are likewise reached only by the DispIds listed here.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport, Guid("7732E7B0-1866-11D0-8879-00A02476FC4A")]
    public interface Segment
    {
        [DispId(1)] object Application { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(2)] int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)] string Name { [DispId(3), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }
        /// <summary>
        /// All four time and length values are read-write doubles, each with one DispId shared by
        /// its getter and setter.
        /// </summary>
        [DispId(4)] double TrackStartTime { [DispId(4), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(4)] set; }
        [DispId(5)] double ClipStartTime { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(6)] double Length { [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] set; }
        [DispId(7)] double ClipLength { [DispId(7), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(7), MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(8)] int ObjectType { [DispId(8), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(9)] object Object { [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] get; }
        [DispId(10)] object TimeEffect { [MethodImpl(MethodImplOptions.InternalCall), DispId(10)] get; }
    }
}
