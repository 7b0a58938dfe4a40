' Declares a COM interactor that is driven by a pair of Start and Stop calls.
Imports System.Runtime.InteropServices

Namespace interop.ICApiIronCAD

    <ComImport()> _
    <TypeIdentifier()> _
    <Guid("7CEA6A6A-E451-4A65-849D-E4FEFC0B302D")> _
    Public Interface IZInteractor

        <DispId(1)> _
        Sub Start()

        ''' <summary>
        ''' The brackets escape Stop, a Visual Basic keyword, so that it can be used as a member
        ''' name.
        ''' </summary>
        <DispId(2)> _
        Sub [Stop]()

    End Interface

End Namespace
