/*
 * Declares late-bound COM interop contracts for an external automation server's path, profile,
 * mesh, printer and state-checking objects. Every interface is ComImport with a fixed Guid and
 * InterfaceIsIDispatch. The runtime binds a COM object to an interface by that IID, then routes
 * each member call through IDispatch::Invoke using the member's DispId, not its name or position.
 * Many members return plain object marshaled as IDispatch, so callers cast the result to one of
 * these interfaces, or use dynamic, before reaching its members. Nothing is cached on the managed
 * side: each property read or method call is a separate call into the COM object.
 */
namespace DordaTra
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// The Guid is the IID requested from the COM object when a reference is cast to this
    /// interface; if the object does not answer to it, the cast throws InvalidCastException.
    /// Because dispatch goes by DispId, reordering or renaming members here does not change which
    /// server member runs, but editing a DispId does.
    /// </summary>
    [Guid("00028F61-0000-0000-C000-000050000046")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport]
    public interface PathComponent
    {
        /// <summary>
        /// Shape and Type use DispIds 0x10002 and 0x10003, and PathMasterComponent and
        /// ProfileComponent use the same two values for the same names.
        /// </summary>
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10002)] get; }
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10003)] get; }
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; }
        [DispId(2)]
        bool Closed { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)]
        int Construction { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(11)]
        int NumberOfCurves { [MethodImpl(MethodImplOptions.InternalCall), DispId(11)] get; }
        [DispId(13)]
        object Curves { [MethodImpl(MethodImplOptions.InternalCall), DispId(13)] get; }
        /// <summary>
        /// A parameterized property surfaced as a C# indexer; IndexerName gives it the metadata
        /// name Variable. Both Type and Index travel as VARIANTs. The getter's result and the
        /// setter's value travel as IDispatch, so an assigned value must be something the marshaler
        /// can pass as IDispatch.
        /// </summary>
        [IndexerName("Variable")]
        [DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        /// <summary>
        /// AddLineTo, AddArcTo, AddSplineTo, AddFilletAt, AddEllipse and AddBSplineTo each return
        /// the server's result as an IDispatch reference typed object, which must be cast or used
        /// through dynamic.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddLineTo(double X, double Y);
        /// <summary>
        /// Veccentr is marshaled as a VARIANT, unlike the three doubles before it, so any boxed
        /// value or COM object can be passed there.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddArcTo(double X, double Y, double r, [MarshalAs(UnmanagedType.Struct)] object Veccentr);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddSplineTo(double X, double Y, double u1, double v1, double u2, double v2);
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddFilletAt(int Index, double Radius);
        /// <summary>
        /// The centre and r are plain doubles, while u and v are VARIANTs built by the marshaler
        /// from whatever object the caller supplies; a null object becomes an empty VARIANT.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object AddEllipse(double cen_x, double cen_y, double r, [MarshalAs(UnmanagedType.Struct)] object u, [MarshalAs(UnmanagedType.Struct)] object v);
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetMatchPoint(int matchID, int startCurveID);
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetStartPoint(double X, double Y);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        void RemoveCurve(int Index);
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetParamValue(double dblValue);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(15)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object AddBSplineTo(double X, double Y);
        /// <summary>
        /// The filename is marshaled as a BSTR; a null string reaches the server as a null BSTR.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Import([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// pSourcePath is marshaled as IDispatch, so a reference obtained through one of these
        /// interfaces hands the server the underlying COM object, not the managed wrapper.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x11)]
        void CopyFromPath([MarshalAs(UnmanagedType.IDispatch)] object pSourcePath);
    }

    /// <summary>
    /// Reuses DispIds 0x10002, 0x10003, 1 and 2, as PathComponent does. Here DispId 2 is Filled,
    /// while in PathComponent it is Closed. Which member a DispId reaches depends on the object
    /// behind the interface, not on the number alone.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("8DE8F1E0-186D-11D0-8879-00A02476FC4B")]
    [ComImport]
    public interface PathMasterComponent
    {
        [DispId(0x10002)]
        object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)]
        int Type { [DispId(0x10003), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; }
        [DispId(2)]
        bool Filled { [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }
    }

    /// <summary>
    /// Numbers its members 1 to 5, with Type at DispId 5, unlike the path and profile interfaces,
    /// where Type sits at 0x10003. Copying a DispId between these interfaces would bind a different
    /// member.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("6F8632A4-9774-11CF-B2F0-0020AFD83F7D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport]
    public interface PolygonalMesh
    {
        [DispId(1)]
        object Facets { [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(2)]
        object Vertices { [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(3)]
        object Parent { [DispId(3), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(4)]
        object Application { [DispId(4), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(5)]
        int Type { [DispId(5), MethodImpl(MethodImplOptions.InternalCall)] get; }
    }

    /// <summary>
    /// Name, ServerName and Comment have only getters and come back as BSTRs converted to managed
    /// strings. PaperOrientation and PaperSize are the only members with setters, and each setter
    /// is marked In, so the value only flows to the server.
    /// </summary>
    [Guid("3DE05024-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface Printer
    {
        [DispId(1)]
        object Application { [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(2)]
        string Name { [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(3)]
        string ServerName { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(4)]
        int NumberOfJobs { [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(5)]
        string Comment { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(6)]
        EyePrinterStatus Status { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)] get; }
        [DispId(7)]
        EyePrintOrientations PaperOrientation { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)] [param: In] set; }
        [DispId(8)]
        EyePrinterPaperSizes PaperSize { [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)] [param: In] set; }
    }

    /// <summary>
    /// PrintDocument takes no arguments. Within this interface, printer choice, method, copies,
    /// mode, output file and fitting can therefore only be expressed through the properties of the
    /// same object.
    /// </summary>
    [Guid("3DE05022-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface PrinterControl
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(2)]
        int AvailablePrinterCount { [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// The indexer's metadata name is AvailablePrinter; it has only a getter, takes an int
        /// marked In and returns IDispatch as object. AvailablePrinterCount is a separate property
        /// read.
        /// </summary>
        [IndexerName("AvailablePrinter")]
        [DispId(3)]
        object this[[In] int Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Printer here is an int read and written through DispId 4; it shares its name with the
        /// Printer interface above but yields a number, not a Printer reference.
        /// </summary>
        [DispId(4)]
        int Printer { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] [param: In] set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        bool PrintDocument();
        [DispId(6)]
        EyePrintMethods PrintMethod { [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)] [param: In] set; }
        [DispId(7)]
        int Copies { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)] [param: In] set; }
        [DispId(8)]
        EyePrintModes PrintMode { [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)] [param: In] set; }
        /// <summary>
        /// OutputFileName is a BSTR in both directions; the setter's value is marked In only.
        /// </summary>
        [DispId(9)]
        string OutputFileName { [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(9)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
        [DispId(10)]
        bool FittedPagePrint { [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(11)]
        bool PrintControlSheetContent { [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }
    }

    [Guid("00028F61-0000-0000-C000-100000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface ProfileComponent
    {
        /// <summary>
        /// Application uses DispId 0x10001 here, whereas PathComponent and PathMasterComponent use
        /// 1; in this interface DispId 1 belongs to Profile.
        /// </summary>
        [DispId(0x10001)]
        object Application { [DispId(0x10001), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10002)]
        object Shape { [DispId(0x10002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x10003)] get; }
        [DispId(1)]
        object Profile { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; }
        /// <summary>
        /// Same Variable indexer shape as in PathComponent, at the same DispId 0x10004, with
        /// VARIANT arguments and an IDispatch value.
        /// </summary>
        [DispId(0x10004), IndexerName("Variable")]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(0x10004), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ResetCurveIDs();
    }

    /// <summary>
    /// Declares only DispIds 6 and 7. Both methods take the state type and output type as In values
    /// plus a VARIANT passed by reference.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE05039-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface QAStateMgr
    {
        /// <summary>
        /// pvarArg is ref and In, so the VARIANT is passed by reference and the call site needs the
        /// ref keyword on an assigned variable. A null object is sent as an empty VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        void DumpStateInfo([In] eQAStateType eType, [In] eOutputType eOutType, [MarshalAs(UnmanagedType.Struct), In] ref object pvarArg);
        /// <summary>
        /// The bool result and plCount both come back from the server. plCount is out, so the
        /// caller gives it no starting value and must read it only after the call returns.
        /// </summary>
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool ValidateState([In] eQAStateType eType, [In] eOutputType eOutType, [In, MarshalAs(UnmanagedType.Struct)] ref object pvarArg, out int plCount);
    }

}
