Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

Namespace PROSprings
''' <summary>
''' The catalogue drop of a new spring, after 017's and 023's Placement: finds where the spring goes (the
''' centre and axis of a picked circular edge or cylindrical face, else the hit point) and opens dlgSprings
''' in new mode, which reads the result through the read-only properties.
''' </summary>
<Guid("437A32D9-336A-423C-A5B5-6D3B7D599AD1"), ProgId("PROSpring.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement
    Inherits IPROMain.DropPlacement
    Public Sub OnDragDropCreateSpring(ByVal pDragDropHook As Object)
        Dim oIzBaseApp As IZBaseApp = Nothing
        Dim lCode As Long = 0
        Dim bLicensed As Boolean = False
        Dim fsApp As Object = pDragDropHook.application

        Try
            oIzBaseApp = fsApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oIzBaseApp Is Nothing Then oIzBaseApp = fsApp.ZInovateApp
        Catch ex As Exception
        End Try

        ' While any dialog of this process is open, the drop is ignored.
        If Not New IPROGetICOpenDialogs.GetICOpenWindows().AreAllDialogsClosed(CInt(oIzBaseApp.GetProcessID())) Then Exit Sub

        ' The same licences as SpringCompression.DblClick accepts.
        Dim cIProLicense As New IPROMain.IPROLic
        If cIProLicense.IsIronCADAddinVersion() Then
            cIProLicense.SilentMode = False
            Select Case cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full, IPROMain.IPROLic.LicenseAddinType.Trial
                    bLicensed = True
            End Select
        Else
            cIProLicense.SilentMode = False
            bLicensed = cIProLicense.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lCode) - lCode = 15061985
        End If
        If Not bLicensed Then Exit Sub

        Place(pDragDropHook).Show(New Win32HWNDWrapper(New IntPtr(CInt(pDragDropHook.application.hwnd))))
    End Sub

    ''' <summary>The drop's work behind the licence check: where the spring goes, and the dialog in new mode.</summary>
    Private Function Place(ByVal pDragDropHook As Object) As dlgSprings
        Locate(pDragDropHook, 1)

        Dim frmSprings As New dlgSprings
        frmSprings.OnEdit = False
        frmSprings.Placement = Me
        Return frmSprings
    End Function
End Class
End Namespace
