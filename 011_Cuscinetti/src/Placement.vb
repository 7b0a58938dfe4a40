Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The catalogue drop of a new bearing, after 023's Placement: finds where the bearing goes (the centre
''' and axis of a picked circular edge or cylindrical face, with its diameter for the automatic bore) and
''' opens dlgBearings in new mode, which reads the result through the read-only properties.
''' </summary>
<Guid("B83D9405-0BBF-11D5-85DD-00E08110F9CF"), ProgId("Cuscinetti.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement
    Inherits IPROMain.DropPlacement

    Public Sub OnDragDropCreateBearing(ByVal pDragDropHook As Object)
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

        ' The same licences as IPBallBearing.DblClick accepts.
        Dim cIProLicense As New IPROMain.IPROLic
        If cIProLicense.IsIronCADAddinVersion() Then
            cIProLicense.SilentMode = False
            Dim eLic As IPROMain.IPROLic.LicenseAddinType = cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp)
            bLicensed = eLic = IPROMain.IPROLic.LicenseAddinType.Full Or eLic = IPROMain.IPROLic.LicenseAddinType.Trial
        Else
            cIProLicense.SilentMode = True
            bLicensed = cIProLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCode) - lCode = 15061985
        End If

        Locate(pDragDropHook, 0)

        Dim frmBearings As New dlgBearings
        frmBearings.OnEdit = False
        frmBearings.LicenseExpired = Not bLicensed
        frmBearings.Placement = Me
        frmBearings.Show(New IPROMain.Win32HWNDWrapper(New IntPtr(CInt(fsApp.hwnd))))
    End Sub
End Class
