' Declares a COM-imported drawing document whose sheets can be counted or fetched together as a
' ZArray, and whose content UpdateAll refreshes.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("A7C6ECCB-D616-45F4-8E79-AF5DE63D3895"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZDrawingDoc

    <DispId(2)> _
    Function GetTDSheetsCount() As Integer

    <DispId(7)> _
    Function GetTDSheetsZArray() As <MarshalAs(UnmanagedType.Interface)> ZArray

    <DispId(11)> _
    Sub UpdateAll()
End Interface


End Namespace
