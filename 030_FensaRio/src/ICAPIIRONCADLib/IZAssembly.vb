' Declares a COM interface matched to its native counterpart by the GUID below. Its single method
' takes a file name and a Boolean flag and returns the resulting element as an IZElement
' interface.
Imports FensaRio
Namespace Global.ICAPIIRONCADLib

<System.Runtime.InteropServices.ComImportAttribute(), _
 System.Runtime.InteropServices.TypeIdentifierAttribute(), _
 System.Runtime.InteropServices.GuidAttribute("FF7C2F47-F21F-4225-9027-58E66CC01860")> _
Public Interface IZAssembly

#Region " Property Accessor "
#End Region
#Region " Method "
	''' <summary>
	''' Dispatch ID 9 has to equal the native member's ID. The file name is passed as a BSTR, and
	''' the result comes back as an interface pointer.
	''' </summary>
	<System.Runtime.InteropServices.DispIdAttribute(9)> _
	Function AddChildFromExternalFile(<System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal bstrFileName As String, <System.Runtime.InteropServices.InAttribute()> ByVal vbAsLinked As Boolean) As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)> ICAPIIRONCADLib.IZElement
#End Region

End Interface
End Namespace
