' Strips add-on behaviour, extension objects and attribute sets from selected shapes and reports
' how many shapes lost each one. It also holds two drag-drop handlers that check a license first,
' then either open a positioning dialog on the first selected shape or toggle the selected shapes
' between solid and hole. For each shape, RemoveAddOnFromSelection resets the behaviour events,
' removes the add-on component, and then calls RemoveEDOs and RemoveProActiveParts. Each of those
' two maps the shape to its tree shape and then to an IZ element before touching extensions or
' attributes. Both handlers share the same license block: they resolve the IZBaseApp from the
' hook's application, check either the add-in license or the license file, and exit without action
' unless the check passes.
Imports System.Windows.Forms
Imports System.Diagnostics
Imports interop.ICApiIronCAD
Imports DordaTra

Partial Public Class ShapeUtils
#Region "ADD-ON MANAGEMENT"

#Region "REMOVE ADD-ON TO SELECTED OBJECT"

    ''' <summary>
    ''' The parameter is late-bound, so every member call is resolved at run time. Each counter
    ''' counts shapes, not objects, so one shape that loses both its add-on component and its
    ''' extension objects adds one to two counters.
    ''' </summary>
    Private Sub RemoveAddOnFromSelection(ByVal objShapesSelected)
        Dim lngShapeRemoved As Integer = 0
        Dim lngEDORemoved As Integer = 0
        Dim lngActivePartsRemoved As Integer = 0
        Dim lngIndex As Integer

        ' The selection is 1-based, and a Count of zero skips the loop, so no message box appears.
        For lngIndex = 1 To objShapesSelected.Count
            Dim objShape = Nothing
            Dim objComp
            Dim objEDO

            objShape = objShapesSelected.Item(lngIndex)

            If Not objShape Is Nothing Then
                'Add-On
                If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
                    ' Only the first behaviour component is changed: its drop, double-click and
                    ' update events are set back to the default action.
                    objComp = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
                    objComp.Variable(EyeBehaviorComponentVariables.triDropEvent).Value = EyeEventActions.triDefault
                    objComp.Variable(EyeBehaviorComponentVariables.triDoubleClickEvent).Value = EyeEventActions.triDefault
                    objComp.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = EyeEventActions.triDefault
                End If

                'Remove extensibility object
                If objShape.Components(EyeShapeComponentTypes.triAddOn).Count > 0 Then
                    ' Only the first add-on component is removed from each shape, even when Count
                    ' is above one.
                    objEDO = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
                    objShape.Components(EyeShapeComponentTypes.triAddOn).remove(objEDO)
                    lngShapeRemoved = lngShapeRemoved + 1
                End If

                ' True only when the GARSAVIKCodeGen extension object or attribute set was
                ' removed. The two EDOMoveCopy removals are never counted.
                If RemoveEDOs(objShape) Then
                    lngEDORemoved = lngEDORemoved + 1
                End If

                'DELETE PROACTIVE PARTS
                If RemoveProActiveParts(objShape) Then
                    lngActivePartsRemoved = lngActivePartsRemoved + 1
                End If
            End If
        Next

        'MOSTRAR MENSAJE
        Dim strMsg As String = ""
        Dim strMsg2 As String = ""
        Dim strMsgActiveParts As String = ""

        ' Each message part is built only when its counter is nonzero. For example, counts 3, 0
        ' and 2 give "Add-On removed from 3 elements", then a blank line from the extra vbCrLf,
        ' then "IPROActivePart removed from 2 elements".
        If lngShapeRemoved > 0 Then
            strMsg = "Add-On removed from " & lngShapeRemoved & " elements" & vbCrLf
        End If

        If lngEDORemoved > 0 Then
            strMsg2 = "GARSAVIKCodeGen removed from " & lngEDORemoved & " elements" & vbCrLf
        End If

        If lngActivePartsRemoved > 0 Then
            strMsgActiveParts = "IPROActivePart removed from " & lngActivePartsRemoved & " elements" & vbCrLf
        End If

        ' When nothing was removed from any shape, no dialog is shown.
        If lngShapeRemoved > 0 Or lngEDORemoved > 0 Or lngActivePartsRemoved > 0 Then

            MessageBox.Show(strMsg & strMsg2 & vbCrLf & strMsgActiveParts, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Each removal step sits in its own Try, so a failure in one step still lets the later steps
    ''' run. Swallowed exceptions leave the return value as it was.
    ''' </summary>
    Private Function RemoveEDOs(ByVal objShape) As Boolean

        Dim blnRet As Boolean = False
        ' Looks the shape up among the active page's child shapes. If it is not found there, the
        ' result is Nothing and the function returns false without changing anything.
        Dim objTreeShape = Utils.XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If objTreeShape Is Nothing Then
            Return blnRet
        End If

        Dim objZShape = Utils.XFormTShapeToIZElement(objTreeShape)

        If Not objZShape Is Nothing Then
            Try
                'GARSAVIKCodeGen
                Dim objExtensible As IZExtensibility = objZShape
                ' The extension object is removed only if GetExtensionObject returns one. If
                ' either call throws, blnRet keeps its earlier value.
                If Not objExtensible.GetExtensionObject("GARSAVIKCodeGen.GARSAVIKCodeGenEDO", True) Is Nothing Then
                    objExtensible.RemoveExtensionObject("GARSAVIKCodeGen.GARSAVIKCodeGenEDO", True)
                    blnRet = True
                End If
            Catch ex As Exception
            End Try

            ' This attribute-set check runs even when the extension-object step threw, so blnRet
            ' can become true from this step alone.
            Try
                'GARSAVIKCodeGen.AttributeSet
                Dim objAttributeManager As IZAttributeMgr = objZShape.AttributeMgr
                Dim objSet As IZAttributeSet = objAttributeManager.GetAttributeSet("GARSAVIKCodeGen")
                If Not objSet Is Nothing Then
                    objAttributeManager.RemoveAttributeSet("GARSAVIKCodeGen")
                    blnRet = True
                End If

            Catch ex As Exception

            End Try

            ' The two EDOMoveCopy removals run whatever the earlier steps did.
            Try
                'Delete edo 2
                Dim objExtensible2 As IZExtensibility = objZShape
                If Not objExtensible2.GetExtensionObject("Fasteners.EDOMoveCopy", True) Is Nothing Then
                    objExtensible2.RemoveExtensionObject("Fasteners.EDOMoveCopy", True)
                End If
            Catch ex As Exception

            End Try

            Try
                'Delete edo 3
                Dim objExtensible3 As IZExtensibility = objZShape
                If Not objExtensible3.GetExtensionObject("IPROActivePart.EDOMoveCopy", True) Is Nothing Then
                    objExtensible3.RemoveExtensionObject("IPROActivePart.EDOMoveCopy", True)
                End If
            Catch ex As Exception

            End Try
        End If

        Return blnRet
    End Function

    ''' <summary>
    ''' Returns true only when an IPROActivePart attribute set was found and deleting its attributes
    ''' and removing the set finished without throwing. An exception in that part is not caught here
    ''' and propagates to the caller.
    ''' </summary>
    Private Function RemoveProActiveParts(ByVal objShape) As Boolean
        Dim blnRet As Boolean = False
        Dim objTreeShape = Utils.XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If objTreeShape Is Nothing Then
            Return blnRet
        End If

        Dim objZShape = Utils.XFormTShapeToIZElement(objTreeShape)

        If Not objZShape Is Nothing Then

            Dim objAttSet As IZAttributeSet = Nothing

            'Recorrer todas
            Try
                ' Failing to read the set is treated like having no set: objAttSet stays Nothing
                ' and the function returns false.
                objAttSet = objZShape.AttributeMgr.GetAttributeSet("IPROActivePart")
            Catch ex As Exception

            End Try

            If Not objAttSet Is Nothing Then
                ' Deletes attributes from the last index down to 1, so deleting one does not shift
                ' the indices still to be visited. For example, with Count 3, items 3, 2 and 1 are
                ' deleted in that order, and then the emptied set itself is removed.
                For i As Integer = objAttSet.Count To 1 Step -1
                    Debug.Print(objAttSet.Item(i).AttributeName)
                    objAttSet.Delete(objAttSet.Item(i).AttributeName)
                Next

                objZShape.AttributeMgr.RemoveAttributeSet("IPROActivePart")
                blnRet = True
            Else

            End If
        Else

        End If

        Return blnRet
    End Function

#End Region

#End Region

#Region "Update parametrical position"

    ''' <summary>
    ''' Returns without action unless the license check passes. Otherwise it opens the positioning
    ''' dialog for the first selected shape, owned by the application window.
    ''' </summary>
    Public Sub OnDragDropSetParametricalPosition(ByVal pDragDropHook As Object)

        Dim blnUseAddin As Boolean
        Dim objLicense As New IPROMain.IPROLic
        Dim objApp As IZBaseApp
        Dim lngLicenseType As Long = 0
        Dim lngLicense As Long = 0

        blnUseAddin = False

        Dim app = pDragDropHook.application

        objApp = Nothing
        ' The application may expose ZIronCADApp or ZInovateApp, and each access is tried on its
        ' own. If both fail, objApp stays Nothing and is passed to the license check as it is.
        Try
            objApp = app.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objApp Is Nothing Then
                objApp = app.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        Dim licenseResult As IPROMain.IPROLic.LicenseAddinType

        If objLicense.IsIronCADAddinVersion Then
            objLicense.SilentMode = False
            ' Only the FREELicense and Full results enable the add-in; any other result leaves
            ' blnUseAddin false.
            licenseResult = objLicense.VerifyIronCADAddInLicense((objApp))
            Select Case licenseResult
                Case IPROMain.IPROLic.LicenseAddinType.FREELicense
                    blnUseAddin = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    blnUseAddin = True
            End Select
        Else
            objLicense.SilentMode = False
            ' The license file is read from the application folder. The check passes only when the
            ' returned value minus the returned license type equals a fixed constant, so any other
            ' pair makes the handler exit.
            lngLicense = objLicense.verifyLicense(Utils.GetAppFolder() & "\" & "IronPROXT.lic", "", lngLicenseType)
            If lngLicense - lngLicenseType <> 15061985 Then
                blnUseAddin = False
            Else
                blnUseAddin = True
            End If
        End If

        objLicense = Nothing

        If Not blnUseAddin Then Exit Sub

        'SHOW PARAMETRICAL POSITION DIALOG
        If pDragDropHook.page.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
            Dim shape = pDragDropHook.page.SelectedItems(EyeSelectedItemsTypes.triShape).item(1)
            Dim frmDlg As New dlgParametricalPosition
            app = shape.application
            ' The window handle is narrowed with CInt before it is wrapped as the dialog's owner.
            ' Show with an owner is modeless, so this handler returns while the dialog stays open.
            Dim Win32HWNDWrapper As New Win32HWNDWrapper(New System.IntPtr(CInt(app.hwnd)))
            frmDlg.Shape = shape
            frmDlg.Show(Win32HWNDWrapper)
        End If
    End Sub

#End Region

#Region "Toggle solid to hole"

    ''' <summary>
    ''' Uses the same license gate as the parametrical-position handler. It then passes the whole
    ''' selected-shapes collection and the hook's right-button state to TransformShapesSolidToHole,
    ''' and refreshes the page only when something was selected.
    ''' </summary>
    Public Sub OnDragDropToggleSolidToHole(ByVal pDragDropHook As Object)

        Dim blnUseAddin As Boolean
        Dim objLicense As New IPROMain.IPROLic
        Dim objApp As IZBaseApp
        Dim lngLicenseType As Long = 0
        Dim lngLicense As Long = 0

        blnUseAddin = False

        Dim app = pDragDropHook.application

        objApp = Nothing
        Try
            objApp = app.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If objApp Is Nothing Then
                objApp = app.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        Dim licenseResult As IPROMain.IPROLic.LicenseAddinType

        If objLicense.IsIronCADAddinVersion Then
            objLicense.SilentMode = False
            licenseResult = objLicense.VerifyIronCADAddInLicense((objApp))
            Select Case licenseResult
                Case IPROMain.IPROLic.LicenseAddinType.FREELicense
                    blnUseAddin = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    blnUseAddin = True
            End Select
        Else
            objLicense.SilentMode = False
            lngLicense = objLicense.verifyLicense(Utils.GetAppFolder() & "\" & "IronPROXT.lic", "", lngLicenseType)
            If lngLicense - lngLicenseType <> 15061985 Then
                blnUseAddin = False
            Else
                blnUseAddin = True
            End If
        End If

        objLicense = Nothing

        If Not blnUseAddin Then Exit Sub

        'TOGGLE SOLID TO HOLE
        With pDragDropHook.page
            If .SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
                TransformShapesSolidToHole(.SelectedItems(EyeSelectedItemsTypes.triShape), pDragDropHook.RightButtonDown)

                'Refresh screen
                .update()
            End If
        End With
    End Sub

#End Region
End Class
