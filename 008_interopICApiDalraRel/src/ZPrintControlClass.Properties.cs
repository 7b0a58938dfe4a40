// The print control's interfaces (IZPrintControl, ZPrintControl, ZArray) are the typed host API's.
global using interop.ICApiIronCAD;

namespace interop.ICApiDalraRel {

    /// <summary>
    /// The print settings of IZPrintControl that the coclass lacked; like its methods, their bodies are
    /// supplied by the COM runtime.
    /// </summary>
    public partial class ZPrintControlClass {
        /// <summary>
        /// With no managed body, none of these accessors checks its value on this side, so any int,
        /// including zero or a negative, goes to the host unchanged and only the host can reject
        /// it.
        /// </summary>
        public virtual extern int Printer { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern int Copies { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Because each property is virtual, a derived class can override its accessors, and calls
        /// made through this class then run that override instead of the runtime-supplied body.
        /// </summary>
        public virtual extern int PrintMethod { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern int PrintMode { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern int PrintQuality { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// No MarshalAs is given for this string, so it crosses with the runtime's default string
        /// marshaling for the call.
        /// </summary>
        public virtual extern string PrintRangeString { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// The type eZPrintRange is resolved through the global using of interop.ICApiIronCAD. An
        /// enum crosses as its underlying integer, so a value the host returns with no named member
        /// still reads.
        /// </summary>
        public virtual extern eZPrintRange PrintRangeType { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// These bool flags keep no state on the managed side, so each read goes to the host and
        /// returns what it holds at that moment.
        /// </summary>
        public virtual extern bool ScaleToFitPage { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern bool FittedPagePrint { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern bool UseZeroWidthLines { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
    }
}
