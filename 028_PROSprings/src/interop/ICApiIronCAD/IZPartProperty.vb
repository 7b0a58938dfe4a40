' Declares the COM physical properties of a part. It has a read-write mass density and a material
' name that is read and written together with a flag saying whether only this part uses that
' material.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <Guid("97DF72DC-6916-4C58-AF9D-0B927534818C")> _
    <TypeIdentifier()> _
    Public Interface IZPartProperty


        <DispId(1)> _
        Property MassDensity() As Double

        ''' <summary>
        ''' Both parameters are Out-only, so callers need not set them before the call.
        ''' </summary>
        <DispId(5)> _
        Sub GetMaterialName( _
           <System.Runtime.InteropServices.Out(), MarshalAs(UnmanagedType.BStr)> ByRef pbstrName As String, _
           <System.Runtime.InteropServices.Out()> ByRef pvbUseByOnlyThisPart As Boolean)

        <DispId(6)> _
        Sub SetMaterialName( _
           <System.Runtime.InteropServices.In(), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, _
           <System.Runtime.InteropServices.In()> ByVal vbUseByOnlyThisPart As Boolean)

    End Interface

End Namespace
