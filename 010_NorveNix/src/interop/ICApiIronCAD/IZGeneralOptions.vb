' Declares two COM-imported option interfaces. IZBaseAppOptions hands out a ZGeneralOptions object
' through General, and IZGeneralOptions exposes DialogPrecision as a read-write integer.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("635694A5-0A8D-4711-9D89-3D944122DD54"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZBaseAppOptions

    <DispId(2)> _
    ReadOnly Property General() As <MarshalAs(UnmanagedType.Interface)> ZGeneralOptions

End Interface


<System.Runtime.InteropServices.Guid("5848F1F8-3FD4-4C3E-A3A4-68B4AD5069EA"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZGeneralOptions

    <DispId(1)> _
    Property DialogPrecision() As Integer

End Interface


End Namespace
