/*
 * Declares four COM dispatch interfaces that .NET code uses to reach sheet-metal bend, conic and
 * curved-stock components and a curved-stock shape held by an external COM server. None of them
 * has a managed implementation. A COM object is cast to one of these types, and the runtime then
 * forwards each property access or method call through IDispatch using the DispId on that member.
 * The three component interfaces share the Variable indexer, Shape and Type at the same DispIds.
 * The shape's Components indexer hands back an untyped object that the caller must cast before
 * using it.
 */
namespace DordaTra
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with InterfaceIsIDispatch means the runtime supplies the calls itself. A cast
    /// makes it QueryInterface for this Guid, and each call is resolved by DispId, not by member
    /// name or declaration order. Renaming a member is harmless, but changing a DispId makes the
    /// call reach a different server member.
    /// </summary>
    [Guid("00028F44-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport]
    public interface SMBendComponent
    {
        /// <summary>
        /// The two keys are marshalled as VARIANTs, so any boxed value can be passed, and the value
        /// travels as an IDispatch pointer. IndexerName exposes the indexer as Variable to other
        /// .NET languages, while C# callers still write component[type, index].
        /// </summary>
        [IndexerName("Variable")]
        [DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        /// <summary>
        /// Shape comes back as a plain object and must be cast to a shape interface before use.
        /// Type is read-only here. Both use the same DispIds on every component interface in this
        /// document.
        /// </summary>
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10002)] get; }

        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10003)] get; }

        /// <summary>
        /// Assigning Radius, Direction, Angle or the relief properties issues a property-put
        /// through IDispatch. No range check happens on the .NET side, so a bad value is only
        /// rejected, if at all, by the server.
        /// </summary>
        [DispId(1)]
        double Radius { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] set; }

        [DispId(2)]
        int Direction { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }

        [DispId(3)]
        double Angle { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }

        /// <summary>
        /// DropFlags is a bare int, and no flag values are defined in this file.
        /// </summary>
        [DispId(9)]
        int DropFlags { [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] set; }

        [DispId(10)]
        int ReliefType { [MethodImpl(MethodImplOptions.InternalCall), DispId(10)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(10)] set; }

        [DispId(11)]
        double ReliefWidth { [MethodImpl(MethodImplOptions.InternalCall), DispId(11)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(11)] set; }

        [DispId(12)]
        double ReliefDepth { [MethodImpl(MethodImplOptions.InternalCall), DispId(12)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(12)] set; }

        /// <summary>
        /// The indexed members come in Get/Set pairs that share one Index argument, passed through
        /// unchecked. In most pairs the getter has the lower DispId, but SetCornerReliefDepth (15)
        /// comes before GetCornerReliefDepth (0x10). Keep each DispId with its own member when
        /// editing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        double GetStockSegmentLength(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void SetStockSegmentLength(int Index, double Length);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetExtrudeDistance(int Index);
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetExtrudeDistance(int Index, double Distance);
        /// <summary>
        /// Initialize takes no arguments and returns nothing, so any failure can only surface as an
        /// exception from the dispatch call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        void Initialize();
        /// <summary>
        /// The bool result and the Displayed argument are carried as VARIANT booleans through
        /// IDispatch.
        /// </summary>
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool GetStockSegmentHandleDisplayed(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
        void SetStockSegmentHandleDisplayed(int Index, bool Displayed);
        [DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetCornerReliefDepth(int Index, double Depth);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10)]
        double GetCornerReliefDepth(int Index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x11)]
        void SetCornerReliefType(int Index, int Type);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        int GetCornerReliefType(int Index);
        [DispId(0x13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetCornerReliefOrientation(int Index, int Type);
        [DispId(20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetCornerReliefOrientation(int Index);
    }

    /// <summary>
    /// A separate dispinterface with its own Guid. Its members with the same names as
    /// SMBendComponent's use different DispIds, so an object must be cast to this type before
    /// calling them.
    /// </summary>
    [Guid("00028F6E-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport]
    public interface SMConicComponent
    {
        [DispId(0x10004), IndexerName("Variable")]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10002)] get; }

        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10003)] get; }

        /// <summary>
        /// MidPlaneHeight has only a getter and cannot be assigned from .NET.
        /// </summary>
        [DispId(1)]
        double MidPlaneHeight { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// The angle is exposed as a method pair rather than a property because setting it needs a
        /// second argument, FixedEnd.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetAngle();
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetAngle(double Angle, int FixedEnd);
        /// <summary>
        /// A radius is addressed by two ints, eAxialLoc and ConicRadiusType. Reading back a value
        /// written by SetRadius means passing the same pair.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        double GetRadius(int eAxialLoc, int ConicRadiusType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void SetRadius(int eAxialLoc, int ConicRadiusType, double Radius);
        /// <summary>
        /// The point comes back through ptX and ptZ besides the double return value. C# requires
        /// both variables to be assigned before the call, and the server's values are copied back
        /// into them afterwards. Only X and Z are exchanged.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetCenterLinePt(int eAxialLoc, ref double ptX, ref double ptZ);
        /// <summary>
        /// SetCenterLinePt also returns a double, which a caller may ignore.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        double SetCenterLinePt(int eAxialLoc, double ptX, double ptZ);
    }

    /// <summary>
    /// Unlike SMBendComponent, GetExtrudeDistance and SetExtrudeDistance sit at DispIds 2 and 3
    /// here, not 6 and 7. Calling them through the wrong interface type would therefore invoke a
    /// different server member.
    /// </summary>
    [Guid("00028F6D-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), ComImport]
    public interface SMCurvedStockComponent
    {
        /// <summary>
        /// The set accessor is listed before get, which does not matter: the DispId and the
        /// accessor kind pick the dispatch call.
        /// </summary>
        [DispId(0x10004), IndexerName("Variable")]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [param: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] set; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x10002)]
        object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10003)] get; }

        /// <summary>
        /// CurvedStockReferencePathLocation is an int that can be both read and written, and no
        /// permitted values are declared here.
        /// </summary>
        [DispId(1)]
        int CurvedStockReferencePathLocation { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// ReferenceProfile is read-only and untyped, so the caller has to cast the result.
        /// </summary>
        [DispId(4)]
        object ReferenceProfile { [MethodImpl(MethodImplOptions.InternalCall), DispId(4)] get; }

        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetExtrudeDistance(int Index);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetExtrudeDistance(int Index, double Distance);
    }

    /// <summary>
    /// Unlike the component interfaces, this shape interface carries general object state (Name,
    /// Parent, Suppressed and others) plus geometry operations, and reaches its components through
    /// the Components indexer.
    /// </summary>
    [Guid("00028F6C-0000-0000-C000-000000000046"), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface SMCurvedStockShape
    {
        /// <summary>
        /// The argument is passed as a VARIANT and the new object is returned as IDispatch, so the
        /// result must be cast before typed use.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Copy([MarshalAs(UnmanagedType.Struct)] object Copy);
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Update();
        /// <summary>
        /// get_Links is declared as a SpecialName method, which makes it a parameterised property
        /// getter at DispId 12. C# code calls it as a method with the SameComponent VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(12)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object get_Links([MarshalAs(UnmanagedType.Struct)] object SameComponent);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        void ResetSizeBox();
        /// <summary>
        /// The file name is marshalled as a BSTR. The format code is a bare int, and no values for
        /// it are defined here.
        /// </summary>
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Export([MarshalAs(UnmanagedType.BStr)] string filename, int format);
        /// <summary>
        /// UseParentsTranform is a VARIANT, so a boxed bool or other value can be passed without a
        /// matching .NET type.
        /// </summary>
        [DispId(0x15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Shift(double X, double Y, double Z, [MarshalAs(UnmanagedType.Struct)] object UseParentsTranform);
        [DispId(0x16), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Rotate(int axis, double Angle);
        /// <summary>
        /// The three direction components are returned through ref doubles, which must be assigned
        /// before the call.
        /// </summary>
        [DispId(0x17), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetNormal(ref double XDir, ref double YDir, ref double ZDir);
        [DispId(0x18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void RealignAnchor();
        [DispId(0x19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void MoveUpShapeTree();
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Unlink();
        /// <summary>
        /// Both point-transform calls return seven values through ref doubles named for a point and
        /// a rotation. GetPointTransformDown additionally takes the child shape as an IDispatch
        /// pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1b)]
        void GetPointTransformUp(ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetPointTransformDown([MarshalAs(UnmanagedType.IDispatch)] object ChildShape, ref double ptX, ref double ptY, ref double ptZ, ref double rotX, ref double rotY, ref double rotZ, ref double rotAngle);
        /// <summary>
        /// Initialize returns a bool and takes an EyeSheetMetalShapeType value, which is marshalled
        /// as its underlying integer.
        /// </summary>
        [DispId(0x3e8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool Initialize(EyeSheetMetalShapeType ShapeType);

        /// <summary>
        /// The Components indexer takes an int type and returns an IDispatch object. A caller would
        /// cast this object to one of the component interfaces above, and the cast succeeds only if
        /// the object answers QueryInterface for that interface's Guid.
        /// </summary>
        [IndexerName("Components"), DispId(0x22)]
        object this[int Type] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x22)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; }

        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; }

        [DispId(3)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; }

        /// <summary>
        /// Name is exchanged as a string in both directions, whereas SystemName further down has
        /// only a getter.
        /// </summary>
        [DispId(5)]
        string Name { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] set; }

        [DispId(6)]
        bool AutoUpdate { [DispId(6), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] set; }

        [DispId(9)]
        object AnalysisData { [DispId(9), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(10)]
        int SystemID { [DispId(10), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(10), MethodImpl(MethodImplOptions.InternalCall)] set; }

        [DispId(11)]
        string SystemName { [DispId(11), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(15)]
        bool PhysicalSize { [DispId(15), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(15)] set; }

        [DispId(0x10)]
        bool CanInstance { [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall)] set; }

        [DispId(0x11)]
        bool AuthoredState { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x11)] get; [DispId(0x11), MethodImpl(MethodImplOptions.InternalCall)] set; }

        /// <summary>
        /// BoundingBox comes back as an untyped object, so its layout is not described by this
        /// interface.
        /// </summary>
        [DispId(0x12)]
        object BoundingBox { [DispId(0x12), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x13)]
        int Dimensionality { [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x13)] set; }

        [DispId(20)]
        bool IsPureFacet { [DispId(20), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Suppressed, like the other flags on this interface, is a settable bool carried as a
        /// VARIANT boolean through IDispatch.
        /// </summary>
        [DispId(30)]
        bool Suppressed { [DispId(30), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(30), MethodImpl(MethodImplOptions.InternalCall)] set; }
    }
}
