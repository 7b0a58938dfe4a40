Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The catalogue drop of a new gear, after 019's and 023's Placement: finds where the gear goes (the
''' centre and axis of a picked circular edge or cylindrical face, else the hit point) and the part it
''' is dropped on, and opens dlgGears in new mode, which reads the result through the read-only properties.
''' </summary>
<Guid("36980106-45E5-4462-B69B-85421E5BD74E"), ProgId("PROGears.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement
    Inherits IPROMain.DropPlacement
    Private m_objPartOverDrop As Object
    Private m_objHitElement As Object

    ''' <summary>The tree shape of the part the gear is dropped on (its instanceshape is the part), or Nothing.</summary>
    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objPartOverDrop
        End Get
    End Property

    ''' <summary>What the gear was dropped on (the hook's HitElement, or Nothing): its pick point is in the hit part's own frame.</summary>
    Public ReadOnly Property HitElement() As Object
        Get
            Return m_objHitElement
        End Get
    End Property

    Public Sub OnDragDropCreateGear(ByVal pDragDropHook As Object)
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

        ' The same licences as the gears' DblClick accepts.
        Dim cIProLicense As New IPROMain.IPROLic
        If cIProLicense.IsIronCADAddinVersion() Then
            cIProLicense.SilentMode = False
            Select Case cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.Network, IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIProLicense.SilentMode = True
            bLicensed = cIProLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCode) - lCode = 15061985
        End If
        If Not bLicensed Then Exit Sub

        Place(pDragDropHook).Show(New IPROMain.Win32HWNDWrapper(New IntPtr(CInt(fsApp.hwnd))))
    End Sub

    ''' <summary>The drop's work behind the licence check: where the gear goes; returns the dialog in new mode.</summary>
    Private Function Place(ByVal pDragDropHook As Object) As dlgGears
        Locate(pDragDropHook, 1)
        m_objPartOverDrop = Nothing
        m_objHitElement = pDragDropHook.HitElement
        If Not pDragDropHook.HitElement Is Nothing Then
            ' The part under the drop, as the tree shape the meshing code reads (instanceshape, CheckInterference).
            m_objPartOverDrop = Utils.XFormShapeToTreeShape(pDragDropHook.Page.shape.ChildShapes, pDragDropHook.HitElement.Part(False))
        End If

        Dim frmGears As New dlgGears
        frmGears.OnEdit = False
        frmGears.Placement = Me
        Return frmGears
    End Function
End Class
