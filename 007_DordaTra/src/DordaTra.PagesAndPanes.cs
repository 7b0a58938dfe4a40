/*
 * Declares late-bound COM dispatch interfaces through which managed code drives an external
 * automation server: collections of pages and page windows, the panes inside a window, and shape
 * components that carry text or integer-keyed parameters. Every interface is InterfaceIsIDispatch,
 * so each call goes through IDispatch by its DispId, and the DispId, not member order or position,
 * selects the server member. Navigation runs through untyped results that the caller casts to an
 * interface here; for example, PageWindows.Item can be cast to PageWindow, its Panes result to
 * Panes, and Panes.Item to Pane. Parameter members all take an int ID that comes from
 * CreateNewParameter or GetParameterAt.
 */
namespace DordaTra
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the interface ID the runtime asks for with QueryInterface when an object is cast
    /// to this type, so it must match the server's definition exactly or the cast fails.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE04027-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface PageTextComponent
    {
        /// <summary>
        /// Application, Shape and Type use DispIds in the 0x10000 range; Shape (0x10002), Type
        /// (0x10003) and the Variable indexer (0x10004) reuse the same IDs as in
        /// ParametersComponent.
        /// </summary>
        [DispId(0x10001)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10001)] get; }
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10002)] get; }
        /// <summary>
        /// Type comes back as a raw 32-bit int with no enum applied, so callers compare plain
        /// values.
        /// </summary>
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10003)] get; }
        /// <summary>
        /// FormattedText is typed object, so reaching its members needs a cast to a COM interface
        /// or late binding.
        /// </summary>
        [DispId(1)]
        object FormattedText { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        /// <summary>
        /// IndexerName emits the C# indexer as a property named Variable, and both keys travel as
        /// VARIANTs, so an int, string or other COM-compatible value can be passed for each.
        /// </summary>
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[In, MarshalAs(UnmanagedType.Struct)] object Type, [In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            // The getter result is marshaled as an IDispatch pointer, so it is a COM object
            // reference or null, not a boxed number or string.
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10004)]
            get;
            // The assigned value is marshaled as an IDispatch pointer rather than a VARIANT, so
            // the server receives an object reference.
            [param: In, MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10004)]
            set;
        }
    }

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("00028FA3-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface PageWindow
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        /// <summary>
        /// Panes is untyped; cast the result to Panes to count, fetch or remove panes.
        /// </summary>
        [DispId(3)]
        object Panes { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
    }

    [ComImport, Guid("E9CEBC30-5A25-11CE-8CE1-00608C61D171"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface PageWindows
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        /// <summary>
        /// Count bounds the indices accepted by Item; whether numbering starts at 0 or 1 is set by
        /// the server, not by this declaration.
        /// </summary>
        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        [DispId(3)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
        /// <summary>
        /// Item returns an IDispatch reference; cast it to PageWindow to use the typed members.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        object Item([In] int Index);
    }

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("00028F1F-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Pages
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        /// <summary>
        /// filename and ForTemplate are both sent as VARIANTs, and the result comes back as an
        /// untyped IDispatch reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        object Add([In, MarshalAs(UnmanagedType.Struct)] object filename, [In, MarshalAs(UnmanagedType.Struct)] object ForTemplate);
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        object Item([In] int Index);
        /// <summary>
        /// Remove takes the page plus save and filename as VARIANTs and returns nothing, so no
        /// success value reaches the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object Page, [In, MarshalAs(UnmanagedType.Struct)] object save, [In, MarshalAs(UnmanagedType.Struct)] object filename);
    }

    [ComImport, Guid("00028FAA-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Pane
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        /// <summary>
        /// ShowLights, Simplification and ShowModelEdges are bool properties whose getter and
        /// setter share one DispId; the dispatch call kind, property get or put, decides which
        /// direction runs.
        /// </summary>
        [DispId(3)]
        bool ShowLights
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
            set;
        }
        /// <summary>
        /// RenderingStyle is a raw int with no enum here; ExportAnimation takes an int of the same
        /// name as its last argument.
        /// </summary>
        [DispId(4)]
        int RenderingStyle
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
            set;
        }
        [DispId(5)]
        bool Simplification
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
            set;
        }
        [DispId(6)]
        bool ShowModelEdges
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
            set;
        }
        /// <summary>
        /// Camera uses DispId 10 although it is declared right after DispId 6; DispIds need not be
        /// contiguous or follow declaration order.
        /// </summary>
        [DispId(10)]
        object Camera
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
            set;
        }
        /// <summary>
        /// ratio is sent as a double, and the result is an untyped IDispatch reference that the
        /// caller must cast.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        object HorizontalSplit([In] double ratio);
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        object VerticalSplit([In] double ratio);
        /// <summary>
        /// FitGeometry takes no arguments and returns nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        void FitGeometry();
        /// <summary>
        /// Export sends filename as a BSTR and format as a raw int, while ExportImage and
        /// ExportAnimation take typed enum formats.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
        void Export([In, MarshalAs(UnmanagedType.BStr)] string filename, [In] int format);
        /// <summary>
        /// FileMappingName is sent as a BSTR with integer X and Y; the int result is returned
        /// unchanged, so its meaning is defined by the server.
        /// </summary>
        [return: MarshalAs(UnmanagedType.I4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        int CreatePaneBitmap([In] int X, [In] int Y, [In, MarshalAs(UnmanagedType.BStr)] string FileMappingName);
        /// <summary>
        /// The format enum is marshaled as its underlying integer, and flags is a VARIANT, so its
        /// type is left open to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
        void ExportImage([In, MarshalAs(UnmanagedType.BStr)] string filename, [In] EyeExportedImageFormats format, [In] int X, [In] int Y, [In, MarshalAs(UnmanagedType.Struct)] object flags);
        /// <summary>
        /// AnimationFlags and RenderingStyle are plain ints here, while format is the typed
        /// animation enum.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        void ExportAnimation([In, MarshalAs(UnmanagedType.BStr)] string filename, [In] EyeExportedAnimationFormats format, [In] int X, [In] int Y, [In] int AnimationFlags, [In] int RenderingStyle);
    }

    [ComImport, Guid("D859F970-5D46-11CE-8CE1-00608C61D171"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Panes
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; }
        [DispId(2)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; }
        [DispId(3)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
        /// <summary>
        /// Item takes an int Index and a second VARIANT argument Y, and both are sent on every
        /// call.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        object Item([In] int Index, [In, MarshalAs(UnmanagedType.Struct)] object Y);
        /// <summary>
        /// Remove is keyed by an int index, the same kind of key Item takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void Remove([In] int Index);
    }

    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("3DE0501C-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface ParametersComponent
    {
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10002)] get; }
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10003)] get; }
        /// <summary>
        /// NumberOfParameters bounds the Index passed to GetParameterAt; enumerate by index, then
        /// use each returned ID with the other members.
        /// </summary>
        [DispId(3)]
        int NumberOfParameters { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; }
        [IndexerName("Variable"), DispId(0x10004)]
        object this[[In, MarshalAs(UnmanagedType.Struct)] object Type, [In, MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10004)]
            get;
            [param: In, MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x10004)]
            set;
        }
        /// <summary>
        /// CreateNewParameter returns the int ID that the later methods take as ParameterID; Type
        /// is the enum marshaled as its underlying integer.
        /// </summary>
        [return: MarshalAs(UnmanagedType.I4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        int CreateNewParameter([In] EyeParameterTypes Type, [In, MarshalAs(UnmanagedType.BStr)] string Name, [In] double Value);
        /// <summary>
        /// DeleteParameter, HasParameter and DeleteParameterExpression return VARIANT_BOOL, which
        /// the marshaler maps to bool, 0 as false and nonzero as true.
        /// </summary>
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        bool DeleteParameter([In] int ParameterID);
        [return: MarshalAs(UnmanagedType.I4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        int GetParameterAt([In] int Index);
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        bool HasParameter([In] int ParameterID);
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        bool DeleteParameterExpression([In] int ParameterID);
        /// <summary>
        /// Each get_/set_ pair shares one DispId and acts as a property that takes an argument,
        /// which C# can't declare by name, so callers invoke them as methods with the ParameterID.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName, DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string get_ParameterName([In] int ParameterID);
        /// <summary>
        /// The new name is the second argument, passed by ref as a BSTR.
        /// </summary>
        [SpecialName, DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ParameterName([In] int ParameterID, [In, MarshalAs(UnmanagedType.BStr)] ref string p1);
        /// <summary>
        /// ParameterValue travels as a VARIANT, so the returned object may be a boxed number, a
        /// string or another type, and callers must check before casting.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        object get_ParameterValue([In] int ParameterID);
        /// <summary>
        /// The value is written by ref as a VARIANT, so a boxed number or a string can be passed.
        /// </summary>
        [SpecialName, DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ParameterValue([In] int ParameterID, [In, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        string get_ParameterExpression([In] int ParameterID);
        /// <summary>
        /// The expression is passed by ref as a BSTR; DeleteParameterExpression removes it through
        /// a separate DispId.
        /// </summary>
        [SpecialName, DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ParameterExpression([In] int ParameterID, [In, MarshalAs(UnmanagedType.BStr)] ref string p1);
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        string get_ParameterNotes([In] int ParameterID);
        [SpecialName, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        void set_ParameterNotes([In] int ParameterID, [In, MarshalAs(UnmanagedType.BStr)] ref string p1);
        /// <summary>
        /// The enum comes back marshaled as I4; no setter is declared, so within these interfaces a
        /// parameter's type can only be chosen through CreateNewParameter's Type argument.
        /// </summary>
        [return: MarshalAs(UnmanagedType.I4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11), SpecialName]
        EyeParameterTypes get_ParameterType([In] int ParameterID);
    }
}
