/*
 * Declares late-bound COM dispatch interfaces for an outside application's object model: a
 * collection of area styles and the style itself, bill-of-materials components, nodes and a
 * generator, add-ons and their collection, and animation. Each interface is marked ComImport with
 * InterfaceIsIDispatch, so no member has managed code. The runtime supplies every body, and each
 * call becomes an IDispatch invocation chosen by the member's DispId, not by its position in the
 * interface. Objects pass between members mostly as plain object references marshaled as
 * IDispatch, IUnknown or VARIANT, and strings cross as BSTR.
 */
namespace DordaTra
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// Collection of area styles. DefaultMember("Item"), together with Item at DispId 0, makes Item
    /// the default value, so clients that support default members can index the collection
    /// directly. The IEnumerable base is served by the DispId -4 member, which lets the collection
    /// be used with foreach.
    /// </summary>
    [ComImport, DefaultMember("Item"), Guid("3DE00016-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface AreaStyles : IEnumerable
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(3)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Write-only and restricted, so macro languages cannot reach it. It takes a raw IUnknown
        /// rather than an IDispatch, unlike the readable Parent at DispId 3.
        /// </summary>
        [DispId(4)]
        object _Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(4), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }
        [DispId(5)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(5)] get; }
        /// <summary>
        /// Both accessors share DispId 6. The runtime tells a read from a write by the invoke kind,
        /// not by a separate id.
        /// </summary>
        [DispId(6)]
        object ActiveStyle { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(6)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(6)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }
        /// <summary>
        /// Index is marshaled as a VARIANT, so callers may pass any value type the server accepts
        /// as a key. The result comes back as an untyped IDispatch object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// DispId -4 is the standard new-enumerator id. The custom marshaler wraps the returned
        /// IEnumVARIANT in a managed IEnumerator, so each item reaches the caller as an object.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
        /// <summary>
        /// Creates a style under the given name, passed as a BSTR, and returns the new item as an
        /// IDispatch object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(50)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([In, MarshalAs(UnmanagedType.BStr)] string Name);
        /// <summary>
        /// Takes the same VARIANT-style key as Item. The value is not checked on the managed side,
        /// and any rejection comes from the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x33)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }

    /// <summary>
    /// Unlike the style interfaces, these properties carry no MarshalAs. Their object values
    /// therefore cross as VARIANTs rather than as forced IDispatch pointers.
    /// </summary>
    [ComImport, Guid("3DE04026-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface BOMComponent
    {
        [DispId(0x10001)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10001)] get; }
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10002)] get; }
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10003)] get; }
        [DispId(1)]
        object BOMTable { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        /// <summary>
        /// C# can only declare a parameterized property as an indexer. IndexerName gives it the
        /// name Variable for other .NET languages, while calls still go to DispId 0x10004 with both
        /// keys passed as VARIANTs. The getter and setter use the same id and differ only in the
        /// invoke kind.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
    }

    /// <summary>
    /// A single area style: naming and description, a read-only type, usage flags, a color, a list
    /// of hatches reached by index, and an X/Y offset pair.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE2D014-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface AreaStyle
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(2)]
        int Index { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(2)] get; }
        [DispId(3)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(3)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(4)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(5)]
        EyeObjectType Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(5)] get; }
        /// <summary>
        /// ID and Owner are restricted, like _Parent on the collection. They stay callable from
        /// .NET but are hidden from macro languages.
        /// </summary>
        [DispId(7)]
        int ID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(7)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(7)] [param: In] set; }
        /// <summary>
        /// Owner is read and written as a raw IUnknown, so a caller must query it for a richer
        /// interface before calling members on it.
        /// </summary>
        [DispId(10)]
        object Owner { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(10), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [return: MarshalAs(UnmanagedType.IUnknown)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(10), TypeLibFunc(TypeLibFuncFlags.FRestricted)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }
        [DispId(0x65)]
        bool IsUsed { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x65)] get; }
        [DispId(0x66)]
        bool IsOverride { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x66)] get; }
        [DispId(0x67)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x67)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x67)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(0xc9)]
        int HatchCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xc9)] get; }
        [DispId(0xca)]
        int Color { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xca)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xca)] [param: In] set; }
        /// <summary>
        /// HatchCount gives the number of entries for this index. Whether the first index is 0 or 1
        /// is decided by the server and is not fixed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(250)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetHatch([In] int Index);
        /// <summary>
        /// Adds one hatch line set from a color, an angle and a spacing, and returns the new hatch
        /// as an IDispatch object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xfb)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddHatch([In] int Color, [In] double Angle, [In] double Spacing);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xfc)]
        void RemoveHatch([In] int Index);
        /// <summary>
        /// Both coordinates come back through out parameters in one call. SetOffset writes the same
        /// pair, so a round trip reads with GetOffset and writes back with SetOffset.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0xfd)]
        void GetOffset(out double offsetX, out double offsetY);
        [DispId(0xfe), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetOffset([In] double offsetX, [In] double offsetY);
    }

    /// <summary>
    /// Holds one parameterized property, written here as an explicit accessor pair.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE0400A-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface BOMMasterNode
    {
        /// <summary>
        /// SpecialName and the shared DispId 2 make these two methods one property whose argument
        /// is a tree shape. C# cannot declare a named property with a parameter, so the accessors
        /// appear as plain get_ and set_ methods. The setter takes the shape first and the new
        /// value second.
        /// </summary>
        [SpecialName, DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        EBOMEntityType get_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);
        [SpecialName, DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [In] EBOMEntityType p1);
    }

    /// <summary>
    /// Describes one add-on entry: command, object, menu text, directory, method, arguments,
    /// function and library. Most of these are readable and writable, and the strings cross as BSTR
    /// by default.
    /// </summary>
    [ComImport, Guid("94B57182-80C7-11CF-B2F0-0020AFD83F7D"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface AddOn
    {
        /// <summary>
        /// None of these members is marked PreserveSig, so the runtime wraps each property access
        /// in a normal dispatch invocation.
        /// </summary>
        [DispId(1)]
        string Command { [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(2)]
        string Object { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(3)]
        string MenuText { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(4)]
        string InitDirectory { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(5)]
        string Method { [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(6)]
        string Arguments { [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(7)]
        int Type { [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(8)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)] get; }
        [DispId(9)]
        object Parent { [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(10)]
        int Index { [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(12)]
        string Function { [DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(13)]
        string DLL { [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Execute returns its integer result directly. Its meaning is set by the server, and this
        /// declaration does not interpret it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11), PreserveSig]
        int Execute();
    }

    /// <summary>
    /// A collection of add-ons. It does not derive from IEnumerable and has no DispId 0 or -4
    /// member, so callers walk it with Count and Item rather than with foreach or a default
    /// indexer.
    /// </summary>
    [ComImport, Guid("00028FD3-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface AddOns
    {
        [DispId(1)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        object Application { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// Add takes no arguments. The new entry is set up afterwards through the AddOn properties
        /// of the returned object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3), PreserveSig]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add();
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void Remove(int Index);
        /// <summary>
        /// Unlike AreaStyles.Item, this Item takes a typed int and sits at DispId 5, not 0, so it
        /// is not a default member.
        /// </summary>
        [DispId(5), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int Index);
    }

    /// <summary>
    /// Holds timing values as doubles (start, end, total and frame rate), plus methods to attach
    /// segments and to play.
    /// </summary>
    [ComImport, Guid("00028F1C-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Animation
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        double ActiveStartTime { [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(3)]
        double ActiveEndTime { [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] set; }
        [DispId(4)]
        double TotalTime { [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        [DispId(5)]
        double FrameRate { [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; [DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Both arguments are marshaled as IDispatch and are not otherwise checked on the managed
        /// side. Each call pairs one segment object with one shape object.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        void AddSegment([MarshalAs(UnmanagedType.IDispatch)] object Segment, [MarshalAs(UnmanagedType.IDispatch)] object Shape);
        [DispId(7), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Play();
    }

    /// <summary>
    /// Builds bill-of-materials rows from a tree group that is supplied to Initialize.
    /// </summary>
    [ComImport, Guid("3DE0400E-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface BOMGenerator
    {
        /// <summary>
        /// Takes the root tree group as an IDispatch pointer. GenerateBOM itself takes no group
        /// argument, so the generator works from whatever was supplied here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10), PreserveSig]
        void Initialize([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeGroupDisp);
        /// <summary>
        /// The table type selects the kind of table, and the rows come back through the out array
        /// as untyped dispatch objects. The column names pass as a string array by reference, and
        /// flags is passed through unchanged as an int.
        /// </summary>
        [PreserveSig, DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GenerateBOM([In] EBOMTableType EBOMTableType, out object[] IBOMRowDispatch, [In] ref string[] pColumnsOfInterest, [In] int flags);
    }
}
