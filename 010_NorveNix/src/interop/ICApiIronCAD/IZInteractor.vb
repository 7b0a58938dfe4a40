' Declares a COM-imported interactor driven by Start and Stop. Stop is bracketed because it is a
' VB keyword.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Namespace interop.ICApiIronCAD
<System.Runtime.InteropServices.Guid("7CEA6A6A-E451-4A65-849D-E4FEFC0B302D"), System.Runtime.InteropServices.ComImport()> _
Public Interface IZInteractor

    <DispId(1)> _
    Sub Start()

    <DispId(2)> _
    Sub [Stop]()
End Interface
End Namespace
