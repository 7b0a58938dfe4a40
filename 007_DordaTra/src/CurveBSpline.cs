/*
 * Describes a B-spline curve as a COM dispatch interface. Its first three members reuse DispIds 1
 * to 3 exactly as the plain curve interface does, so a late-bound call to those ids reaches the
 * same members on either. Two setter methods define the shape in one call from VARIANT arguments,
 * and the read-only properties and indexed getters read it back. Calls are matched by DispId, not
 * by declaration order, so moving members in the source changes nothing, while renumbering a
 * DispId breaks binding.
 */
namespace DordaTra {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [Guid("00028F45-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface CurveBSpline {
        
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
        
        [DispId(3)]
        int Datum {
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Degree, Periodic and Closed have no setters here; the only shown way to supply new
        /// values is through SetDefinition or SetDefinitionByFitPoints.
        /// </summary>
        [DispId(6)]
        int Degree {
            [DispId(6)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(7)]
        bool Periodic {
            [DispId(7)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(8)]
        bool Closed {
            [DispId(8)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// These four int properties share names with the setters' VARIANT arguments and with the
        /// indexed getters, but nothing in the interface ties them together, so the valid index
        /// range is decided by the COM object.
        /// </summary>
        [DispId(9)]
        int ControlPoints {
            [DispId(9)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(10)]
        int FitPoints {
            [DispId(10)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(11)]
        int Weights {
            [DispId(11)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(12)]
        int Knots {
            [DispId(12)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// UnmanagedType.Struct sends each object argument as a VARIANT, so a managed array, a
        /// scalar or null (VT_EMPTY) can be passed, and the COM side decides what it accepts.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void SetDefinition(
            int Degree, 
            bool Periodic, 
            bool Closed, 
            [MarshalAs(UnmanagedType.Struct)] object ControlPoints, 
            [MarshalAs(UnmanagedType.Struct)] object Weights, 
            [MarshalAs(UnmanagedType.Struct)] object Knots);
        
        /// <summary>
        /// Takes the same argument list as SetDefinition under DispId 5, except that the point list
        /// is fit points rather than control points.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void SetDefinitionByFitPoints(
            int Degree, 
            bool Periodic, 
            bool Closed, 
            [MarshalAs(UnmanagedType.Struct)] object FitPoints, 
            [MarshalAs(UnmanagedType.Struct)] object Weights, 
            [MarshalAs(UnmanagedType.Struct)] object Knots);
        
        /// <summary>
        /// X and Y are passed by reference so the COM side can write both coordinates of the point
        /// at Index back into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(13)]
        void GetControlPoint(
            int Index, 
            ref double X, 
            ref double Y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(14)]
        void GetFitPoint(
            int Index, 
            ref double X, 
            ref double Y);
        
        /// <summary>
        /// Each call returns one value, so reading every weight or knot costs one dispatch call per
        /// index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(15)]
        double GetWeight(int Index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(16)]
        double GetKnot(int Index);
    }
}
