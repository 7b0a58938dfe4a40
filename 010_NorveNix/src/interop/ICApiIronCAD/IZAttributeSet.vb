' Declares a COM-imported collection of named attributes. Entries are added and deleted by name.
' They are read back as ZAttribute objects by a VARIANT key, by name or by integer index, and
' Count gives the collection's size.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD


Namespace interop.ICApiIronCAD

<System.Runtime.InteropServices.Guid("200F17E5-1000-4A4E-8A9C-C089DA371A92"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZAttributeSet

    ''' <summary>
    ''' varValue travels as a VARIANT, so any boxed value the server accepts can be stored under
    ''' bstrName.
    ''' </summary>
    <DispId(1)> _
    Sub Add(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String, <[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal varValue As Object, <[In]()> ByVal vbIsSet As Boolean)

    <DispId(2)> _
    Sub Delete(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrAttributeName As String)

    <DispId(3)> _
    Function Item(<[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal varIndex As Object) As <MarshalAs(UnmanagedType.Interface)> ZAttribute

    <DispId(4)> _
    ReadOnly Property Count() As Integer

    <DispId(5)> _
    ReadOnly Property ByName(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String) As <MarshalAs(UnmanagedType.Interface)> ZAttribute

    ''' <summary>
    ''' Because this property is Default, VB code can write set(i) instead of set.ByIndex(i).
    ''' </summary>
    <DispId(6)> _
    Default ReadOnly Property ByIndex(<[In]()> ByVal lIndex As Integer) As <MarshalAs(UnmanagedType.Interface)> ZAttribute

End Interface
End Namespace
