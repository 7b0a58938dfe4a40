/*
 * Declares a late-bound COM dispatch interface for a curve with three integer members. Each call
 * goes through IDispatch by its DispId, and the runtime supplies the implementation.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("0002C531-0000-0000-C000-000000000050")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Curve {
        
        [DispId(1)]
        int Type {
            [DispId(1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(2)]
        int Index {
            [DispId(2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Datum is the only writable member; its getter and setter share DispId 3, and Invoke
        /// tells them apart by the property-get or property-put flag.
        /// </summary>
        [DispId(3)]
        int Datum {
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
    }
}
