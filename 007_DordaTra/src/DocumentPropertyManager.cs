/*
 * Exposes named document properties through COM dispatch. Values are read, written, added and
 * deleted by name and tested for existence, and they are listed by pairing Count with the
 * name-by-index accessor. Values travel as VARIANTs, so any type the COM side supports can be
 * stored.
 */
namespace DordaTra
{

    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("3DE05028-922D-11CF-AC2E-00A024581E5C")]
    [TypeLibType(0x1000)]
    [InterfaceType(2)]
    public interface DocumentPropertyManager
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Property([In, MarshalAs(UnmanagedType.BStr)] string PropertyName);
        /// <summary>
        /// This accessor shares DispId 1 with get_Property, which makes the pair one parameterized
        /// property. The value is passed by ref as a VARIANT.
        /// </summary>
        [DispId(1)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void set_Property([In, MarshalAs(UnmanagedType.BStr)] string PropertyName, [In, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AddProperty([In, MarshalAs(UnmanagedType.BStr)] string PropertyName, [In, MarshalAs(UnmanagedType.Struct)] ref object PropertyValue);
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void DeleteProperty([In, MarshalAs(UnmanagedType.BStr)] string PropertyName);
        /// <summary>
        /// Declared as an indexer named PropertyExists, so manager[name] returns whether the name
        /// is present, not its value.
        /// </summary>
        [IndexerName("PropertyExists")]
        [DispId(4)]
        bool this[[MarshalAs(UnmanagedType.BStr), In] string PropertyName] { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(5)]
        int Count { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// Use this together with Count to enumerate the names; the index is a plain int and the
        /// name comes back as a BSTR.
        /// </summary>
        [DispId(6)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        string get_PropertyNameByIndex([In] int Index);
    }
}
