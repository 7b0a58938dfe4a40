/*
 * Declares a read-only COM dispatch interface for text split into tokens. Tokens gives a count,
 * the Token indexer returns each token as an IDispatch object, and Text returns the whole text as
 * a BSTR string.
 */
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra
{
    [ComImport, Guid("3DE04029-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface FormattedText
    {
        /// <summary>
        /// Application is marshalled explicitly as an IDispatch pointer here, whereas Facet and
        /// Facets leave it unmarked.
        /// </summary>
        [DispId(1)]
        object Application { [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(2)]
        int Tokens { [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// IndexerName exposes this indexer as Token, and its int index is marked In only.
        /// </summary>
        [IndexerName("Token"), DispId(3)]
        object this[[In] int Index] { [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(4)]
        string Text { [return: MarshalAs(UnmanagedType.BStr)] [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }
}
