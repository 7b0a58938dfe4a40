' Declares the COM application interface, matched by its GUID and marked for type equivalence,
' which exposes the active document, the API version as a BSTR string and the host process ID as
' an unsigned integer.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("A5B9AF7D-228B-4ED1-BA42-D51318F7EA20")> _
    Public Interface IZBaseApp

        <DispId(5)> _
        Property ActiveDoc() As <MarshalAs(UnmanagedType.Interface)> IZDoc

        <DispId(10)> _
        ReadOnly Property ApiVersion() As <MarshalAs(UnmanagedType.BStr)> String

        <DispId(21)> _
        Function GetProcessID() As UInteger

    End Interface

End Namespace
