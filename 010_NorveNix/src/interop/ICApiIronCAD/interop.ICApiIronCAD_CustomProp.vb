' Declares a COM-imported custom property manager. Properties are added by name with a VARIANT
' value and read back by name. They can also be enumerated by index through GetAt, with Count as
' the bound.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

<System.Runtime.InteropServices.Guid("2ABEB1AE-964D-4259-AF70-2BC3E8E0AAB0"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZCustomPropMgr

    ''' <summary>
    ''' GetAt returns both the name and the value through Out parameters, with the value as a
    ''' VARIANT boxed into Object.
    ''' </summary>
    <DispId(2)> _
    Sub GetAt(<[In]()> ByVal lIndex As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr), Out()> ByRef pbstrName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct]), Out()> ByRef pvarValue As Object)

    <DispId(3)> _
    Function GetValueByName(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String) As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct])> Object

    ''' <summary>
    ''' vbReplaceExistingOne tells the server how to treat a bstrName that already exists.
    ''' </summary>
    <DispId(8)> _
    Sub AddCustomProp(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, <[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Struct])> ByVal varValue As Object, <[In]()> ByVal vbReplaceExistingOne As Boolean)

    <DispId(9)> _
    ReadOnly Property Count() As Integer


End Interface

End Namespace
