' Declares a COM interface, identified by its GUID, whose one method returns a bounding box as a
' late-bound value.
Imports FensaRio
Namespace Global.ICAPIIRONCADLib

<System.Runtime.InteropServices.ComImportAttribute(), _
 System.Runtime.InteropServices.GuidAttribute("A22D1C80-96B5-45FD-9748-11B9DF96206D"), _
 System.Runtime.InteropServices.TypeIdentifierAttribute()> _
Public Interface IZBody


#Region " Method "
	''' <summary>
	''' UnmanagedType.Struct on Object marshals a VARIANT, so callers must cast the result
	''' themselves.
	''' </summary>
	<System.Runtime.InteropServices.DispIdAttribute(7)> _
	Function GetBoundingBox() As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> Object
#End Region

End Interface
End Namespace
