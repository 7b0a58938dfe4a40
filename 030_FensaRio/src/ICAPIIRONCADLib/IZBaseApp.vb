' Declares a COM interface, identified by its GUID, that exposes a settable active document and a
' read-only frame. No methods are declared.
Imports FensaRio
Namespace Global.ICAPIIRONCADLib

<System.Runtime.InteropServices.ComImportAttribute(), _
 System.Runtime.InteropServices.TypeIdentifierAttribute(), _
 System.Runtime.InteropServices.GuidAttribute("A5B9AF7D-228B-4ED1-BA42-D51318F7EA20")> _
Public Interface IZBaseApp

#Region " Property Accessor "
	''' <summary>
	''' Dispatch ID 5 for a read-write property. Both get and set marshal the document as an
	''' interface pointer.
	''' </summary>
	<System.Runtime.InteropServices.DispIdAttribute(5)> _
	Property ActiveDoc() As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)> ICAPIIRONCADLib.IZDoc
	''' <summary>
	''' Dispatch IDs only need to be unique within one interface, so 9 here does not clash with ID 9
	''' on IZAssembly.
	''' </summary>
	<System.Runtime.InteropServices.DispIdAttribute(9)> _
	ReadOnly Property Frame() As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)> ICAPIIRONCADLib.ZFrame
#End Region
#Region " Method "
#End Region

End Interface
End Namespace
