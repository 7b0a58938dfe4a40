/*
 * Lists three notifications, Close, Open and save, as a dispatch interface. It declares one
 * delegate for each, with a matching name and signature, so a handler can be typed to fit exactly
 * one event.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("3DE05008-922D-11CF-AC2E-00A024581E5C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface DModelBookEvents {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Close([In()] ref bool Cancel);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void Open();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void save();
    }
    
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of COM exposure; they are used only from
    /// managed code.
    /// </summary>
    [ComVisible(false)]
    public delegate void DModelBookEvents_CloseEventHandler(
        [In()] ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void DModelBookEvents_OpenEventHandler();
    
    [ComVisible(false)]
    public delegate void DModelBookEvents_saveEventHandler();
}
