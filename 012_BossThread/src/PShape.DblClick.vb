' Implements double-click editing of a boss thread feature for the host CAD application. DblClick
' finds the host application object, stops if any of its dialogs are open, and works out a license
' flag. It then loads the boss thread and run-out shapes into shared fields and opens one of two
' edit dialogs with this object as its Boss. CreateShape later rebuilds the shape from those same
' fields, and elaborateCalloutString builds callout text from them.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports IPROGetICOpenDialogs.GetICOpenWindows
Imports IPROMain
Imports Infragistics.Win.UltraWinGrid
Imports ICAOCommon.SceneUtils


Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads
#Region "Member Variables"

    'Member variables for boss thread.

    'Center Location of circle

    'Direction vectors of circle
    'The selected part

    'Member Variables for the run out shape


#End Region

#Region "Class Helpers"
    ''' <summary>
    ''' Fields set here (m_objIShape, m_objRunOutIShape, m_objPartSelected and the geometry values)
    ''' persist on the instance, so the dialog and CreateShape read what this call loaded.
    ''' </summary>
    Public Overloads Sub DblClick(ByVal objIShape As Object, ByVal x As Long, ByVal Y As Long)
        Dim ipLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim hWndIC As Integer
        Dim goICOpen As IPROGetICOpenDialogs.GetICOpenWindows
        Dim lRetValue As Long = 0, lCheckValue As Long = 0
        Dim bAllowed As Boolean = False
        Dim objApplication As Object


        objApplication = objIShape.application

        ' Cleared first so that a failed lookup cannot leave the application object from an
        ' earlier call in place.
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = CType(objApplication.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception

        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                ' The second application property is tried only when the first one threw or
                ' returned Nothing.
                m_cIZBaseApp = CType(objApplication.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
            End If
        Catch ex As Exception
        End Try
        hWndIC = CInt(m_cIZBaseApp.GetProcessID)

        goICOpen = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Returns without opening an editor while any dialog of the host process is still open.
        If goICOpen.AreAllDialogsClosed(hWndIC) = False Then
            Exit Sub
        End If


        'Added to look for licensing on new tabbed interface (13.5 release).
        If ipLic.IsIronCADAddinVersion() Then
            ipLic.SilentMode = False
            ' bAllowed is set only for a Full result, so every other license result leaves it
            ' False.
            Select Case ipLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bAllowed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bAllowed = True
            End Select
        Else 'Use the old code for ivis licensing....
            ipLic.SilentMode = True
            ' The check passes only when the return value minus the check value equals the fixed
            ' constant. Either way editing continues, and the result only reaches the dialog as
            ' LicenseExpired.
            lRetValue = ipLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lCheckValue)
            If lRetValue - lCheckValue <> 15061985 Then
                ' Not valid, Do not allow AddIn to work
                bAllowed = False
            Else
                bAllowed = True
            End If
        End If

        ' The clicked shape can be the boss thread or its run-out. Each recognised kind is stored
        ' and read, and the other kind keeps whatever this instance already held.
        If IsBossThreadIShape(objIShape) Then
            m_objIShape = objIShape
            GetData()
        End If
        If IsRunOutIShape(objIShape) Then
            m_objRunOutIShape = objIShape
            GetRunOutData()
        End If



        'Check for the parent that is selected, not just the shape itself.
        Dim pGetShapeParent As ICAOCommon.SceneUtils
        pGetShapeParent = New ICAOCommon.SceneUtils

        'get the parent of the single selected shape and set it to a global variable
        m_objPartSelected = pGetShapeParent.GetShapeParent(objIShape)


        ' Type 0 opens dlgBossThread, and it first fills any missing shape from its stored ID.
        ' Every other type opens dlgBossThread1.
        If iBossThreadType = 0 Then
            'CLchamfer will update the shape and runoutShape by itself
            If m_objIShape Is Nothing Then
                m_objIShape = getBossThreadShape(m_iBossShapeID)
                GetData()
            End If
            If m_objRunOutIShape Is Nothing Then
                m_objRunOutIShape = getRunOutShape(m_iRunoutShapeID)
                If Not m_objRunOutIShape Is Nothing Then
                    GetRunOutData()
                End If
            End If

            pGetShapeParent = Nothing

            If m_objIShape Is Nothing Then
                Exit Sub
            End If
            ' Editing is refused when the size box width is parametric.
            If IsSizeBoxWidthParametric(m_objIShape) = True Then
                Exit Sub
            End If

            m_objIShape.getnormal(m_dDirX, m_dDirY, m_dDirZ)

            Call Utils.GetShapePosition(m_objIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
            m_dTaperAngle = getTaperReshape(m_objIShape)
            m_bCreateRunOut = False
            If Not m_objRunOutIShape Is Nothing Then
                m_bCreateRunOut = True
                GetRunOutData()
                ' The run-out length is added to the length shown. For example, L = 20 and a
                ' run-out of 5 give 25. The center is then taken from the run-out shape instead of
                ' the boss shape.
                m_dblL = m_dblL + m_dLenRunOut
                Call Utils.GetShapePosition(m_objRunOutIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
            End If

            m_objPage = m_objIShape.page
            Dim dlg As New dlgBossThread

            objApplication = objIShape.application
            ' The dialog is owned by the host main window and is shown modeless, so DblClick
            ' returns while it stays open.
            Dim win32Parent As New Win32HWNDWrapper(CType(CInt(objApplication.hwnd), IntPtr))

            dlg.Boss = Me
            dlg.OnEdit = True
            dlg.LicenseExpired = Not bAllowed
            dlg.Show(win32Parent)
        Else
            If IsSizeBoxWidthParametric(m_objIShape) = True Then
                Exit Sub
            End If
            m_objPage = m_objIShape.page
            Dim dlg As New dlgBossThread1
            objApplication = objIShape.application
            Dim win32Parent As New Win32HWNDWrapper(CType(CInt(objApplication.hwnd), IntPtr))

            dlg.Boss = Me
            dlg.OnEdit = True
            dlg.LicenseExpired = Not bAllowed
            dlg.Show(win32Parent)
        End If



    End Sub

    Public Sub Update(ByVal objIShape As Object)
        Try
        Catch e As Exception

        End Try



    End Sub

    ''' <summary>
    ''' Returns an empty string unless m_lDwgTransferFlags is 3. Pitch comes before length, so label
    ''' "M", diameter "10", P 1.5 and L 20 with both flags set give "M10 x 1.5 x 20".
    ''' </summary>
    Private Function elaborateCalloutString() As String

        Dim firstPartString As String = ""
        Dim secondPartString As String = ""

        Dim lengthHString As String = ""
        Dim lengthPString As String = ""

        elaborateCalloutString = ""

        ' Elaborate the text of the callouts
        If m_lDwgTransferFlags = 3 Then
            firstPartString = m_strThreadLabel
            secondPartString = m_strThreadDiam
            If m_bHInCallout Then
                ' Commas are replaced so that decimal-comma cultures still write "12.5" rather
                ' than "12,5".
                lengthHString = " x " & m_dblL.ToString.Replace(",", ".")
            End If
            If m_bPInCallout Then
                lengthPString = " x " & m_dblP.ToString.Replace(",", ".")
            End If
            elaborateCalloutString = firstPartString & secondPartString & lengthPString & lengthHString
        End If

    End Function
#End Region


    Public Function CreateShape() As Boolean
        'this creates a nominal shape when the callouts are checked but there are unchecked tolerances.

        If Not m_bCreateRunOut Then
            ' Without a run-out its gap and length are zeroed, so the rebuild does not add stale
            ' run-out values.
            m_dG2 = 0
            m_dLenRunOut = 0
        End If

        ' Returns True only when updateBossThreadShape succeeds. Otherwise the function keeps its
        ' default of False and nothing is updated.
        If updateBossThreadShape() Then
            SetShapeBehavior(m_objIShape)

            SetMoveBehavior(m_objIShape)

            m_objIShape.Update()
            ' The page is refreshed after the shape so the change shows in the scene.
            m_objIShape.Page.Update()
            CreateShape = True

        End If

    End Function

End Class
