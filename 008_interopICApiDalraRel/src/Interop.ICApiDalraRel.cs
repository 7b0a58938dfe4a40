namespace interop.ICApiDalraRel {
    
    
    /// <summary>
    ///The class that will instantiate an instance of ZPrintControl.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("F948D56D-A2F6-4A04-9616-F17CD0CCC16C")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public partial class ZPrintControlClass : IZPrintControl, ZPrintControl {

        /// <summary>
        /// Body is supplied by the COM runtime through the coclass; DispId 7 must match the type
        /// library entry, since late-bound callers dispatch by this number rather than by name.
        /// UnmanagedType.Struct on GetAvailablePrinters means the result arrives as a VARIANT, so
        /// callers must cast the returned object themselves. ZArray, by contrast, is marshalled as
        /// an interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(7)]
        public virtual extern void PrintDocument();

        /// <summary>
        ///Returns a ZArray describing the printers available on the system
        ///</summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(8)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern ZArray GetAvailablePrintersZArray();

        /// <summary>
        ///Returns a count of printers available on the system
        ///</summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(12)]
        public virtual extern int GetAvailablePrintersCount();

        /// <summary>
        ///Returns an array of the printers available on the system
        ///</summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(13)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetAvailablePrinters();
    }
}
