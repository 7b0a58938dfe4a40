' Declares a COM scene-document helper that looks up an element by an integer id and returns it as
' an IZElement interface.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("679C73AB-CF2B-48A0-B9D7-F50D8B0229D9")> _
    Public Interface IZSceneDocUtility

        <DispId(2)> _
        Function GetElementById( _
           <System.Runtime.InteropServices.In()> ByVal lId As Integer) As <MarshalAs(UnmanagedType.Interface)> IZElement

    End Interface

End Namespace
