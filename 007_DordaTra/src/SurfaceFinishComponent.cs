/*
 * Declares a late-bound COM dispatch interface for a component that holds a surface finish; calls
 * go through IDispatch by DispId, and the runtime supplies every accessor. Application, Shape and
 * Type are read-only, SurfaceFinish can be read and replaced, and a Variable indexer reads or
 * writes an IDispatch object addressed by two VARIANT arguments.
 */
#pragma warning disable 1591

namespace DordaTra
{
    /// <summary>
    /// As with the finish interface, the Guid and the ids, not member order, tie these declarations
    /// to the COM object.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00028F61-0000-0000-C000-000000200046")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface SurfaceFinishComponent
    {
        /// <summary>
        /// Ids 65537 to 65540 sit far above the SurfaceFinish id 1; each must be kept exactly,
        /// since IDispatch looks up members only by these numbers.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65537)]
        object Application
        {
            [System.Runtime.InteropServices.DispIdAttribute(65537)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        [System.Runtime.InteropServices.DispIdAttribute(65538)]
        object Shape
        {
            [System.Runtime.InteropServices.DispIdAttribute(65538)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        [System.Runtime.InteropServices.DispIdAttribute(65539)]
        int Type
        {
            [System.Runtime.InteropServices.DispIdAttribute(65539)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The property is typed as object, so callers cast the result to the SurfaceFinish
        /// interface to use it; the getter and setter share id 1.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        object SurfaceFinish
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Both arguments are VARIANTs (UnmanagedType.Struct), so Type and Index accept any boxable
        /// value such as an int or a string, and the getter returns an IDispatch object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65540)]
        [System.Runtime.CompilerServices.IndexerNameAttribute("Variable")]
        object this[
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object Type, 
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index]
        {
            [System.Runtime.InteropServices.DispIdAttribute(65540)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            get;
            // The param target applies MarshalAs to the assigned value, so the value is passed to
            // the COM object as an IDispatch pointer.
            [System.Runtime.InteropServices.DispIdAttribute(65540)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            set;
        }
    }
}
