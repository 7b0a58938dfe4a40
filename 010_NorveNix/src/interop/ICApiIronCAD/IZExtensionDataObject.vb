' Declares an IUnknown-based interface that supplies developer, name and description strings. It
' also receives an element in OnInitialized and again in OnLoadCompleted.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("35884A4A-C212-4814-96D8-93F716DA4689"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown), System.Runtime.InteropServices.ComImport()>
Public Interface IZExtensionDataObject

    <DispId(1)> _
    ReadOnly Property Developer() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(2)> _
    ReadOnly Property Name() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(3)> _
    ReadOnly Property Description() As <MarshalAs(UnmanagedType.BStr)> String

    ''' <summary>
    ''' These methods have no DispId because the interface is vtable-only.
    ''' </summary>
    Sub OnInitialized(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal piElement As IZElement)

    Sub OnLoadCompleted(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal piElement As IZElement)
End Interface
End Namespace
