' Declares one COM-imported manager that exposes the active ZConfiguration. It also declares two
' IUnknown-based callback interfaces that managed code implements to hear about triball copy and
' move and about element selection. The callbacks are invoked through their vtables, so they carry
' no DispIds. Each passes a Boolean by reference that the handler may set to report back to the
' caller.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

<System.Runtime.InteropServices.Guid("4FDA96C8-058E-4977-8A1F-FA2CCDBFF315"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZConfigurationMgr

    <DispId(7)> _
    ReadOnly Property ActiveConfiguration() As <MarshalAs(UnmanagedType.Interface)> ZConfiguration

End Interface

''' <summary>
''' Copy and move each have a Pre and a Post method. The Post copy call receives the new element
''' rather than the element that was copied.
''' </summary>
<System.Runtime.InteropServices.Guid("B42CA89F-4C9F-4400-BD8E-4C7F0341CC17"), System.Runtime.InteropServices.InterfaceType(
     Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.ComImport()> _
Public Interface IZEDOTriballCallback

    ''' <summary>
    ''' pvbHandled is In/Out, so the server sees whatever value it holds on return. If the handler
    ''' leaves it unchanged, the incoming value goes back.
    ''' </summary>
    Sub OnPreTriballCopy(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piElementToBeCopied As IZElement, <Runtime.InteropServices.[In](), Runtime.InteropServices.Out()> ByRef pvbHandled As Boolean)

    Sub OnPostTriballCopy(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piNewElement As IZElement, <Runtime.InteropServices.[In](), Runtime.InteropServices.Out()> ByRef pvbHandled As Boolean)

    Sub OnPreTriballMove(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piElement As IZElement, <Runtime.InteropServices.[In](), Runtime.InteropServices.Out()> ByRef pvbHandled As Boolean)

    Sub OnPostTriballMove(<Runtime.InteropServices.[In](), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piElement As IZElement, <Runtime.InteropServices.[In](), Runtime.InteropServices.Out()> ByRef pvbHandled As Boolean)

End Interface


<System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.Guid("DB6B75A9-5ADC-461E-A115-A218B9D8EF43"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZEDOSelectionCallback

    ''' <summary>
    ''' pvbOverride works like pvbHandled: the handler's value on return is passed back to the
    ''' server.
    ''' </summary>
    Sub OnSelect(<System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piElement As IZElement, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByRef pvbOverride As Boolean)

    Sub OnDeselect(<System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.[Interface])> ByVal piElement As IZElement, <System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.Out()> ByRef pvbOverride As Boolean)

End Interface

End Namespace
