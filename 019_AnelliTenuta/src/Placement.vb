Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The catalogue drop of a new ring, after 023's Placement: finds where the ring goes (the centre and
''' axis of a picked circular edge or cylindrical face, with its diameter) and opens dlgHolderRings,
''' which reads the result through the read-only properties.
''' </summary>
<Guid("D11F00B5-EAB9-11D4-85B0-00E08110F9CF"), ProgId("AnelliTenuta.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement
    Inherits IPROMain.DropPlacement

    Public Sub OnDragDropCreateHolderRing(ByVal pDragDropHook As Object)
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

        ' The same licences as AnTenuta.DblClick accepts.
        Dim cIProLicense As New IPROMain.IPROLic
        If cIProLicense.IsIronCADAddinVersion() Then
            cIProLicense.SilentMode = False
            bLicensed = cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp) = IPROMain.IPROLic.LicenseAddinType.Full
        Else
            cIProLicense.SilentMode = True
            bLicensed = cIProLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCode) - lCode = 15061985
        End If

        Locate(pDragDropHook, 0)

        Dim frmRings As New dlgHolderRings
        frmRings.OnEdit = False
        frmRings.LicenseExpired = Not bLicensed
        frmRings.Placement = Me
        frmRings.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(CInt(fsApp.hwnd))))
    End Sub
End Class
