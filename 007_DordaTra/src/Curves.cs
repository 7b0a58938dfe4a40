/*
 * Exposes a numbered collection over COM dispatch. Count reports a size, the indexer reads or
 * replaces an entry as an IDispatch object, and Remove deletes one entry by position.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("00028F1D-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Curves {
        
        [DispId(1)]
        int Count {
            [DispId(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Application comes back as a plain object marshalled from a VARIANT, with no interface
        /// type given.
        /// </summary>
        [DispId(2)]
        object Application {
            [DispId(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void Remove(int Index);
        
        /// <summary>
        /// Both accessors use DispId 4 and pass the entry as an IDispatch pointer; a caller must
        /// cast the returned object to a typed interface such as Curve before using its members.
        /// </summary>
        [DispId(4)]
        object this[
            int Index] {
            [DispId(4)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [DispId(4)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }
    }
}
