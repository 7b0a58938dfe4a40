' Declares a COM-imported ray-test result that exposes the hit element, the hit point as a
' ZMathPoint and the normal direction as a ZMathVector.
Imports System.Runtime.InteropServices


Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("F7A0E5CB-6742-4DE2-A177-F3D3DD4CBA31"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZRayTestResult

    <DispId(1)> _
    ReadOnly Property HitElement() As <MarshalAs(UnmanagedType.Interface)> IZElement

    <DispId(2)> _
    ReadOnly Property HitPoint() As <MarshalAs(UnmanagedType.Interface)> ZMathPoint

    <DispId(3)> _
    ReadOnly Property NormalDirection() As <MarshalAs(UnmanagedType.Interface)> ZMathVector
End Interface
End Namespace
