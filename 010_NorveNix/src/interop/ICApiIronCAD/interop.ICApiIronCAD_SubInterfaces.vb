' Declares the core COM-imported object model. IZBaseApp opens files and new documents and exposes
' the active IZDoc, the frame and the API version. IZDoc gives a document's name, sets its
' modified flag and closes it. IZElement gives an element's type, id, name, attributes, custom
' properties and children. An element leads back to its document through OwningDoc and to the
' application through Application.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

<System.Runtime.InteropServices.Guid("69EF5583-A26D-4913-A2F6-DBFF73E1B8A3"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZElement

    <DispId(1)> _
    ReadOnly Property [Type]() As eZElementType

    <DispId(2)> _
    ReadOnly Property Id() As Integer

    <DispId(3)> _
    Property Name() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(4)> _
    ReadOnly Property OwningDoc() As <MarshalAs(UnmanagedType.Interface)> IZDoc

    <DispId(11)> _
    ReadOnly Property AttributeMgr() As <MarshalAs(UnmanagedType.Interface)> ZAttributeMgr

    ''' <summary>
    ''' Children are walked by calling GetFirstChild once and then GetNextChild repeatedly. Neither
    ''' method takes a cursor argument, so the walk position is held by the element itself.
    ''' </summary>
    <DispId(12)> _
    Function GetFirstChild() As <MarshalAs(UnmanagedType.Interface)> IZElement

    <DispId(13)> _
    Function GetNextChild() As <MarshalAs(UnmanagedType.Interface)> IZElement

    <DispId(16)> _
    ReadOnly Property Application() As <MarshalAs(UnmanagedType.Interface)> IZBaseApp

    ''' <summary>
    ''' Because this property is Default and takes a parameter, VB code can write element(flag) to
    ''' get the manager chosen by vbShared.
    ''' </summary>
    <DispId(17)> _
    Default ReadOnly Property CustomPropMgr(<[In]()> ByVal vbShared As Boolean) As <MarshalAs(UnmanagedType.Interface)> ZCustomPropMgr

End Interface


<System.Runtime.InteropServices.Guid("408F2326-F171-443B-A9EF-4AB250A2B1A8"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZDoc

    <DispId(5)> _
    ReadOnly Property Name() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(14)> _
    Sub SetModifiedFlag(<[In]()> ByVal vbModified As Boolean)

    <DispId(17)> _
    Sub Close2(<[In]()> ByVal vbCloseImmediately As Boolean)

End Interface

<System.Runtime.InteropServices.Guid("A5B9AF7D-228B-4ED1-BA42-D51318F7EA20"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZBaseApp

    <DispId(1)> _
    Function OpenFile(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrFileName As String, <[In]()> ByVal vbAsReadOnly As Boolean) As <MarshalAs(UnmanagedType.Interface)> IZDoc

    <DispId(5)> _
    Property ActiveDoc() As <MarshalAs(UnmanagedType.Interface)> IZDoc

    <DispId(9)> _
    ReadOnly Property Frame() As <MarshalAs(UnmanagedType.Interface)> ZFrame

    <DispId(10)> _
    ReadOnly Property ApiVersion() As <MarshalAs(UnmanagedType.BStr)> String

    ''' <summary>
    ''' bstrTemplateName must be passed even when vbUseDefaultTemplate is True, and the server
    ''' decides whether to read it.
    ''' </summary>
    <DispId(18)> _
    Function OpenNewDoc(<[In]()> ByVal eType As eZDocType, <[In]()> ByVal vbInteractive As Boolean, <[In]()> ByVal vbUseDefaultTemplate As Boolean, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrTemplateName As String) As <MarshalAs(UnmanagedType.Interface)> IZDoc

    ''' <summary>
    ''' The process id comes back as a UInteger, so values above Integer.MaxValue stay positive.
    ''' </summary>
    <DispId(21)> _
    Function GetProcessID() As UInteger

End Interface


<System.Runtime.InteropServices.Guid("5822B56B-E1D2-4E8D-8F5D-DA0A3A5E7AD1"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZBaseAppSetups

    <DispId(2)> _
    Property SilentMode() As Boolean

End Interface

End Namespace
