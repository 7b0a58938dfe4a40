' Declares a COM-imported factory that builds ZMathVector and ZMathPoint objects. Each takes its
' input as a single VARIANT, so arrays or other values must be boxed into Object.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("89976196-72B2-4AB0-A1F3-A5408DCDED10"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZMathUtility

    <DispId(2)> _
    Function CreateMathVector(<[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct])> ByVal varData As Object) As <MarshalAs(UnmanagedType.Interface)> ZMathVector

    <DispId(3)> _
    Function CreateMathPoint(<[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct])> ByVal varData As Object) As <MarshalAs(UnmanagedType.Interface)> ZMathPoint
End Interface
End Namespace
