/*
 * Declares COM dispatch interfaces for objects that live in an external COM server: a style for
 * labelled curves, a single layer, and the collection of layers. None of the members has a body.
 * The runtime resolves each call through IDispatch::Invoke using the DispId in its attributes, so
 * the DispIds, not the C# names, decide which server member runs. A caller usually starts at
 * Layers, takes objects from Item, Add or enumeration as plain object, and casts them to Layer or
 * another interface. Each getter and setter goes straight to the server, and nothing is held on
 * the managed side.
 */
namespace DordaTra
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// A dispatch-only view of a curve style. It covers line colour and width, start and end
    /// symbols, corner, end and join handling, a list of gaps, and label font, size, position and
    /// orientation. Casting a returned object to this interface makes a QueryInterface call with
    /// the Guid below, so the Guid has to match the server's interface id.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE2D004-922D-11CF-AC2E-00A024581E5C")]
    public interface LabelCurveStyle
    {
        /// <summary>
        /// The owning application comes back as a bare IDispatch in an object, so callers must cast
        /// it themselves.
        /// </summary>
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// The property's DispId is written in decimal and its accessor's in hex, but both are the
        /// same number, since 0x65 is 101. If either is changed, the two must still agree.
        /// </summary>
        [DispId(101)]
        bool IsUsed { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x65)] get; }

        [DispId(102)]
        bool IsOverride { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x66)] get; }

        /// <summary>
        /// Here 103 and 0x67 are the same id. The BStr marshalling turns the string into a COM BSTR
        /// in both directions.
        /// </summary>
        [DispId(103)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x67)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x67)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        [DispId(0xc9)]
        int Color { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc9)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc9)] [param: In] set; }

        [DispId(0xd0)]
        object EndSymbol { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xd0)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0xf5)]
        string Font { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf5)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf5)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        [DispId(0xf3)]
        EyeDimFontType FontType { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf3)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf3)] [param: In] set; }

        [DispId(0xf4)]
        double FontSize { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf4)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf4)] [param: In] set; }

        /// <summary>
        /// Owner is marshalled as IUnknown rather than IDispatch. TypeLibFunc(1) flags it as
        /// restricted in the type library, and ID below carries the same flag.
        /// </summary>
        [DispId(10)]
        object Owner { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(10), TypeLibFunc(1)] [return: MarshalAs(UnmanagedType.IUnknown)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(10), TypeLibFunc(1)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }

        [DispId(7)]
        int ID { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7), TypeLibFunc(1)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7), TypeLibFunc(1)] [param: In] set; }

        [DispId(3)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        [DispId(4)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// StartSymbol and EndSymbol have getters only, so the symbol objects can be read through
        /// this interface but never replaced through it.
        /// </summary>
        [DispId(0xcf)]
        object StartSymbol { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcf)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(5)]
        EyeObjectType Type { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)] get; }

        [DispId(2)]
        int Index { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)] get; }

        [DispId(0xca)]
        double Width { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xca)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xca)] [param: In] set; }

        [DispId(0xf6)]
        EyeDimTextPosType TextPosType { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf6)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xf6)] [param: In] set; }

        [DispId(0xce)]
        bool TidyCorners { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xce)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xce)] [param: In] set; }

        [DispId(0xcc)]
        EyeStyleEndCondition EndCondition { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcc)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcc)] [param: In] set; }

        [DispId(0xcd)]
        EyeStyleJoinCondition JoinCondition { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcd)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcd)] [param: In] set; }

        /// <summary>
        /// GapCount is read-only. The gap list changes only through SetGap and SetGaps.
        /// </summary>
        [DispId(0xcb)]
        int GapCount { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcb)] get; }

        /// <summary>
        /// Both results come back through out parameters in one call, and SetTextOrientation takes
        /// the same pair. An orientation and an angle are always read or written together.
        /// </summary>
        [DispId(0x60010027), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void GetTextOrientation(out EyeDimOrientation Orientation, out double Angle);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xfa)]
        double GetGap([In] int Index);
        [DispId(0x60010028), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SetTextOrientation([In] EyeDimOrientation Orientation, [In] double Angle);

        /// <summary>
        /// Count and the array arrive together. Array parameters on COM interfaces marshal as
        /// SAFEARRAY by default, so Gaps comes back as a newly allocated managed array.
        /// </summary>
        [DispId(0xfd), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void GetGaps(out int Count, out double[] Gaps);
        /// <summary>
        /// Count goes to the server exactly as given. It is not taken from Gaps.Length, so the
        /// caller decides what count the server sees.
        /// </summary>
        [DispId(0xfc), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SetGaps([In] int Count, [In] double[] Gaps);
        /// <summary>
        /// Changes a single entry in place, where SetGaps replaces the whole list. The server
        /// decides which positions an Index may name.
        /// </summary>
        [DispId(0xfb), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SetGap([In] int Index, [In] double gapValue);
    }

    /// <summary>
    /// A dispatch-only view of one layer, with its name, description, colour settings, visibility
    /// and lock state. The DispIds are defined per interface: 0xc9 is ApplyColor here but Color in
    /// LabelCurveStyle. A member copied between these interfaces must keep the id of the interface
    /// it is copied into.
    /// </summary>
    [ComImport, Guid("3DE2D03E-922D-11CF-AC2E-00A024581E5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Layer
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(10)]
        object Owner { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(10), TypeLibFunc(1)] [return: MarshalAs(UnmanagedType.IUnknown)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(10), TypeLibFunc(1)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }

        [DispId(7)]
        int ID { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7), TypeLibFunc(1)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(7), TypeLibFunc(1)] [param: In] set; }

        /// <summary>
        /// ApplyColor, HasColor and Color use three neighbouring ids, 0xc9, 0xca and 0xcb, in a
        /// different order from their declarations. HasColor can only be read.
        /// </summary>
        [DispId(0xc9)]
        bool ApplyColor { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc9)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc9)] [param: In] set; }

        [DispId(0xcb)]
        int Color { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcb)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcb)] [param: In] set; }

        [DispId(0xca)]
        bool HasColor { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xca)] get; }

        /// <summary>
        /// Locked is read and written through to the server on each access.
        /// </summary>
        [DispId(0xcc)]
        bool Locked { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcc)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xcc)] [param: In] set; }

        [DispId(3)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        /// <summary>
        /// In Layer, Parent uses id 4 and Name uses id 3. In Layers, id 3 is Parent.
        /// </summary>
        [DispId(4)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// As in LabelCurveStyle, the property id 103 and the accessor id 0x67 are one value.
        /// </summary>
        [DispId(103)]
        string Description { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x67)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x67)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        /// <summary>
        /// Type reports the object's kind as a value of the EyeObjectType enum, read from the
        /// server.
        /// </summary>
        [DispId(5)]
        EyeObjectType Type { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)] get; }

        [DispId(2)]
        int Index { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)] get; }

        /// <summary>
        /// Visible uses id 0xc8, which sits next to the colour and lock ids.
        /// </summary>
        [DispId(0xc8)]
        bool Visible { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc8)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0xc8)] [param: In] set; }

        [DispId(0x65)]
        bool IsUsed { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x65)] get; }

        [DispId(0x66)]
        bool IsOverride { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x66)] get; }
    }

    /// <summary>
    /// A dispatch-only layer collection. DefaultMember names Item, which carries DispId 0, the
    /// standard dispatch default member. A late-bound client that invokes the collection object
    /// itself therefore reaches Item.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("3DE00002-922D-11CF-AC2E-00A024581E5C"), DefaultMember("Item"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Layers : IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard new-enumerator id. The custom marshaler wraps the IEnumVARIANT
        /// the server returns in an IEnumerator, so foreach over Layers works. The new modifier
        /// hides IEnumerable.GetEnumerator, and TypeLibFunc(0x40) marks the member hidden.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(-4), TypeLibFunc(0x40)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// Index is marshalled as a VARIANT, so any value COM can wrap in one is passed along.
        /// Which kinds of key resolve to a layer is up to the server. The result is an IDispatch
        /// object for the caller to cast to Layer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// The name is sent as a BSTR. The resulting object comes back as IDispatch, not as Layer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x32)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([In, MarshalAs(UnmanagedType.BStr)] string Name);
        /// <summary>
        /// Remove takes the same VARIANT key as Item and returns nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x33)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// The getter and the setter both marshal the value as IDispatch, so an object obtained
        /// from Item or Add can be assigned back unchanged.
        /// </summary>
        [DispId(6)]
        object ActiveLayer { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(5)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(5)] get; }

        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Parent can only be read, at id 3. _Parent below is a separate member with id 4 that can
        /// only be written, passes an IUnknown, and is flagged restricted.
        /// </summary>
        [DispId(3)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(4)]
        object _Parent { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(4), TypeLibFunc(1)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }
    }
}
