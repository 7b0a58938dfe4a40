/*
 * Gives read-only access over COM dispatch to a table object and to row-info objects. RowInfoCount
 * reports a number, and the BOMRowInfo indexer fetches one row-info object at a time by integer
 * position.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("3DE04018-922D-11CF-AC2E-00A024581E5C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface CustomBOMHook {
        
        [DispId(1)]
        object BOMTable {
            [DispId(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }
        
        [DispId(2)]
        int RowInfoCount {
            [DispId(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// IndexerName makes this indexer appear as BOMRowInfo to reflection and other languages,
        /// while C# code still writes hook[i]. It has no setter, so entries cannot be replaced from
        /// managed code.
        /// </summary>
        [DispId(3)]
        [IndexerName("BOMRowInfo")]
        object this[
            [In()] int Index] {
            [DispId(3)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }
    }
}
