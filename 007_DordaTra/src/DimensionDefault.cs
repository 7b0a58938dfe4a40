/*
 * Holds two readable and writable settings over COM dispatch: an angle value as a double and a
 * bool flag. The interface declares no link between them, so each is read and written with its own
 * dispatch call.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("3DE0501E-922D-11CF-AC2E-00A024581E5C")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface DimensionDefault {
        
        [DispId(1)]
        double AngularLocation {
            [DispId(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            // [param: In] marks the assigned value as input only, so nothing is copied back to the
            // caller after the property put.
            [DispId(1)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Under dispatch the bool crosses as a VARIANT_BOOL; the getter and setter share DispId 2
        /// and differ only in the Invoke flags.
        /// </summary>
        [DispId(2)]
        bool UseAngularLocation {
            [DispId(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(2)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
    }
}
