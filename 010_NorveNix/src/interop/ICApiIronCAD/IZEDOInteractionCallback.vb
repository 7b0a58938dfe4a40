' Declares a callback interface that managed code implements so the COM server can report a popup
' menu raised on an element and a chosen menu command. It is IUnknown-based, so the server calls
' it through its vtable and no DispIds are involved.
Imports interop.ICApiIronCAD


Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("93DA42D2-9CC4-452C-BC75-FEDCF939C055"), System.Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.ComImport()> _
Public Interface IZEDOInteractionCallback

    ''' <summary>
    ''' pvbOverride is In/Out, so the implementation may set it and the value it holds on return
    ''' goes back to the caller.
    ''' </summary>
    Sub OnPopupMenu(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Interface)> ByVal piElement As IZElement, <Runtime.InteropServices.[In]()> ByVal lHWND As Integer, <Runtime.InteropServices.[In]()> ByVal lClientX As Integer, <Runtime.InteropServices.[In]()> ByVal lClientY As Integer, <Runtime.InteropServices.[In]()> ByVal eSelType As eZSubSelectionType, <Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Interface)> ByVal piMenu As ZMenu, <Runtime.InteropServices.[In](), Runtime.InteropServices.Out()> ByRef pvbOverride As Boolean)

    Sub OnMenuCommand(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Interface)> ByVal piElement As IZElement, <Runtime.InteropServices.[In]()> ByVal lCommandID As Integer)

End Interface

End Namespace
