Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports interop.CTI
Imports DordaTra
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class ShapeUtils


    Sub OnDragDropSetVariables(ByVal pDragDropHook As Object)

        'check license first--THIS IS A LIBRARY SCENARIO! WE CANNOT RELY ON INTERACTION
        '  WITH THE IRONPRO MENU SYSTEM!
        Dim objLic As New IPROMain.IPROLic()
        Dim lngLic As Long = 0
        Dim lngHashCode As Long = 0
        Dim bOKToRun As Boolean = False
        Dim oApp As Object = pDragDropHook.application
        Dim ICADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ' The host object is late-bound, so a host without this member throws; the exception
            ' is swallowed and ICADApp stays Nothing.
            ICADApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If ICADApp Is Nothing Then
                ' If neither member exists, ICADApp is still Nothing when it is passed to the
                ' licence check.
                ICADApp = oApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        If objLic.IsIronCADAddinVersion = True Then

            'use the new method
            objLic.SilentMode = False
            ' There is no Case Else, so any licence type other than these two leaves bOKToRun
            ' False and the sub exits below.
            Select Case objLic.VerifyIronCADAddInLicense(ICADApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bOKToRun = True
                Case IPROMain.IPROLic.LicenseAddinType.Full 'legacy open
                    bOKToRun = True

            End Select

        Else

            'use the old method
            objLic.SilentMode = False
            lngLic = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lngHashCode)
            ' Only an exact match of this difference with the constant sets bOKToRun; any other
            ' result leaves the drop without a dialog.
            If (lngLic - lngHashCode) <> 15061985 Then
                bOKToRun = False
            Else
                bOKToRun = True
            End If

        End If

        ' This only drops the reference; nothing is disposed here.
        objLic = Nothing

        If Not bOKToRun Then
            Exit Sub
        End If

        'DragDropHook is a some class set up in the catalog. It is a thingtype that
        '  is defined with a drag/drop callback method only.

        'There are no parameters for this callback.  Instead, the info we need
        '  to get at must be retrieved from the app object and from the page
        '  that is the active page at the time of the drop.
        'An instance of this `DragDropHook` object is created for each 'drop'

        Dim oPage As Object
        Dim vItem As Object
        Dim oVarDlg As dlgVariables
        Dim oWin32Win As Win32HWNDWrapper
        Dim iAppShellHwnd As Integer

        '*** get the page and the selected group...
        oPage = pDragDropHook.page
        '    PAGE object has a GROUP object as the 'drop target'
        '  prepare the parameter dialog and show it.

        If oPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            ' SelectedItems is 1-based; only the first selected group is edited, even when several
            ' are selected.
            vItem = oPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).item(1)
            oVarDlg = New dlgVariables()
            ' The owner window is taken from the shape's own application, not from the drop hook.
            oApp = vItem.application

            iAppShellHwnd = oApp.hwnd
            oWin32Win = New Win32HWNDWrapper(iAppShellHwnd)

            oVarDlg.Shape = vItem
            ' Show is modeless, so this sub returns while the dialog stays open; the owner keeps
            ' it above the CAD window.
            oVarDlg.Show(oWin32Win)
        End If

    End Sub


    Sub OnDragDropSetParameters(ByVal pDragDropHook As Object)

        'DragDropHook is a some class set up in the catalog. It is a thingtype that
        '  is defined with a drag/drop callback method only.

        'There are no parameters for this callback.  Instead, the info we need
        '  to get at must be retrieved from the app object and from the page
        '  that is the active page at the time of the drop.
        'An instance of this `DragDropHook` object is created for each 'drop'

        'check license first--THIS IS A LIBRARY SCENARIO! WE CANNOT RELY ON INTERACTION
        '  WITH THE IRONPRO MENU SYSTEM!
        Dim objLic As New IPROMain.IPROLic()
        Dim lngLic As Long = 0
        Dim lngHashCode As Long = 0
        Dim bOKToRun As Boolean = False
        Dim oApp As Object = pDragDropHook.application
        Dim ICADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ICADApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If ICADApp Is Nothing Then
                ICADApp = oApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        If objLic.IsIronCADAddinVersion = True Then

            'use the new method
            objLic.SilentMode = False
            Select Case objLic.VerifyIronCADAddInLicense(ICADApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bOKToRun = True
                Case IPROMain.IPROLic.LicenseAddinType.Full 'legacy open
                    bOKToRun = True

            End Select

        Else

            'use the old method
            objLic.SilentMode = False
            lngLic = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lngHashCode)
            If (lngLic - lngHashCode) <> 15061985 Then
                bOKToRun = False
            Else
                bOKToRun = True
            End If

        End If

        objLic = Nothing

        If Not bOKToRun Then
            Exit Sub
        End If


        Dim oPage As Object
        Dim oParamDlg As dlgParams
        Dim oWin32Win As Win32HWNDWrapper
        Dim iAppShellHwnd As Integer

        oPage = pDragDropHook.page
        oParamDlg = New dlgParams()
        ' No selection is needed here; the dialog works on the page itself, so it always opens
        ' once the licence passes.
        oApp = oPage.application
        iAppShellHwnd = oApp.hwnd
        oWin32Win = New Win32HWNDWrapper(iAppShellHwnd)
        oParamDlg.ICPage = oPage
        oParamDlg.Show(oWin32Win)

    End Sub


    ''' <summary>
    ''' The licence check and the selection code match OnDragDropSetVariables; any change to one must be
    ''' made in all three handlers.
    ''' </summary>
    Sub OnDragDropSetProfileVariables(ByVal pDragDropHook As Object)

        'check license first--THIS IS A LIBRARY SCENARIO! WE CANNOT RELY ON INTERACTION
        '  WITH THE IRONPRO MENU SYSTEM!
        Dim objLic As New IPROMain.IPROLic()
        Dim lngLic As Long = 0
        Dim lngHashCode As Long = 0
        Dim bOKToRun As Boolean = False
        Dim oApp As Object = pDragDropHook.application
        Dim ICADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            ICADApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If ICADApp Is Nothing Then
                ICADApp = oApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        If objLic.IsIronCADAddinVersion = True Then

            'use the new method
            objLic.SilentMode = False
            Select Case objLic.VerifyIronCADAddInLicense(ICADApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bOKToRun = True
                Case IPROMain.IPROLic.LicenseAddinType.Full 'legacy open
                    bOKToRun = True

            End Select

        Else

            'use the old method
            objLic.SilentMode = False
            lngLic = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lngHashCode)
            If (lngLic - lngHashCode) <> 15061985 Then
                bOKToRun = False
            Else
                bOKToRun = True
            End If

        End If

        objLic = Nothing

        If Not bOKToRun Then
            Exit Sub
        End If

        'DragDropHook is a some class set up in the catalog. It is a thingtype that
        '  is defined with a drag/drop callback method only.

        'There are no parameters for this callback.  Instead, the info we need
        '  to get at must be retrieved from the app object and from the page
        '  that is the active page at the time of the drop.
        'An instance of this `DragDropHook` object is created for each 'drop'

        Dim oPage As Object
        Dim vItem As Object
        Dim oVarDlg As dlgProfileVariables
        Dim oWin32Win As Win32HWNDWrapper
        Dim iAppShellHwnd As Integer

        '*** get the page and the selected group...
        oPage = pDragDropHook.page
        '    PAGE object has a GROUP object as the 'drop target'
        '  prepare the parameter dialog and show it.

        If oPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            vItem = oPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).item(1)
            oVarDlg = New dlgProfileVariables()
            oApp = vItem.application

            iAppShellHwnd = oApp.hwnd

            oWin32Win = New Win32HWNDWrapper(iAppShellHwnd)

            oVarDlg.Shape = vItem
            oVarDlg.Show(oWin32Win)
        End If

    End Sub

End Class


''' <summary>
''' Lets a raw Win32 window handle act as a Windows Forms owner, so dialogs can be parented to the
''' CAD window. It only stores the handle: it does not check it, own it or release it.
''' </summary>
Public Class Win32HWNDWrapper
    Implements Windows.Forms.IWin32Window
    ' Define the one property of IWin32Window
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property

    ' pass in a win32 hwnd to the return hwnd property
    Public Sub New(ByVal Handle As IntPtr)
        _hwnd = Handle
    End Sub

    ' Internal reference to hwnd Handle
    Private _hwnd As IntPtr
End Class
