' Declares the COM selection manager, with a single call that creates an interactor and returns it
' as CZInteractor.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("3EF4AD5F-BE10-4A79-868B-CCFFBB2405B8")> _
    Public Interface IZSelectionMgr

        <DispId(11)> _
        Function CreateInteractor() As <MarshalAs(UnmanagedType.Interface)> CZInteractor

    End Interface

End Namespace
