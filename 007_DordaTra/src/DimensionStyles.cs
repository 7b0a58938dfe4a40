/*
 * Declares a COM dispatch interface over a collection of dimension style objects, so managed code
 * can look styles up, add and remove them, read their count and get or set the active one. Each
 * member is bound to the COM object by its DispId. Objects cross the boundary as IDispatch or
 * VARIANT values, so callers get back plain object references that must be cast.
 */
namespace DordaTra
{

    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("3DE00006-922D-11CF-AC2E-00A024581E5C")]
    [TypeLibType(4096)]
    [DefaultMember("Item")]
    [InterfaceType(2)]
    public interface DimensionStyles : IEnumerable
    {
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        object Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [TypeLibFunc(0x40)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        new IEnumerator GetEnumerator();
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(3)]
        object Parent { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Only a setter is declared, and it takes an IUnknown rather than the IDispatch that
        /// Parent returns.
        /// </summary>
        [DispId(4)]
        object _Parent { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [TypeLibFunc(1)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(50)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object Add([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Color);
        [DispId(5)]
        int Count { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] get; }
        [DispId(6)]
        object ActiveStyle { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.IDispatch)] set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x33)]
        void Remove([In, MarshalAs(UnmanagedType.Struct)] object Index);
    }
}
