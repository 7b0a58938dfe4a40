' Creates a boss-thread feature by drag and drop onto a circular edge in the host CAD application.
' Each entry method finds the host application object and stops if any host dialogs are still
' open. It then works out the licence state and copies the hit circle's centre, normal, diameter,
' part and page into shared fields of this class. Finally it opens a modeless thread dialog that
' reads those fields through its Boss reference. Any hit that is not a circular edge gets a modal
' bad-selection dialog instead.
Option Strict Off
Option Explicit On

Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

    'parameters

    Public Sub OnDragDropCreateBossThread(ByVal pDragDropHook As Object)
        Dim IPROLic As New IPROMain.IPROLic
        Dim iterationNumber As Long = 0
        Dim appBuildNumber As Long = 0
        Dim licensed As Boolean = False
        Dim licenseType As IPROMain.IPROLic.LicenseAddinType

        'dual installation.
        Dim app As Object = pDragDropHook.application
        Dim ICDialogManagerLib As IPROGetICOpenDialogs.GetICOpenWindows
        Dim oUnit As ICAOCommon.UnitUtils
        Dim icParentPtr As Integer
        ' Clearing the field first means the ZInovateApp fallback runs only when reading
        ' ZIronCADApp threw or returned Nothing. Option Strict Off lets both properties be tried
        ' by late binding, and the empty Catch blocks swallow the failure.
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = app.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = app.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        icParentPtr = m_cIZBaseApp.GetProcessID()
        ICDialogManagerLib = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Returns without doing anything while the host process still has a dialog open, so the
        ' thread dialog never opens on top of another one.
        If ICDialogManagerLib.AreAllDialogsClosed(icParentPtr) = False Then
            Exit Sub
        End If

        ' The add-in build asks the host for its licence with messages shown. Only Trial and
        ' Full count as licensed; any other type leaves licensed False.
        If (IPROLic.IsIronCADAddinVersion() = True) Then
            IPROLic.SilentMode = False
            licenseType = IPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
            Select Case licenseType

                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    licensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    licensed = True
            End Select


        Else
            ' The standalone build checks the licence file silently. It counts as licensed only
            ' when the returned number minus appBuildNumber equals the fixed value below; any
            ' other difference leaves licensed False.
            IPROLic.SilentMode = True
            'Calculate the license keys.
            iterationNumber = IPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", appBuildNumber)
            If (iterationNumber - appBuildNumber <> 15061985) Then
                licensed = False
            Else

                licensed = True
            End If

        End If

        IPROLic = Nothing
        oUnit = New ICAOCommon.UnitUtils
        Dim icPage As Object, pageUnit As ICAOCommon.UnitUtils.ICUnit
        icPage = pDragDropHook.page
        pageUnit = oUnit.GetPageLengthUnits(icPage)
        ' m_bIsEnglisUnit is only ever set True here and never reset to False. A True from an
        ' earlier drop on the same object therefore stays in place.
        If pageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES Or pageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET Or pageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET Then
            m_bIsEnglisUnit = True
        End If


        If pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeEdge Then
            If pDragDropHook.HitElement.GeometryType = DordaTra.EyeGeometryTypes.triCurveCircle Then
                m_dCenterX = pDragDropHook.HitElement.Pointx
                m_dCenterY = pDragDropHook.HitElement.Pointy
                m_dCenterZ = pDragDropHook.HitElement.PointZ
                ' All three normal components are read at the index given by the hit shape path's
                ' count.
                m_dDirX = pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count)
                m_dDirY = pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count)
                m_dDirZ = pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count)
                ' The radius is doubled to give the diameter, so a radius of 5 gives an m_dblEdge
                ' of 10.
                m_dblEdge = pDragDropHook.HitElement.MajorRadius * 2.0
                m_objPartSelected = pDragDropHook.HitElement.part(False)
                m_objPage = pDragDropHook.page
                Dim dlg As New dlgBossThread
                app = pDragDropHook.application
                Dim iWPtr As Integer = app.hwnd
                Dim objWin As New Win32HWNDWrapper(iWPtr)
                ' The dialog takes the inverse of licensed, so an unlicensed drop opens it with
                ' LicenseExpired True.
                dlg.LicenseExpired = Not licensed

                dlg.OnEdit = False
                dlg.Boss = Me
                ' Show with an owner window is modeless, so this method returns while the dialog
                ' stays open. The fields set above must already be filled before the dialog is
                ' shown, because it reads them through Boss.
                dlg.Show(objWin)

            Else
                ' The hit was an edge but not a circle.
                Dim dlg As New dlgBadSelection
                dlg.ShowDialog()
            End If
        Else
            Dim dlg As New dlgBadSelection
            dlg.ShowDialog()
        End If

    End Sub


    ''' <summary>
    ''' Follows the same flow as OnDragDropCreateBossThread, but skips the page unit check, sets
    ''' iBossThreadType to 1 and opens dlgBossThread1.
    ''' </summary>
    Public Sub OnDragDropCreateBossThreadType1(ByVal pDragDropHook As Object)

        Dim IPROLic As New IPROMain.IPROLic
        Dim icParentPtr As Integer
        Dim iterationNumber As Long = 0
        Dim appBuildNumber As Long = 0
        Dim licensed As Boolean = False
        Dim licenseType As IPROMain.IPROLic.LicenseAddinType


        'dual installation.
        Dim app As Object = pDragDropHook.application
        Dim ICDialogManagerLib As IPROGetICOpenDialogs.GetICOpenWindows
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = app.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = app.ZInovateApp
            End If

        Catch ex As Exception

        End Try

        icParentPtr = m_cIZBaseApp.GetProcessID()
        ICDialogManagerLib = New IPROGetICOpenDialogs.GetICOpenWindows
        If ICDialogManagerLib.AreAllDialogsClosed(icParentPtr) = False Then
            Exit Sub
        End If

        If (IPROLic.IsIronCADAddinVersion() = True) Then
            IPROLic.SilentMode = False
            licenseType = IPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
            Select Case licenseType
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    licensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    licensed = True
            End Select


        Else
            IPROLic.SilentMode = True

            'Calculate the license keys.
            iterationNumber = IPROLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", appBuildNumber)
            If (iterationNumber - appBuildNumber <> 15061985) Then
                licensed = False
            Else

                licensed = True
            End If

        End If
        IPROLic = Nothing
        ' This is set before the hit test, so even a bad selection leaves type 1 recorded on the
        ' object.
        iBossThreadType = 1
        If pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeEdge Then


            If pDragDropHook.HitElement.GeometryType = DordaTra.EyeGeometryTypes.triCurveCircle Then
                m_dCenterX = pDragDropHook.HitElement.Pointx
                m_dCenterY = pDragDropHook.HitElement.Pointy
                m_dCenterZ = pDragDropHook.HitElement.PointZ
                m_dDirX = pDragDropHook.HitNormalX(pDragDropHook.ShapePath.Count)
                m_dDirY = pDragDropHook.HitNormalY(pDragDropHook.ShapePath.Count)
                m_dDirZ = pDragDropHook.HitNormalZ(pDragDropHook.ShapePath.Count)
                m_dblEdge = pDragDropHook.HitElement.MajorRadius * 2.0
                m_objPartSelected = pDragDropHook.HitElement.part(False)
                m_objPage = pDragDropHook.page
                ' As in the first method, this dialog reads the shared fields through Boss after
                ' the modeless Show and is parented to the host window handle.
                Dim dlg As New dlgBossThread1
                app = pDragDropHook.application
                Dim iWPtr As Integer = app.hwnd
                Dim objWin As New Win32HWNDWrapper(iWPtr)


                dlg.LicenseExpired = Not licensed
                dlg.OnEdit = False
                dlg.Boss = Me
                dlg.Show(objWin)

            Else
                Dim dlg As New dlgBadSelection
                dlg.ShowDialog()
            End If
        Else
            Dim dlg As New dlgBadSelection
            dlg.ShowDialog()
        End If

    End Sub

End Class
