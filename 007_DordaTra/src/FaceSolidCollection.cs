/*
 * Declares a COM dispatch collection with a Count and an indexed Item that returns each element as
 * an IDispatch object.
 */
using System;
using System.CodeDom.Compiler;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    /// <summary>
    /// DefaultMember names Item as the default, which matches its DispId 0, the id COM treats as an
    /// object's default value.
    /// </summary>
    [ComImport, Guid("3DE04020-922D-11CF-AC2E-00A024581E5C"), DefaultMember("Item"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface FaceSolidCollection
    {
        [DispId(1)]
        int Count { [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Index is passed in only; the interface does not fix its base or its range.
        /// </summary>
        [DispId(0), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In] int Index);
    }
}
