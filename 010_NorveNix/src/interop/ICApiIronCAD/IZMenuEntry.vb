' Declares a COM-imported menu entry whose display text and description are read-write strings
' marshalled as BSTRs.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD

<System.Runtime.InteropServices.Guid("634B8B2C-1171-43B3-A064-746B7FB003DC"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZMenuEntry

    <DispId(1)> _
    Property Text() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(7)> _
    Property Description() As <MarshalAs(UnmanagedType.BStr)> String


End Interface

End Namespace
