/*
 * Declares ten page notifications as a dispatch interface under DispIds 1 to 10, plus one delegate
 * for each with a matching name and signature. Unlike the book events, Close here returns a bool
 * instead of taking a ref argument. The other nine return nothing and carry no arguments, so their
 * handlers learn only that the event happened.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("3DE05004-922D-11CF-AC2E-00A024581E5C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface DPageEvents {
        
        /// <summary>
        /// Close is the only member here that returns a value; the bool comes back through the
        /// dispatch call, and DPageEvents_CloseEventHandler returns bool to match.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        bool Close();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void Open();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void save();
        
        /// <summary>
        /// The selection and mouse notifications carry no coordinates, button state or selected
        /// items in their signatures.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void OnSelection();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void OnMButtonDblClick();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void OnLButtonClick();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(7)]
        void OnRButtonClick();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(8)]
        void OnLButtonDblClick();
        
        /// <summary>
        /// BeforeDropToScene and AfterDropToScene are separate notifications under DispIds 9 and
        /// 10, so a sink can handle each one on its own.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(9)]
        void BeforeDropToScene();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(10)]
        void AfterDropToScene();
    }
    
    /// <summary>
    /// This delegate's bool return mirrors Close; every other delegate in this file returns void.
    /// </summary>
    [ComVisible(false)]
    public delegate bool DPageEvents_CloseEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OpenEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_saveEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OnSelectionEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OnMButtonDblClickEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OnLButtonClickEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OnRButtonClickEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_OnLButtonDblClickEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_BeforeDropToSceneEventHandler();
    
    [ComVisible(false)]
    public delegate void DPageEvents_AfterDropToSceneEventHandler();
}
