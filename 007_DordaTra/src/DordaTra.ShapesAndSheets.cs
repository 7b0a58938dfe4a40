/*
 * Declares late-bound COM dispatch interfaces for an external modeling application: mass-property
 * results for a body, a collection of shapes, a drawing sheet, a collection of sheets, and a
 * component with indexed variables. Every interface is IDispatch-only and ComImport, so each call
 * is routed through IDispatch::Invoke by its DispId, not by vtable slot or member name. Renaming a
 * member is harmless, but a DispId or parameter order that does not match the server breaks or
 * misroutes the call. Most navigation members return plain object (an IDispatch pointer), which
 * callers cast to one of these interfaces.
 */
namespace DordaTra
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.CompilerServices;
  using System.Reflection;
  using System.Collections;

  /// <summary>
  /// Mass-property results for a body. Density and Accuracy are the only writable members and act
  /// as inputs; every other numeric member is read-only and is reported by the server.
  /// </summary>
  [ComImport, Guid("460219A0-88B3-11CF-B2F0-0020AFD83F7D"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  public interface ShapeAnalysis
  {

    /// <summary>
    /// Density is an input to the mass properties. Set it before reading Mass or the inertia
    /// values; the volume-based values are then scaled by this density.
    /// </summary>
    [DispId(1)]
    double Density { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] set; }


    [DispId(2)]
    double Accuracy { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }


    /// <summary>
    /// This is read-only and separate from the writable Accuracy, so a caller can compare what was
    /// requested with the value the server reports it reached.
    /// </summary>
    [DispId(3)]
    double AchievedAccuracy { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; }


    [DispId(4)]
    double Volume { [MethodImpl(MethodImplOptions.InternalCall), DispId(4)] get; }


    [DispId(5)]
    double Mass { [MethodImpl(MethodImplOptions.InternalCall), DispId(5)] get; }


    [DispId(6)]
    double CenterOfGravityX { [MethodImpl(MethodImplOptions.InternalCall), DispId(6)] get; }


    [DispId(7)]
    double CenterOfGravityY { [MethodImpl(MethodImplOptions.InternalCall), DispId(7)] get; }


    [DispId(8)]
    double CenterOfGravityZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(8)] get; }


    [DispId(9)]
    double Area { [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] get; }


    /// <summary>
    /// The six inertia values Ixx through Izx are plain doubles, each fetched in its own dispatch
    /// call. Reading the full set costs six Invoke round trips.
    /// </summary>
    [DispId(10)]
    double Ixx { [MethodImpl(MethodImplOptions.InternalCall), DispId(10)] get; }


    [DispId(11)]
    double Iyy { [MethodImpl(MethodImplOptions.InternalCall), DispId(11)] get; }


    [DispId(12)]
    double Izz { [MethodImpl(MethodImplOptions.InternalCall), DispId(12)] get; }


    [DispId(13)]
    double Ixy { [MethodImpl(MethodImplOptions.InternalCall), DispId(13)] get; }


    [DispId(14)]
    double Iyz { [MethodImpl(MethodImplOptions.InternalCall), DispId(14)] get; }


    [DispId(15)]
    double Izx { [MethodImpl(MethodImplOptions.InternalCall), DispId(15)] get; }


    [DispId(16)]
    double PrincipalMoment1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(16)] get; }


    [DispId(17)]
    double PrincipalMoment2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(17)] get; }


    [DispId(18)]
    double PrincipalMoment3 { [MethodImpl(MethodImplOptions.InternalCall), DispId(18)] get; }


    /// <summary>
    /// The nine PrincipalAxis values are read one component at a time, and the last two letters of
    /// each name identify that component. Consumers rebuild the 3x3 set themselves, since no member
    /// returns it as one array.
    /// </summary>
    [DispId(19)]
    double PrincipalAxisUu { [MethodImpl(MethodImplOptions.InternalCall), DispId(19)] get; }


    [DispId(20)]
    double PrincipalAxisUv { [MethodImpl(MethodImplOptions.InternalCall), DispId(20)] get; }


    [DispId(21)]
    double PrincipalAxisUw { [MethodImpl(MethodImplOptions.InternalCall), DispId(21)] get; }


    [DispId(22)]
    double PrincipalAxisVu { [MethodImpl(MethodImplOptions.InternalCall), DispId(22)] get; }


    [DispId(23)]
    double PrincipalAxisVv { [MethodImpl(MethodImplOptions.InternalCall), DispId(23)] get; }


    [DispId(24)]
    double PrincipalAxisVw { [MethodImpl(MethodImplOptions.InternalCall), DispId(24)] get; }


    [DispId(25)]
    double PrincipalAxisWu { [MethodImpl(MethodImplOptions.InternalCall), DispId(25)] get; }


    [DispId(26)]
    double PrincipalAxisWv { [MethodImpl(MethodImplOptions.InternalCall), DispId(26)] get; }


    [DispId(27)]
    double PrincipalAxisWw { [MethodImpl(MethodImplOptions.InternalCall), DispId(27)] get; }


    /// <summary>
    /// Application and Parent are typed as object. Callers must cast the returned dispatch object
    /// to whatever interface they expect.
    /// </summary>
    [DispId(28)]
    object Application { [MethodImpl(MethodImplOptions.InternalCall), DispId(28)] get; }


    [DispId(29)]
    object Parent { [MethodImpl(MethodImplOptions.InternalCall), DispId(29)] get; }

  }


  /// <summary>
  /// Collection of shapes. DefaultMember("Item") together with DispId 0 on Item makes Item the
  /// default value, so late-bound callers can index the collection directly. IEnumerable support
  /// comes from the DispId -4 enumerator.
  /// </summary>
  [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), DefaultMember("Item"), Guid("00028FD1-0000-0000-C000-000000000046")]
  public interface Shapes : IEnumerable
  {

    [DispId(1)]
    object Application {[DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(2)]
    object Parent {[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(3)]
    int Count {[DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }

    /// <summary>
    /// The filename travels as a VARIANT (UnmanagedType.Struct), not a BSTR, so any value that can
    /// be converted to a VARIANT is passed through unchanged. The new shape comes back as an
    /// IDispatch object.
    /// </summary>
    [DispId(4)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Add([MarshalAs(UnmanagedType.Struct), In] object filename);

    [DispId(5)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void Remove([MarshalAs(UnmanagedType.Struct), In] object Shape);

    /// <summary>
    /// DispId 0 is the standard dispatch value member. Whether Index counts from zero or one is
    /// decided by the server, not by this declaration.
    /// </summary>
    [DispId(0)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Item([In] int Index);

    /// <summary>
    /// The argument must be an object the marshaler can pass as IDispatch, and the result comes
    /// back as a bool.
    /// </summary>
    [DispId(7)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    bool IsMember([MarshalAs(UnmanagedType.IDispatch), In] object pShape);

    [DispId(8)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void Export([MarshalAs(UnmanagedType.BStr), In] string filename, [In] int format);

    /// <summary>
    /// DispId -4 is the standard new-enum id. The EnumeratorToEnumVariantMarshaler wraps the
    /// returned IEnumVARIANT as an IEnumerator, so foreach works over the collection. The new
    /// modifier hides IEnumerable.GetEnumerator so that foreach uses this marshaled version.
    /// </summary>
    [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
    [DispId(-4)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    new IEnumerator GetEnumerator();
  }

  /// <summary>
  /// A single drawing sheet. It exposes layout and display settings, the elements placed on it, and
  /// factory methods that create views from a scene.
  /// </summary>
  [ComImport, Guid("3DE05016-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  public interface Sheet
  {

    [DispId(1)]
    object Application {[DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(2)]
    EyeSheetLayoutModes LayoutMode {[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }


    [DispId(3)]
    double ViewScale { [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }


    [DispId(4)]
    double FitViewScale { [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }


    [DispId(5)]
    bool ZeroWidthLines {[DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In] set; }


    [DispId(6)]
    object PrinterControl {[DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    /// <summary>
    /// IndexerName("Elements") gives the indexer that name outside C#. It is a get-only
    /// parameterized property whose one VARIANT argument is marked Optional, and it returns the
    /// matching elements as an IDispatch object.
    /// </summary>
    [IndexerName("Elements")]
    [DispId(7)]
    object this[[MarshalAs(UnmanagedType.Struct), In, Optional] object vType] {[DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(8)]
    object ModelBook {[DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(9)]
    string Name {[DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

    [DispId(10)]
    object ExportDrawingControl {[DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    /// <summary>
    /// Creates a view from a scene and configuration name. The view direction is given as two
    /// vectors split into separate doubles, look (X, Y, Z) followed by up (X, Y, Z). Dispatch
    /// arguments are positional, so these six doubles must stay in this order.
    /// </summary>
    [DispId(11)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object CreateStandardView([MarshalAs(UnmanagedType.IDispatch), In] object Scene, 
      [MarshalAs(UnmanagedType.BStr), In] string ConfigName, [In] EyeViewTypes ViewType, [In] double FrontLookX, [In] double FrontLookY, [In] double FrontLookZ, [In] double FrontUpX, 
      [In] double FrontUpY, [In] double FrontUpZ);

    /// <summary>
    /// Like CreateStandardView, but with no view-type argument; the direction comes only from the
    /// look and up vectors. The parameter order is again look X, Y, Z and then up X, Y, Z, and it
    /// must not be reordered.
    /// </summary>
    [DispId(12)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object CreateGeneralView([MarshalAs(UnmanagedType.IDispatch), In] object Scene, 
      [MarshalAs(UnmanagedType.BStr), In] string ConfigName, [In] double ViewLookX, [In] double ViewLookY, [In] double ViewLookZ, [In] double ViewUpX, [In] double ViewUpY, 
      [In] double ViewUpZ);

  }

  /// <summary>
  /// Collection of sheets. It uses the same pattern as Shapes: Item at DispId 0 is the default
  /// member, and enumeration goes through the DispId -4 marshaled enumerator.
  /// </summary>
  [ComImport, Guid("3DE05014-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), DefaultMember("Item")]
  public interface Sheets : IEnumerable
  {

    [DispId(1)]
    object Application {[DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

    [DispId(2)]
    int Count {[DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }

    [DispId(3)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    void UpdateAllViews();

    /// <summary>
    /// Both arguments are optional VARIANTs, so a sheet can be added with a name, with a template,
    /// with both, or with neither. The new sheet is returned as an IDispatch object.
    /// </summary>
    [DispId(4)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Add([MarshalAs(UnmanagedType.Struct), In, Optional] object SheetName, [MarshalAs(UnmanagedType.Struct), In, Optional] object ForTemplate);

    [DispId(0)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object Item([In] int Index);

    [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
    [DispId(-4)]
    [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    new IEnumerator GetEnumerator();
  }

  /// <summary>
  /// A component with one writable flag and an indexed Variable property. Its DispIds live in a
  /// different numeric range from the other interfaces, so they must be copied exactly as declared.
  /// </summary>
  [ComImport, Guid("00028F61-0000-0000-C000-000000400046"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  public interface SizeBoxComponent
  {

    [DispId(65537)]
    object Application {[DispId(65537), MethodImpl(MethodImplOptions.InternalCall)] get; }

    [DispId(65538)]
    object Shape {[DispId(65538), MethodImpl(MethodImplOptions.InternalCall)] get; }

    [DispId(65539)]
    int Type {[DispId(65539), MethodImpl(MethodImplOptions.InternalCall)] get; }

    [DispId(1)]
    bool PermitReset {[DispId(1), MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(1), MethodImpl(MethodImplOptions.InternalCall)] set; }

    /// <summary>
    /// Named Variable outside C#. The indexer takes two VARIANT keys, Type and Index, and both the
    /// getter result and the setter value are marshaled as IDispatch. Any value assigned through it
    /// must therefore be a dispatch object, not a plain number or string.
    /// </summary>
    [IndexerName("Variable")]
    [DispId(65540)]
    object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index] {[DispId(65540), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(65540), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }
  }
}
