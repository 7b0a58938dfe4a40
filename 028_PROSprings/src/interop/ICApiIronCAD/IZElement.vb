' Declares the COM element interface, matched by GUID. It exposes an integer Id, the owning
' application interface, and a custom property manager chosen by a Boolean shared argument.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("69EF5583-A26D-4913-A2F6-DBFF73E1B8A3")> _
    Public Interface IZElement

        <DispId(2)> _
        ReadOnly Property Id() As Integer

        <DispId(16)> _
        ReadOnly Property Application() As <MarshalAs(UnmanagedType.Interface)> IZBaseApp

        <DispId(17)> _
        ReadOnly Property CustomPropMgr( _
           <System.Runtime.InteropServices.In()> ByVal vbShared As Boolean) As <MarshalAs(UnmanagedType.Interface)> ZCustomPropMgr

    End Interface

End Namespace
