' Declares the COM scene document interface, which exposes its selection manager typed as
' ZSelectionMgr.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("3845C6DA-89D6-43F7-8B10-4BE36E0E758B")> _
    Public Interface IZSceneDoc

        <DispId(23)> _
        ReadOnly Property SelectionMgr() As <MarshalAs(UnmanagedType.Interface)> ZSelectionMgr

    End Interface

End Namespace
