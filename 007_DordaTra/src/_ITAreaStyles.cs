/*
 * Gives managed code typed access to a native COM collection of styles, as an interface that the
 * runtime implements with a wrapper around the native object. Callers use Count, Item,
 * GetEnumerator, Add and Remove on the collection, read the owning Application and Parent objects,
 * and get or set ActiveStyle.
 */
namespace DordaTra {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Collections;
    using System.Reflection;
    
    
    /// <summary>
    /// Declared with ComImport and InterfaceType InterfaceIsIUnknown (value 1), so the method order below
    /// must match the COM vtable exactly; reordering or inserting members breaks every call.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [DefaultMember("Item")]
    [Guid("3DE00015-922D-11CF-AC2E-00A024581E5C")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface _ITAreaStyles {

        [DispId(1)]
        object Application {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }

        [DispId(3)]
        object Parent {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
        }

        /// <summary>
        /// This property is write-only and marked restricted in the type library, and the native
        /// side receives the new parent as an IUnknown pointer rather than an IDispatch.
        /// </summary>
        [DispId(4)]
        object _Parent {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IUnknown)]
            set;
        }

        [DispId(5)]
        int Count {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(6)]
        object ActiveStyle {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }
        
        /// <summary>
        /// Index is marshaled as a VARIANT, so callers can pass any boxed value, and the native
        /// collection decides which kinds it accepts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
        
        /// <summary>
        /// The custom marshaler wraps the returned native enumerator as a managed IEnumerator,
        /// which lets foreach walk the collection.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// Name is passed as a BSTR, and the new style comes back as an IDispatch object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([In()] [MarshalAs(UnmanagedType.BStr)] string Name);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Remove([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
    }
}
