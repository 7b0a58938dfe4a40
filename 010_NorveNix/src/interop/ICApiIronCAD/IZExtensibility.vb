' Declares a COM-imported interface for adding and removing extension objects that are identified
' by a CLSID string. AddExtensionObject hands its result back as a raw IUnknown reference, which
' callers cast to the interface they need.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("B39740AA-1CFF-4A98-944F-09496C11831E"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZExtensibility

    <DispId(1)> _
    Function AddExtensionObject(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrCLSID As String, <[In]()> ByVal vbSharedBetweenLinks As Boolean) As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.IUnknown)> Object

    <DispId(3)> _
    Sub RemoveExtensionObject(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrCLSID As String, <[In]()> ByVal vbSharedBetweenLinks As Boolean)

End Interface


End Namespace
