' Declares two COM-imported interfaces. IZParameterMgr counts parameters and looks them up by
' index or name, returning ZParameter objects. IZParameter exposes a parameter's name, type,
' expression string and numeric value.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("0DF45459-D493-4640-B12E-E63E092D6846"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZParameter

    <DispId(2)> _
    ReadOnly Property Name() As <MarshalAs(UnmanagedType.BStr)> String

    ''' <summary>
    ''' Type is bracketed because it is a VB keyword.
    ''' </summary>
    <DispId(3)> _
    ReadOnly Property [Type]() As eZParamType

    <DispId(5)> _
    Property Expression() As <MarshalAs(UnmanagedType.BStr)> String

    <DispId(6)> _
    Property Value() As Double


End Interface

<System.Runtime.InteropServices.Guid("8850BE90-208E-4607-98BE-A5071810AD18"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZParameterMgr

    <DispId(1)> _
    ReadOnly Property Count() As Integer

    <DispId(2)> _
    Function GetParameter(<[In]()> ByVal lIndex As Integer) As <MarshalAs(UnmanagedType.Interface)> ZParameter

    <DispId(3)> _
    Function GetParameterByName(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal bstrName As String) As <MarshalAs(UnmanagedType.Interface)> ZParameter

End Interface


End Namespace
