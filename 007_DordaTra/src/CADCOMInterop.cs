/*
 * Declares managed signatures for COM interfaces of an external automation server, so that objects
 * the server hands back as plain object can be cast to a typed interface and called directly.
 * Three interfaces are IDispatch-based, so each call is sent through Invoke with the member's
 * DispId. The configuration, BOM-hook and drag-drop-hook interfaces are IUnknown-based and are
 * called through vtable slots in declaration order. Nothing here holds state; each member forwards
 * to the COM object behind the runtime callable wrapper. Many members return object marshalled
 * from IDispatch, which the caller must cast to a suitable interface or use late-bound.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
namespace DordaTra
{
    /// <summary>
    /// Because this interface is dispatch-based, declaration order does not matter, but each DispId
    /// must match the server's: changing one sends the call to a different server member.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("00028F61-0000-0000-C000-000000000047")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface GroupComponent
    {
        [DispId(65537)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65537)] get; }

        /// <summary>
        /// Like Application, Shape comes back as an untyped object, and the caller decides which
        /// interface to cast it to.
        /// </summary>
        [DispId(65538)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65538)] get; }

        [DispId(65539)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65539)] get; }

        /// <summary>
        /// Two-key indexer, used from C# as component[type, index]. Both keys travel as VARIANTs
        /// (UnmanagedType.Struct), so any value the marshaller can convert may be passed.
        /// IndexerName makes the property visible to other .NET languages as Variable.
        /// </summary>
        [IndexerName("Variable")]
        [DispId(65540)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] 
        { 
            // The getter returns an IDispatch pointer wrapped as object, and the setter marshals
            // its value as IDispatch.
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(65540)] 
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get; 
            [DispId(65540)] 
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set; 
        }

        /// <summary>
        /// Declared as a SpecialName method rather than a property because it takes a Type
        /// argument, so C# code calls it as get_Shapes(type).
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object get_Shapes([MarshalAs(UnmanagedType.Struct)] object Type);

        /// <summary>
        /// Each of the add and insert methods returns the newly created server object as an
        /// IDispatch wrapped in object.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddPage([MarshalAs(UnmanagedType.Struct)] object Type);

        /// <summary>
        /// All three arguments cross as VARIANTs, so each one is converted from whatever managed
        /// value the caller passes.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddOleObject([MarshalAs(UnmanagedType.Struct)] object ClassType, [MarshalAs(UnmanagedType.Struct)] object filename, [MarshalAs(UnmanagedType.Struct)] object Link);

        /// <summary>
        /// The inserted object must marshal as IDispatch, the same form the other members on this
        /// interface return.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object InsertShape([MarshalAs(UnmanagedType.IDispatch)] object Object);

        /// <summary>
        /// piStorage is marshalled as a raw IUnknown pointer, not as IDispatch like the other
        /// object parameters on this interface.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object InsertShapeFromStorage([MarshalAs(UnmanagedType.IUnknown)] object piStorage, bool bRemoveGroup);
    }

    /// <summary>
    /// Dispatch interface whose scalar settings are read and written as properties, while the
    /// offset pair and the individual gaps are reached only through the Get and Set methods at
    /// DispIds 50 to 53.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("3DE2D019-922D-11CF-AC2E-00A024581E5C")]
    public interface Hatch
    {
        /// <summary>
        /// Setters take the new value by value; each getter and setter pair shares one DispId, and
        /// Invoke tells them apart by call kind.
        /// </summary>
        [DispId(1)]
        double Angle { [DispId(1)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(1)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(2)]
        double Spacing { [DispId(2)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(2)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(3)]
        double Shift { [DispId(3)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(3)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(4)]
        int Color { [DispId(4)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(4)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(5)]
        double Width { [DispId(5)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(5)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// GapCount has no setter. Loop over gaps with GetGap and SetGap, using this count as the
        /// number of entries.
        /// </summary>
        [DispId(6)]
        int GapCount { [DispId(6)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }

        [DispId(7)]
        EyeStyleEndCondition EndCondition { [DispId(7)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(7)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(8)]
        EyeStyleJoinCondition JoinCondition { [DispId(8)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(8)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(9)]
        bool TidyCorners { [DispId(9)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(9)] [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// Returns both offset components through out parameters in a single call; SetOffset writes
        /// the pair back together.
        /// </summary>
        [DispId(50)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetOffset(out double offsetX, out double offsetY);

        [DispId(51)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetOffset([In] double offsetX, [In] double offsetY);

        /// <summary>
        /// Reads one gap selected by Index; SetGap writes one gap at the same index.
        /// </summary>
        [DispId(52)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        double GetGap([In] int Index);

        [DispId(53)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGap([In] int Index, [In] double gapValue);
    }

    /// <summary>
    /// Shares DispIds 65537 to 65540, 1 and 4 with GroupComponent, so these members resolve the
    /// same way on either interface. It has no AddPage or AddOleObject, and adds SelectionHolder at
    /// DispId 5.
    /// </summary>
    [ComImport()]
    [Guid("00028F61-0000-0000-C000-000000000049")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface HistoryComponent
    {        
        [DispId(65537)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65537)] get; }

        [DispId(65538)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65538)] get; }

        [DispId(65539)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(65539)] get; }

        /// <summary>
        /// Apart from the Variable indexer, SelectionHolder is the only settable member on this
        /// interface.
        /// </summary>
        [DispId(5)]
        bool SelectionHolder { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(5)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(5)] set; }

        [IndexerName("Variable")]
        [DispId(65540)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] 
        { 
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(65540)] 
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            get; 
            [DispId(65540)] 
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            set; 
        }

        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object get_Shapes([MarshalAs(UnmanagedType.Struct)] object Type);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object InsertShape([MarshalAs(UnmanagedType.IDispatch)] object Object);
    }

    /// <summary>
    /// IUnknown-based, so members bind to vtable slots in the order they are declared, and the
    /// DispId attributes do not steer these calls. Inserting, removing or reordering members would
    /// make later calls land on the wrong slot.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("3DE0501F-922D-11CF-AC2E-00A024581E5C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IConfiguration
    {
        /// <summary>
        /// No member here uses PreserveSig, so a failing HRESULT is raised as a COMException
        /// instead of being returned.
        /// </summary>
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(2)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// Takes no arguments and returns nothing, so a failure shows up only as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Activate();
    }

    /// <summary>
    /// Also vtable-ordered: the four getters occupy the slots before UpdateAllConfigurations, so
    /// keep that order when editing.
    /// </summary>
    [ComImport()]
    [Guid("3DE05017-922D-11CF-AC2E-00A024581E5C")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IConfigurationManager
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// The active and default configurations and the collection all come back as untyped
        /// IDispatch objects that the caller casts.
        /// </summary>
        [DispId(2)]
        object ActiveConfiguration { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(3)]
        object DefaultConfiguration { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(4)]
        object Configurations { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateAllConfigurations();
    }

    /// <summary>
    /// DefaultMember("Item") marks Item as the default member for late-bound callers, while typed
    /// C# code calls Item(index) directly.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [DefaultMember("Item")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("3DE05036-922D-11CF-AC2E-00A024581E5C")]
    public interface IConfigurations
    { 
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Name crosses as a BSTR, and the three flags bind by position, so swapping arguments at a
        /// call site changes which option is set.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([In] [MarshalAs(UnmanagedType.BStr)] string Name, [In] bool DefaultSuppressed, [In] bool StorePosition, [In] bool StoreIShape);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In] int Index);

        /// <summary>
        /// The custom marshaller wraps the server's IEnumVARIANT as an IEnumerator, which lets C#
        /// foreach over an IConfigurations reference; each element arrives as object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Read-only and IUnknown-based. The BOMRowInfo indexer takes an int index and returns one
    /// object as IDispatch, and RowInfoCount is the count that goes with it.
    /// </summary>
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("3DE04017-922D-11CF-AC2E-00A024581E5C")]
    public interface ICustomBOMHookDisp
    {
        [DispId(1)]
        object BOMTable { [return: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Because this interface is vtable-bound, BOMTable, RowInfoCount and the indexer must stay
        /// in this order.
        /// </summary>
        [DispId(2)]
        int RowInfoCount { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [IndexerName("BOMRowInfo")]
        [DispId(3)]
        object this[[In] int Index] { [return: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }

    /// <summary>
    /// Mostly read-only and IUnknown-based. NotificationObject and DropMethod are the only settable
    /// members, and both pass strings as BSTR.
    /// </summary>
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("3DE0400F-922D-11CF-AC2E-00A024581E5C")]
    public interface IDragDropHookDisp
    {
        [DispId(1)]
        object ShapePath { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(2)]
        EyeSpecialHitPointTypes SpecialHitPointType { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(3)]
        EyeHitResultTypes HitResultType { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(4)]
        EyeHitElementTypes HitElementType { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(5)]
        object HitElement { [return: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Setting either string sends a new BSTR to the server, and reading it back returns a
        /// fresh managed string.
        /// </summary>
        [DispId(6)]
        string NotificationObject { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(7)]
        string DropMethod { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// The X hit coordinate is an indexer named HitPointX, while Y, Z and the three normal
        /// components are get_ methods taking the same ShapePathIndex. Their order here fixes their
        /// vtable slots, so the indexer must stay before get_HitPointY.
        /// </summary>
        [IndexerName("HitPointX")]
        [DispId(8)]
        double this[[In] int ShapePathIndex] { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        double get_HitPointY([In] int ShapePathIndex);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        double get_HitPointZ([In] int ShapePathIndex);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        double get_HitNormalX([In] int ShapePathIndex);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        double get_HitNormalY([In] int ShapePathIndex);

        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double get_HitNormalZ([In] int ShapePathIndex);

        [DispId(14)]
        object Page { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(15)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Each mouse-button and modifier-key flag is its own bool getter and its own vtable slot,
        /// so adding one shifts every member after it.
        /// </summary>
        [DispId(16)]
        bool LeftButtonDown { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(17)]
        bool RightButtonDown { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(18)]
        bool ShiftPressed { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(19)]
        bool ControlPressed { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(20)]
        bool AltPressed { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// HitTreeShape and DroppedTreeShape return untyped IDispatch objects that callers must
        /// cast before use.
        /// </summary>
        [DispId(21)]
        object HitTreeShape { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(22)]
        object DroppedTreeShape { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(23)]
        bool HitShapeSelected { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// MatrixArray is an out VARIANT converted to object by the marshaller, so callers must
        /// check its runtime type before using it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetFastenerParent([MarshalAs(UnmanagedType.Struct)] out object MatrixArray);
    }
}
