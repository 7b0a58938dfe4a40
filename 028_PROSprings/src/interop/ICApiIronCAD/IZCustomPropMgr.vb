' Declares a COM manager for named custom properties, where each entry is reached by an integer
' index and Count gives how many there are. GetAt reads an entry, RemoveAt deletes one by index,
' and AddCustomProp adds one by name.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <Guid("2ABEB1AE-964D-4259-AF70-2BC3E8E0AAB0")> _
    <TypeIdentifier()> _
    Public Interface IZCustomPropMgr

        ''' <summary>
        ''' Both results are Out-only, so nothing is sent in through them; the name comes back as a
        ''' BSTR and the value as a VARIANT.
        ''' </summary>
        <DispId(2)> _
        Sub GetAt( _
           <System.Runtime.InteropServices.In()> ByVal lIndex As Integer, _
           <Out(), _
           MarshalAs(UnmanagedType.BStr)> ByRef pbstrName As String, _
           <Out(), _
           MarshalAs(UnmanagedType.Struct)> ByRef pvarValue As Object)

        <DispId(6)> _
        Sub RemoveAt( _
           <System.Runtime.InteropServices.In()> ByVal lIndex As Integer)

        ''' <summary>
        ''' MarshalAs Struct passes the Object value as a VARIANT, and the Boolean flag chooses
        ''' whether an existing property with the same name is replaced.
        ''' </summary>
        <DispId(8)> _
        Sub AddCustomProp( _
           <System.Runtime.InteropServices.In(), _
           MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, _
           <System.Runtime.InteropServices.In(), _
           MarshalAs(UnmanagedType.Struct)> ByVal varValue As Object, _
           <System.Runtime.InteropServices.In()> ByVal vbReplaceExistingOne As Boolean)

        <DispId(9)> _
        ReadOnly Property Count() As Integer

    End Interface

End Namespace
