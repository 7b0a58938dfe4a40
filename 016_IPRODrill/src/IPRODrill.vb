' Drills holes into CAD parts: drill tool shapes, recognised by name, are gathered from the page,
' and each part a tool interferes with receives a copy of it in its history as a subtracting
' feature, positioned in the part's own frame. The drag-and-drop entry points pass a license gate,
' then either run the drilling pass with a status dialog or delete earlier holes; ApplyDrillHoles
' drills given parts without opening a dialog. Shared fields hold the host application, the page,
' the interrupt and working flags and the status controls, so the dialog must exist before the
' search routines run. Long loops call DoEvents and poll the interrupt flag.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports IPROMain

''' <summary>
''' The fixed GUID and ProgID give the class a stable COM identity, and ClassInterfaceType.None
''' stops a class interface being generated for it; hooks, pages and shapes all arrive as late-bound
''' Object values.
''' </summary>
<Guid("C49EFF8A-59A5-45b4-8F5D-C2A5646FAEA1")> _
<ProgId("IPRODrill.IPRODrill")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class IPRODrill

    ''' <summary>
    ''' Host application object, resolved in OnDragDropStartDrillElaboration; XFormTShapeToIZElement
    ''' reads its active document, so element lookups return Nothing until a drilling run has set
    ''' it.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Page being worked on. Each entry point sets it, and the search, the interference check, the
    ''' feature suppression and the page updates all read it, so it must be set before any of them
    ''' runs.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Polled after DoEvents in every long loop; setting it through StopElaboration makes a running
    ''' pass stop at its next check.
    ''' </summary>
    Private m_bInterruptRequest As Boolean

    ''' <summary>
    ''' True only while a drilling pass runs; cleared at the end of elaborateDrill, on a bad
    ''' selection, or when an interrupt is requested.
    ''' </summary>
    Private m_bPRODrillIsWorking As Boolean
    ''' <summary>
    ''' Status controls taken from the dialog created in OnDragDropStartDrillElaboration. They stay
    ''' assigned after the dialog closes, and ApplyHolesToElement reports progress only when the
    ''' progress bar field is not Nothing.
    ''' </summary>
    Private m_cProgressBar As System.Windows.Forms.ProgressBar
    Private m_cLblDrillCount As System.Windows.Forms.Label
    Private m_cLblHolesCount As System.Windows.Forms.Label
    Private m_clblStatus As System.Windows.Forms.ToolStripLabel

    ''' <summary>
    ''' Hole counter shown in the dialog; reset to zero at the start of each elaborateDrill call and
    ''' raised once per inserted hole.
    ''' </summary>
    Private m_lCntHoles As Long
    Private m_dlgDrillStatus As dlgDrillStatus
    Private m_cLblAcisWarning As System.Windows.Forms.Label
    Private m_cErrProvider As System.Windows.Forms.ErrorProvider

#Region "Public interface of the IPRODrill class"

    ''' <summary>
    ''' Returns the current page
    ''' </summary>
    Public ReadOnly Property ICPage() As Object
        Get
            Return m_objPage
        End Get
    End Property
    ''' <summary>
    ''' Reports whether a drilling pass is still running; StopElaboration and the end of
    ''' elaborateDrill both clear the flag.
    ''' </summary>
    Public ReadOnly Property PRODrillIsWorking() As Boolean
        Get
            Return m_bPRODrillIsWorking
        End Get
    End Property

    ''' <summary>
    ''' Signal to interrupt the elaboration
    ''' </summary>
    ''' <value>boolean value </value>
    Public WriteOnly Property StopElaboration() As Boolean
        Set(ByVal value As Boolean)
            ' A True value drops the working flag at once, before the loops notice the request; a
            ' False value leaves the working flag as it is.
            m_bInterruptRequest = value
            If m_bInterruptRequest Then
                m_bPRODrillIsWorking = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Deletes holes made by earlier drilling passes. The host application goes into a local, not
    ''' into m_cIZBaseApp, because no element lookups follow. After the license gate, selected group
    ''' shapes have the holes under their children removed; other selected items are skipped
    ''' silently. With nothing selected, the whole page is cleared and updated.
    ''' </summary>
    Public Sub OnDragDropRemoveDrillHoles(ByVal pDragDropHook As Object)
        Dim bRetVal As Boolean

        Dim IPROLicense As New IPROMain.IPROLic
        Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim iLicTEMP As Long = 0
        Dim iLicFinale As Long = 0


        bRetVal = False

        Dim cAppO As Object = pDragDropHook.application
        cIZBaseApp = Nothing
        Try
            ' The first property is tried, and the second is tried if the first fails or gives
            ' Nothing. Both failures are swallowed, so cIZBaseApp can reach the license check as
            ' Nothing.
            cIZBaseApp = cAppO.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = cAppO.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        ' Two gates: the add-in build accepts only the license type listed in the Case, and any
        ' other result leaves bRetVal False. The other build reads the license file in the
        ' application folder and accepts only when the two returned values differ by the fixed
        ' constant.
        If IPROLicense.IsIronCADAddinVersion Then
            IPROLicense.SilentMode = False
            Select Case IPROLicense.VerifyIronCADAddInLicense(cIZBaseApp)
                Case IPROLic.LicenseAddinType.Network, _
                     IPROLic.LicenseAddinType.Network

                    bRetVal = True

                Case Else

            End Select
        Else

            IPROLicense.SilentMode = False
            iLicTEMP = IPROLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", iLicFinale)
            If (iLicTEMP - iLicFinale) <> 15061985 Then
                bRetVal = False
            Else
                bRetVal = True
            End If

        End If
        IPROLicense = Nothing

        ' A failed gate returns before the page is read, so nothing in the model changes.
        If Not bRetVal Then

            Exit Sub
        End If

        m_objPage = pDragDropHook.page


        'Check if it is a PRODrill Part
        If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            ' SelectedItems is indexed from 1 and is re-read at each step rather than cached; only
            ' group shapes are processed.
            For i As Integer = 1 To m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).count
                If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).item(i).instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then

                    Call RemoveDrillHoles(m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).item(i))
                End If
            Next
        Else
            ' With no selection, the page root is handled as one group and the page is updated
            ' afterwards; the selection branch issues no update of its own.
            If m_objPage.shape.ChildShapes.Count > 0 Then
                Call RemoveDrillHoles(m_objPage.shape)
                m_objPage.update()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes every hole found anywhere below the given shape's children, including holes inside
    ''' nested groups and compound parts, by handing them to deleteDrillHoles.
    ''' </summary>
    Private Sub RemoveDrillHoles(ByVal objTShape As Object)
        'Prende l'assembly contenente la shape foro
        Dim objTChildShapes As Object = objTShape.ChildShapes
        Call deleteDrillHoles(objTChildShapes)
    End Sub
    ''' <summary>
    ''' Deletes only the holes tied to one drilling shape: holes anywhere on the active page are
    ''' matched by comparing their number variable with the given shape's tsid. All matches are
    ''' suppressed first and then deleted from last to first, and a failing delete is skipped so the
    ''' rest still go. Example: three holes tagged 42 are gathered, suppressed, then deleted in
    ''' order 3, 2, 1.
    ''' </summary>
    Public Sub RemoveDrillHolesCreatedByTShape(ByVal objTShape As Object)
        'Prende la collection completa dei fori relativi a un certo drill
        Dim cColHoles As New Collection
        Call getCollectionOfHolesUsingID(objTShape.instanceshape.application.activePage.shape.ChildShapes, objTShape.tsid, cColHoles)
        If cColHoles.Count > 0 Then
            Dim cSceneUtil As New ICAOCommon.SceneUtils
            Dim objHoleToDelete As Object
            Try
                For i As Integer = cColHoles.Count To 1 Step -1
                    objHoleToDelete = cColHoles(i)
                    'blocco update display
                    objHoleToDelete.suppressed = True
                Next
                For i As Integer = cColHoles.Count To 1 Step -1
                    Try
                        cSceneUtil.DeleteShape(cColHoles(i))
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
            End Try
            cColHoles.Clear()
            cSceneUtil = Nothing
        End If
        cColHoles = Nothing
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first, descending into groups and compound parts. A leaf with a
    ''' positive type qualifies when its first variable component has the first name variable
    ''' "PRODrillHole" and a number variable equal to lID. HWDrillHole tags, which GetIDData also
    ''' accepts, are not matched here. Matches are appended to objHoleCollection in tree order.
    ''' </summary>
    Private Sub getCollectionOfHolesUsingID(ByVal pChildShapes As Object, ByVal lID As Long, ByVal objHoleCollection As Collection)
        Dim iTotChild As Integer
        Dim objHoleVariables As Object
        If Not pChildShapes Is Nothing Then
            iTotChild = pChildShapes.Count
            For i As Integer = 1 To iTotChild
                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    Call getCollectionOfHolesUsingID(pChildShapes.Item(i).ChildShapes, lID, objHoleCollection)
                Else
                    If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        Call getCollectionOfHolesUsingID(pChildShapes.Item(i).ChildShapes, lID, objHoleCollection)
                    Else
                        If pChildShapes.Item(i).InstanceShape.Type > 0 Then

                            ' Leaves without a variable component are skipped before Item(1) is
                            ' read.
                            If pChildShapes.Item(i).InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                                objHoleVariables = pChildShapes.Item(i).InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                                If objHoleVariables.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PRODrillHole" Then

                                    If objHoleVariables.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = lID Then
                                        objHoleCollection.Add(pChildShapes.Item(i).InstanceShape, Nothing, Nothing, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#Region "Drill elaboration"

    ''' <summary>
    ''' Drills the given parts with one drilling group, with no license gate and no dialog.
    ''' m_objPage is taken from the drilling shape's page because ApplyHolesToElement checks
    ''' interference through it; Nothing entries in the array are skipped.
    ''' </summary>
    Public Sub ApplyDrillHoles(ByVal objTShapeDrilling As Object, ByVal objTShapesToDrill() As Object)


        m_objPage = objTShapeDrilling.instanceshape.page
        For iDrill As Integer = 0 To objTShapesToDrill.Length - 1
            Dim objPartToDrill As Object = objTShapesToDrill(iDrill)
            If Not objPartToDrill Is Nothing Then
                Call ApplyHolesToElement(objPartToDrill, objTShapeDrilling)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts Drill elaboration 
    ''' </summary>
    ''' <param name="pDragDropHook">COM Dragdrophook</param>
    Public Sub OnDragDropStartDrillElaboration(ByVal pDragDropHook As Object)

        Dim bRetVal As Boolean

        Dim IPROLicense As New IPROMain.IPROLic
        Dim iLicTEMP As Long = 0
        Dim iLicFinale As Long = 0


        bRetVal = False

        Dim cAppO As Object = pDragDropHook.application

        ' The license gate matches OnDragDropRemoveDrillHoles, but here the host application is
        ' kept in m_cIZBaseApp, because the drilling pass needs it for element lookups and
        ' interference checks.
        Try
            m_cIZBaseApp = cAppO.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = cAppO.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        If IPROLicense.IsIronCADAddinVersion Then
            IPROLicense.SilentMode = False
            Select Case IPROLicense.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROLic.LicenseAddinType.Network, _
                     IPROLic.LicenseAddinType.Network

                    bRetVal = True

                Case Else

            End Select
        Else

            IPROLicense.SilentMode = False
            iLicTEMP = IPROLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", iLicFinale)
            If (iLicTEMP - iLicFinale) <> 15061985 Then
                bRetVal = False
            Else
                bRetVal = True
            End If

        End If
        IPROLicense = Nothing

        If Not bRetVal Then

            Exit Sub
        End If

        ' The flags are reset only after the gate passes, so a refused run leaves the previous
        ' state as it was. The dialog is created and its controls cached before any search starts,
        ' because getCollOfTShapesDrill and elaborateDrill write to them without checking for
        ' Nothing.
        m_bInterruptRequest = False
        m_bPRODrillIsWorking = True

        m_dlgDrillStatus = New dlgDrillStatus()
        m_dlgDrillStatus.IPRODrill = Me
        m_cProgressBar = m_dlgDrillStatus.ProgressBar
        m_cLblDrillCount = m_dlgDrillStatus.lblDrillingElms
        m_cLblHolesCount = m_dlgDrillStatus.lblHoles

        m_clblStatus = m_dlgDrillStatus.tsLblStatus

        m_cLblAcisWarning = m_dlgDrillStatus.lblAcisPart
        m_cErrProvider = m_dlgDrillStatus.ErrorProvider

        ' The page comes from the hook and replaces any page set by an earlier call.
        m_objPage = pDragDropHook.page

        cAppO = pDragDropHook.application

        ' The host window handle is wrapped so the status dialog opens with the host window as its
        ' owner.
        Dim iAppHWND As Integer = cAppO.hwnd
        Dim iWin32 As New Win32HWNDWrapper(CType(iAppHWND, IntPtr))

        ' Without a resolved host application nothing runs and no dialog is shown.
        If Not m_cIZBaseApp Is Nothing Then
            'Check if it is a PRODrill Part
            If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
                ' The dialog is shown modeless, so the loops below keep running while it is
                ' visible; their DoEvents calls let it repaint and respond.
                m_dlgDrillStatus.Show(iWin32)
                For i As Integer = 1 To m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).count
                    If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).item(i).instanceshape.type = DordaTra.EyeShapeTypes.triGroupShape Then

                        ' Each selected group is drilled in turn; every elaborateDrill call resets
                        ' the hole counter.
                        Call elaborateDrill(m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).item(i))
                        If m_bInterruptRequest Then
                            m_dlgDrillStatus.Close()
                            Exit For
                        End If

                    Else
                        ' One non-group item in the selection aborts the whole run and closes the
                        ' dialog. Groups processed earlier in the loop keep their holes.
                        m_bInterruptRequest = True
                        m_bPRODrillIsWorking = False
                        m_dlgDrillStatus.Close()
                        System.Windows.Forms.MessageBox.Show(My.Resources.SN_BADSELECTION, "IPRODrill", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                        Exit For

                    End If
                Next
            Else
                'If the selected item is not a part (document or page instead of a part)
                If m_objPage.shape.ChildShapes.Count > 0 Then

                    m_dlgDrillStatus.Show(iWin32)

                    Call elaborateDrill(m_objPage.shape)
                    If m_bInterruptRequest Then
                        m_dlgDrillStatus.Close()
                    Else
                        ' When the pass ends normally and the dialog reports zero drilling
                        ' elements, the dialog is closed at once and a warning is shown; otherwise
                        ' it stays open until its auto-close timer closes it.
                        If m_dlgDrillStatus.NumberOfDrillingElements = 0 Then
                            m_dlgDrillStatus.Close()
                            System.Windows.Forms.MessageBox.Show(My.Resources.SN_DRILLNOTFOUND, "IPRODrill", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suppresses the drill tools again after a pass. For each drilling group,
    ''' getArrayOfDrillingTShapes hides, as a side effect, every direct child drill shape whose name
    ''' does not start with "#"; the returned list itself is discarded.
    ''' </summary>
    Private Sub suppressAllHWDrills(ByVal cCollTShapeDrill As Collection)
        Dim iTot As Integer
        Dim iOldMatching As Integer
        Dim blsOldMatching As Boolean
        Dim objTShapeDrill As Object
        Dim arListHWDrills As System.Collections.ArrayList
        iTot = cCollTShapeDrill.Count
        For iDrill As Integer = 1 To iTot
            objTShapeDrill = cCollTShapeDrill.Item(iDrill)

            arListHWDrills = getArrayOfDrillingTShapes(objTShapeDrill.childshapes)
            arListHWDrills.Clear()

        Next
    End Sub
    ''' <summary>
    ''' Drills everything below objTShape. Old holes under its children are deleted first. Then
    ''' every drilling group on the whole page is collected, and each direct child of objTShape is
    ''' tested for interference against each group through the host element API; each interfering
    ''' non-assembly element is drilled by that group. The progress maximum starts at twice the
    ''' group count, e.g. 3 groups give 6, and ApplyHolesToElement extends it later.
    ''' </summary>
    Private Sub elaborateDrill(ByVal objTShape As Object)
        Dim i As Integer
        Dim j As Integer
        Dim iOldMatching As Integer

        Dim blsOldMatching As Boolean

        m_lCntHoles = 0

        Dim cColHWTShapesDrill As Collection
        Dim objTShapeDrill As Object

        Dim objDrillShapes As Object = objTShape.ChildShapes

        ' DoEvents before the deletion lets a pending cancel register. An interrupt seen next
        ' returns before any drill shape has been unsuppressed, so nothing has to be restored at
        ' that point.
        System.Windows.Forms.Application.DoEvents()
        Call deleteDrillHoles(objDrillShapes)

        If m_bInterruptRequest Then
            Exit Sub
        Else

            cColHWTShapesDrill = New Collection
            ' The search starts at the page root, not at objTShape, so drill groups anywhere on
            ' the page can cut the children of objTShape. It also unsuppresses drill shapes and
            ' marks features it suppresses, which is why the exits below call
            ' UnsuppressInvalidElements and suppressAllHWDrills.
            Call getCollOfTShapesDrill(m_objPage.shape.ChildShapes, cColHWTShapesDrill)
            ' The page update shows the unsuppressed drill shapes and the refreshed parameters
            ' before interference is tested.
            m_objPage.update()


            If cColHWTShapesDrill.Count > 0 Then

                m_cLblDrillCount.Text = cColHWTShapesDrill.Count
                m_cLblDrillCount.Refresh()

                m_clblStatus.Text = My.Resources.SN_APPLYHOLES
                m_clblStatus.Owner.Refresh()

                ' The bar is restarted here because the search pass wraps it around;
                ' ApplyHolesToElement then advances it once per hole and once per group that has a
                ' single drill shape.
                m_cProgressBar.Value = 0
                m_cProgressBar.Maximum = (cColHWTShapesDrill.Count * 2)
                m_cProgressBar.Refresh()

                For i = 1 To objDrillShapes.count

                    Dim objIZCuttingElement As interop.ICApiIronCAD.IZElement
                    ' The tree shape is converted to a host element for the interference API; this
                    ' needs m_cIZBaseApp and gives Nothing when the lookup fails.
                    objIZCuttingElement = XFormTShapeToIZElement(objDrillShapes.item(i))

                    System.Windows.Forms.Application.DoEvents()

                    If m_bInterruptRequest Then
                        ' On cancel the suppressed features are restored and the drill shapes are
                        ' suppressed again before leaving, so the model is not left with them visible.
                        UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
                        suppressAllHWDrills(cColHWTShapesDrill)
                        Exit Sub
                    End If

                    For j = 1 To cColHWTShapesDrill.Count

                        System.Windows.Forms.Application.DoEvents()

                        If m_bInterruptRequest Then
                            UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
                            suppressAllHWDrills(cColHWTShapesDrill)
                            Exit Sub
                        End If

                        objTShapeDrill = cColHWTShapesDrill(j)
                        Dim DrillIZPart As interop.ICApiIronCAD.IZPart
                        DrillIZPart = XFormTShapeToIZElement(objTShapeDrill)

                        Dim b_CheckInterference As Boolean = False
                        Dim CutElements As interop.ICApiIronCAD.IZArray = Nothing
                        Dim cntElements As Integer = 0
                        Dim ObjBase As interop.ICApiIronCAD.IZElement = DrillIZPart

                        ' This test depends only on the outer element, so a profile part is
                        ' skipped against every drilling group.
                        If objIZCuttingElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Then
                            Continue For
                        End If

                        Try

                            ' The drilling group is asked first for interference with the element.
                            ' If that call throws, the roles are swapped and the element is tested
                            ' against the group; if that also throws, the pair is skipped.
                            ' CutElements receives the elements found to interfere.
                            DrillIZPart.CheckInterference(objIZCuttingElement, b_CheckInterference, CutElements)
                        Catch ex As Exception
                            Try
                                DrillIZPart = objIZCuttingElement
                                DrillIZPart.CheckInterference(ObjBase, b_CheckInterference, CutElements)
                            Catch
                                Continue For

                            End Try
                        End Try

                        If Not CutElements Is Nothing Then
                            CutElements.Count(cntElements)
                            ' CutElements is zero-based. Assemblies are skipped, and each other
                            ' element is mapped back to its tree shape and drilled with every
                            ' drill shape of the current group.
                            For c As Integer = 0 To cntElements - 1
                                Dim objZelement As interop.ICApiIronCAD.IZElement = Nothing
                                CutElements.Get(c, objZelement)
                                Dim IsAssembly As Boolean = False
                                If objZelement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                    IsAssembly = True
                                End If
                                If Not IsAssembly Then
                                    Dim base As Object = XformIZElementToTShape(objZelement)

                                    ApplyHolesToElement(base, objTShapeDrill)


                                End If

                            Next
                            CutElements = Nothing
                        End If
                    Next
                Next

            Else

            End If
            ' On normal completion, the suppressed features are restored and the drill tools
            ' hidden again. Then the dialog is switched to its finished state: a full bar, a close
            ' caption and its auto-close timer running.
            UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
            suppressAllHWDrills(cColHWTShapesDrill)
            cColHWTShapesDrill.Clear()
            cColHWTShapesDrill = Nothing

            m_clblStatus.Text = ""
            m_cProgressBar.Value = m_cProgressBar.Maximum
            m_clblStatus.Owner.Refresh()
            m_dlgDrillStatus.btnCancel.Text = My.Resources.SN_CLOSE
            ' The working flag drops before the timer starts, so PRODrillIsWorking is already
            ' False while the finished dialog is still visible.
            m_bPRODrillIsWorking = False

            m_dlgDrillStatus.TimerAutoClose.Enabled = True

            m_objPage.Update()
        End If

    End Sub

    ''' <summary>
    ''' Re-writes each positive, expression-free parameter of the shape's instance: it is set to its
    ''' value plus one and then back, so the stored value ends unchanged, e.g. 25 becomes 26 and
    ''' then 25. Zero, negative and expression-driven parameters are left alone, and a failing
    ''' parameter is skipped without stopping the rest.
    ''' </summary>
    Private Sub UpdateParameters(ByVal objTShape As Object)
        Dim partDoc As Object = objTShape.instanceshape
        Dim cParamArray As New System.Collections.ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim iParamNr As Long
        Dim strParName As String
        Dim fParamValue As Double
        Try

            Call ParamUtils.GetParamsInShape(partDoc, cParamArray, True)

            For i = 0 To (cParamArray.Count - 1)
                Dim singleParam As Object = cParamArray(i)
                ' Parameters are counted from 1, and the number GetParameterAt returns is used for
                ' every later access.
                For j = 1 To singleParam.NumberOfParameters
                    Try
                        iParamNr = singleParam.GetParameterAt(j)
                        strParName = singleParam.ParameterName(iParamNr)
                        If (singleParam.ParameterExpression(iParamNr) = "") Then
                            fParamValue = singleParam.ParameterValue(iParamNr)
                            If (fParamValue > 0) Then
                                singleParam.ParameterValue(iParamNr) = (fParamValue + 1.0)
                                singleParam.ParameterValue(iParamNr) = (fParamValue)
                            End If
                        End If
                    Catch exc As Exception
                    End Try
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Drills one part with every drill shape that is a direct child of the drilling group. A
    ''' candidate must pass name rules, the assembly rule, the own-part and linked-instance checks
    ''' and the page interference test. It is then inserted into the part's first history component
    ''' as a subtracting feature, tagged with the drilling group's tsid, positioned by
    ''' setDrillPosition and given corrected mirror flags.
    ''' </summary>
    Private Sub ApplyHolesToElement(ByVal objTPartToDrill As Object, ByVal objTDrillingPart As Object)
        Dim arDrillingTShapes As System.Collections.ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim objTreeShape As Object
        Dim objPartToDrill As System.Object

        Dim pDrillPos As Object

        Dim shape As System.Object

        Dim pPartDoc As Object
        Dim pPartComps As Object
        Dim pDrillVar As Object
        Dim drillID As String
        Dim bAligningPoints As Boolean

        Dim mirrorMatrix As ICAOCommon.ICMatrix4d

        ' Collecting the drill shapes also suppresses those whose names do not start with "#", so
        ' those drill tools are hidden from here on.
        arDrillingTShapes = getArrayOfDrillingTShapes(objTDrillingPart.childshapes)

        ' When the status controls were never created, as when only ApplyDrillHoles has run on
        ' this instance, no progress or counters are touched.
        bAligningPoints = True

        If Not m_cProgressBar Is Nothing Then
            bAligningPoints = False
        End If

        If Not bAligningPoints Then

            ' Progress bookkeeping: a group with fewer than two drill shapes advances the bar by
            ' one. A larger group raises the maximum by its count minus two, e.g. five shapes add
            ' 3. Each inserted hole below then advances the bar by one, never past the maximum.
            If arDrillingTShapes.Count < 2 Then
                If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                    m_cProgressBar.Value += 1
                End If

            Else
                If (arDrillingTShapes.Count > 2) Then
                    m_cProgressBar.Maximum += (arDrillingTShapes.Count - 2)

                End If
            End If
            m_cProgressBar.Refresh()

        End If

        Dim bDrilling As Boolean = False

        ' This part also apply holes on parts that heve have inside a part in which instance is drilled (an assembly inside the drilled assembly)
        ' but only if external part has a name that starts or ends using the "_" char
        If (objTPartToDrill.instanceshape.Name.StartsWith("_") Or objTPartToDrill.instanceshape.Name.EndsWith("_")) Then
            bDrilling = True
        Else
            Dim prnt As Object
            prnt = objTPartToDrill.parent
            Try
                ' The ancestor walk runs only when the part's parent has a positive tsid. Any
                ' property failure ends it, and bDrilling stays False unless a match was already
                ' found.
                If prnt.tsid > 0 Then
                    Do
                        If prnt.instanceshape.Name.StartsWith("_") Or prnt.instanceshape.Name.EndsWith("_") Then
                            bDrilling = True
                            Exit Do
                        Else
                            Try
                                prnt = prnt.GetParent
                            Catch ex As Exception
                                Exit Do
                            End Try
                        End If
                    Loop While Not prnt Is Nothing
                End If
            Catch ex As Exception
            End Try
        End If

        For i = 0 To (arDrillingTShapes.Count - 1)


            System.Windows.Forms.Application.DoEvents()
            If m_bInterruptRequest Then
                Exit Sub
            End If

            objTreeShape = arDrillingTShapes(i)

            ' Under a part or ancestor marked with an underscore, only drill shapes whose names
            ' contain "+" are used; e.g. "DRILL+8" is kept and "DRILL8" is skipped.
            If bDrilling AndAlso objTreeShape.instanceshape.name.ToString.Contains("+") = False Then
                Continue For
            End If

            'Controlla se puo essere un foro valido 
            Dim iDrillTyp As Integer = getDrillType(objTreeShape)
            ' The drill type from the name limits where a drill cuts. Type 1 cuts only when the
            ' drill sits below the part's parent, type 2 only when it does not, and 0 or any other
            ' number has no such limit.
            If Not iDrillTyp = 0 Then

                Dim iParentID As Integer = 0
                Try
                    ' If the part has no readable parent, iParentID stays 0 for the comparison.
                    iParentID = objTPartToDrill.parent.tsid
                Catch ex As Exception

                End Try

                If IsShapeInTheSameAssembly(objTreeShape, iParentID) Then
                    If iDrillTyp = 2 Then
                        Continue For
                    End If
                Else
                    If iDrillTyp = 1 Then
                        Continue For
                    End If
                End If
            End If

            Debug.Print("Foratura di " & objTPartToDrill.instanceshape.name & " con " & objTreeShape.instanceshape.name)


            ' A drill shape whose parent is the part itself never drills that part.
            If objTreeShape.parent.tsid = objTPartToDrill.tsid Then
                Continue For
            End If


            Dim bDrillInsideInstance As Boolean = False

            ' The part is skipped when it is among the links of the drill shape's parent instance,
            ' compared by object identity.
            Dim mxInst As Object = objTreeShape.parent
            Dim mxcolLinksOfDrilledInstance As Object = mxInst.instanceshape.Links
            If Not mxcolLinksOfDrilledInstance Is Nothing Then
                For l = 1 To mxcolLinksOfDrilledInstance.Count
                    If mxcolLinksOfDrilledInstance.Item(l) Is objTPartToDrill.instanceshape Then
                        bDrillInsideInstance = True
                        Exit For
                    End If
                Next
            End If

            If bDrillInsideInstance Then
                Continue For
            End If

            If m_objPage.CheckInterference(objTPartToDrill, objTreeShape) Then

                ' Only parts with a history component receive holes; the first history component
                ' takes the inserted drill.
                If objTPartToDrill.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count > 0 Then

                    Dim res_transform As Object = objTPartToDrill.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
                    pDrillPos = New ICAOCommon.ICPosition()
                    ' The position is computed before insertion and written onto the new hole
                    ' below.
                    Call setDrillPosition(objTPartToDrill, objTreeShape, pDrillPos)

                    Dim Result As Object = Nothing
                    Dim res_before As Object
                    res_before = objTreeShape.InstanceShape

                    Dim newComponent As Integer = objTPartToDrill.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count
                    ' InsertShape returns the new hole shape inside the part's history; all later
                    ' steps work on that shape, not on the drill tool.
                    Result = res_transform.InsertShape(res_before)

                    If Not bAligningPoints Then
                        m_lCntHoles = m_lCntHoles + 1
                        m_cLblHolesCount.Text = m_lCntHoles
                        m_cLblHolesCount.Refresh()
                        If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                            m_cProgressBar.Value += 1
                            m_cProgressBar.Refresh()
                        End If
                    End If
                    Result.Name = "Hole"


                    Utils.ClearShapeExpressionPosition(Result)
                    Dim objTVariable As Object = Nothing
                    ' Each shape type keeps its boolean operation in its solid (sweep) component.
                    If Result.Type = DordaTra.EyeShapeTypes.triExtrudeShape Or Result.Type = DordaTra.EyeShapeTypes.triTurnShape Or Result.Type = DordaTra.EyeShapeTypes.triTurnShape Then
                        objTVariable = Result.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                    ElseIf Result.Type = DordaTra.EyeShapeTypes.triExtrudeShape Then
                        objTVariable = Result.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                    ElseIf Result.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        objTVariable = Result.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                    ElseIf Result.Type = DordaTra.EyeShapeTypes.triExtrudeShape Then
                        objTVariable = Result.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
                    End If

                    ' Setting the operation type to subtract makes the inserted copy remove
                    ' material from the part instead of adding it.
                    objTVariable.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

                    ''Set ID Datas
                    Dim shapeSystemPath As String = Utils.GetShapeSystemPath(objTreeShape.InstanceShape)
                    ' The hole is tagged with the drill's system path and the drilling group's
                    ' tsid; RemoveDrillHolesCreatedByTShape later finds holes by comparing a
                    ' number variable with a group's tsid.
                    Utils.SetIDData(Result, shapeSystemPath, objTDrillingPart.tsid)

                    ''Set the Result as active
                    If Result.Suppressed = True Then
                        Result.Suppressed = False
                    End If

                    Dim objTransfVariable As Object
                    Dim bIsmirrored As Integer
                    Dim shapeUtils As ICAOCommon.ICShape

                    objTransfVariable = Result.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

                    ' The rotation axis, angle and translation from setDrillPosition are written
                    ' into the hole's first position component.
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = pDrillPos.RotX
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = pDrillPos.RotY
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = pDrillPos.RotZ
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = pDrillPos.RotAngle
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = pDrillPos.PosX
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = pDrillPos.PosY
                    objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = pDrillPos.PosZ

                    ' Mirroring is the parity taken over a shape and all its ancestors. For a
                    ' mirrored part, the hole's position matrix is mirrored and its axis, angle
                    ' and translation are rewritten; the hole's mirror flag is then set only when
                    ' the drill is not mirrored itself. For an unmirrored part, the flag is set
                    ' only when the drill is mirrored.
                    bIsmirrored = isTShapeMirrored(objTPartToDrill)
                    If bIsmirrored Then
                        shapeUtils = New ICAOCommon.ICShape()
                        shapeUtils.Shape = Result
                        mirrorMatrix = shapeUtils.PositionTransform

                        Call Utils.mirrorTheMatrix(mirrorMatrix, bIsmirrored)

                        Dim posx As Double
                        Dim posy As Double
                        Dim posz As Double
                        Dim rx As Double
                        Dim ry As Double
                        Dim rz As Double
                        Dim rangle As Double

                        mirrorMatrix.GetTranslation(posx, posy, posz)
                        mirrorMatrix.GetAxisAndAngle(rx, ry, rz, rangle)

                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = rx
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = ry
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = rz
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = rangle
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = posx
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = posy
                        objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = posz

                        If isTShapeMirrored(objTreeShape) = 0 Then
                            objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value = bIsmirrored
                        End If
                    Else
                        bIsmirrored = isTShapeMirrored(objTreeShape)
                        If bIsmirrored Then
                            objTransfVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value = bIsmirrored
                        End If
                    End If

                End If

            End If
        Next
        arDrillingTShapes.Clear()
        arDrillingTShapes = Nothing
    End Sub

    ''' <summary>
    ''' Xors the mirror flags of the shape and of each ancestor. With flags of 0 or 1, the result is
    ''' 1 when an odd number of levels are mirrored. Example: a mirrored part inside a mirrored
    ''' assembly gives 1 Xor 1 = 0; inside an unmirrored assembly it gives 1.
    ''' </summary>
    Private Function isTShapeMirrored(ByVal objTreeShape As Object) As Long
        Dim m_mirror As Integer = 0
        Dim parent As Object
        Dim parentID As Long

        m_mirror = m_mirror Xor isShapeMirrored(objTreeShape.InstanceShape)
        parent = objTreeShape
        ' The walk ends at the first parent with tsid 0. A failing Parent or tsid call also ends
        ' the walk.
        On Error Resume Next
        Do
            parentID = 0
            parent = parent.Parent
            parentID = parent.tsid

            If parentID <> 0 Then
                If Err.Number = 0 Then
                    m_mirror = m_mirror Xor isShapeMirrored(parent.InstanceShape)
                End If
            Else
                Exit Do
            End If

        Loop Until parentID = 0 Or Err.Number <> 0

        On Error GoTo 0
        Return m_mirror
    End Function


    ''' <summary>
    ''' Returns the mirror variable of the shape's first position component, or 0 when reading it
    ''' throws.
    ''' </summary>
    Private Function isShapeMirrored(ByVal ctShape As Object) As Long
        Dim pTransform As Object
        Try
            pTransform = ctShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

            isShapeMirrored = pTransform.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).Value
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Walks the tree through groups and, for each compound part found, restores the features that
    ''' verifyChildrenFeatures suppressed. Compound parts are not descended further.
    ''' </summary>
    Private Sub UnsuppressInvalidElements(ByVal pChildShapes As Object)
        Dim intChild As Integer
        Dim iTotChilds As Integer
        Dim curChildShape As Object

        If Not pChildShapes Is Nothing Then
            iTotChilds = pChildShapes.Count

            For intChild = 1 To iTotChilds
                curChildShape = pChildShapes.Item(intChild)
                If curChildShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    Call UnsuppressInvalidElements(pChildShapes.Item(intChild).ChildShapes)
                ElseIf pChildShapes.Item(intChild).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    Call UnsuppressChildrenFeatures(pChildShapes.Item(intChild))
                Else

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Suppresses the direct children of a compound part whose element type is unknown or a feature
    ''' compound, and marks each one by appending "_SuppressedByIPRODrill_" to its name, e.g.
    ''' "Fillet1" becomes "Fillet1_SuppressedByIPRODrill_". Children already suppressed are neither
    ''' marked nor touched, so the later restore affects only what this method hid. The display is
    ''' refreshed once, and only if something changed.
    ''' </summary>
    Private Sub verifyChildrenFeatures(ByVal objTPartToDrill As Object)
        Dim i As Integer
        Dim res As Object
        Dim bPageUpdate As Boolean = False
        Try
            For i = 1 To objTPartToDrill.childshapes.count
                res = objTPartToDrill.childshapes.item(i)
                Dim ZElement As interop.ICApiIronCAD.IZElement
                ZElement = XFormTShapeToIZElement(res)


                If ZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Or ZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FEATURE_COMPOUND Then
                    If res.instanceshape.suppressed = False Then
                        res.instanceshape.name = res.instanceshape.name & "_SuppressedByIPRODrill_"
                        res.instanceshape.suppressed = True
                        bPageUpdate = True
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        If bPageUpdate Then
            m_objPage.updatedisplay()
        End If
    End Sub

    ''' <summary>
    ''' Reverses verifyChildrenFeatures: each direct child whose name ends with the marker is
    ''' unsuppressed and the marker text removed from its name. An exception ends the scan, but
    ''' changes already made still trigger the display refresh.
    ''' </summary>
    Private Sub UnsuppressChildrenFeatures(ByVal objTPartToDrill As Object)
        Dim i As Integer
        Dim strReplacement As String
        Dim res As Object
        Dim bPageUpdate As Boolean = False
        Dim strtmp As String
        Try
            For i = 1 To objTPartToDrill.childshapes.count

                res = objTPartToDrill.childshapes.item(i)

                strtmp = res.instanceshape.name
                If strtmp.EndsWith("_SuppressedByIPRODrill_") Then
                    res.instanceshape.suppressed = False
                    strtmp = strtmp.Replace("_SuppressedByIPRODrill_", "")
                    res.instanceshape.name = strtmp
                    bPageUpdate = True
                End If
            Next
        Catch ex As Exception
        End Try
        If bPageUpdate Then
            m_objPage.updatedisplay()
        End If
    End Sub

    ''' <summary>
    ''' Returns the drill shapes among the direct children only, without descending. As a side
    ''' effect, every returned shape whose name does not start with "#" is suppressed, while "#"
    ''' shapes keep their current state.
    ''' </summary>
    Private Function getArrayOfDrillingTShapes(ByVal pChildShapes As Object) As System.Collections.ArrayList
        Dim curChildShape As Object
        Dim arRetArray As New System.Collections.ArrayList
        If Not pChildShapes Is Nothing Then
            Dim iTotChilds As Integer = pChildShapes.Count
            For iChild As Integer = 1 To iTotChilds
                curChildShape = pChildShapes.Item(iChild)

                If curChildShape.InstanceShape.Type > 0 Then
                    If isShapeADrill(pChildShapes.Item(iChild)) Then
                        If pChildShapes.Item(iChild).instanceshape.name.ToString.StartsWith("#") Then
                        Else
                            pChildShapes.Item(iChild).instanceshape.suppressed = True
                        End If
                        arRetArray.Add(pChildShapes.Item(iChild))
                    End If
                End If
            Next
        End If
        Return arRetArray
    End Function


    ''' <summary>
    ''' Deletes all holes found below the given children, from the last found to the first. Each
    ''' delete is guarded separately, so one failure does not stop the others.
    ''' </summary>
    Private Sub deleteDrillHoles(ByVal pChildShapes As Object)
        Dim listHoles As System.Collections.ArrayList
        Dim cScene As New ICAOCommon.SceneUtils
        listHoles = New System.Collections.ArrayList
        Call getDrillHoles(pChildShapes, listHoles)
        If listHoles.Count > 0 Then
            Try
                For i As Integer = (listHoles.Count - 1) To 0 Step -1
                    Try
                        cScene.DeleteShape(listHoles(i))
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            listHoles.Clear()
        End If
        listHoles = Nothing
        cScene = Nothing

    End Sub

    ''' <summary>
    ''' Collects holes recursively through groups and compound parts and suppresses each one before
    ''' listing it; On Error Resume Next keeps a failing shape from ending the scan.
    ''' </summary>
    Private Sub getDrillHoles(ByVal pChildShapes As Object, ByVal cArrayHoles As System.Collections.ArrayList)
        Dim i As Integer
        On Error Resume Next

        If Not pChildShapes Is Nothing Then


            For i = 1 To pChildShapes.Count

                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    Call getDrillHoles(pChildShapes.Item(i).ChildShapes, cArrayHoles)
                Else

                    If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        Call getDrillHoles(pChildShapes.Item(i).ChildShapes, cArrayHoles)
                    Else

                        If pChildShapes.Item(i).InstanceShape.Type > 0 Then
                            If isShapeAnHoleDrill(pChildShapes.Item(i)) Then
                                pChildShapes.Item(i).Instanceshape.suppressed = True
                                cArrayHoles.Add(pChildShapes.Item(i).InstanceShape)
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A shape counts as a hole when GetIDData returns any text, that is, when it carries one of
    ''' the two hole tags.
    ''' </summary>
    Private Function isShapeAnHoleDrill(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False


        If GetIDData(objTreeShape.instanceshape) <> "" Then

            bRetVal = True
        End If

        Return bRetVal
    End Function
    ''' <summary>
    ''' Check drills
    ''' </summary>
    ''' <param name="objShape">Shape to check</param>
    ''' <returns>String if shape is a haldrill</returns>
    Public Function GetIDData(ByVal objShape As Object) As String
        ' Reads the first variable component. When its first name variable is one of the two hole
        ' tags, the second name variable is returned; otherwise, or when the shape has no variable
        ' component, the result is empty.
        Dim returnString As String = ""

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim variables As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            'Check for Haldrill tag
            If variables.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PRODrillHole" Or variables.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWDrillHole" Then
                returnString = variables.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
            End If
        End If

        Return returnString
    End Function

    ''' <summary>
    ''' Recursive search that fills cTShapeColl with the parents of all drill shapes. Along the way
    ''' it unsuppresses each drill shape, refreshes parameterised ones, flags compound parts of the
    ''' checked kernel type in the dialog, and runs verifyChildrenFeatures on every compound part
    ''' before descending into it. An interrupt ends only the current level, and the callers
    ''' continue.
    ''' </summary>
    Private Sub getCollOfTShapesDrill(ByVal pChildShapes As Object, ByVal cTShapeColl As Collection)
        Dim i As Integer
        Dim iOldMatching As Integer
        Dim blsOldMatching_APP As Boolean

        If Not pChildShapes Is Nothing Then

            Dim partsNumber As Integer = pChildShapes.Count
            For i = 1 To partsNumber
                If m_bInterruptRequest Then Exit Sub

                m_clblStatus.Text = My.Resources.SN_SEARCHDRILLS
                m_clblStatus.Owner.Refresh()

                ' Here the bar only shows activity: it counts up and wraps to 1 once it reaches
                ' its maximum.
                If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                    m_cProgressBar.Value += 1
                Else
                    m_cProgressBar.Value = 1
                End If
                m_cProgressBar.Refresh()

                m_cLblDrillCount.Text = cTShapeColl.Count
                m_cLblDrillCount.Refresh()

                If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    Call getCollOfTShapesDrill(pChildShapes.Item(i).ChildShapes, cTShapeColl)
                Else

                    If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                        If pChildShapes.Item(i).InstanceShape.kerneltype = DordaTra.EyeShapeKernelTypes.triACIS Then

                            m_cLblAcisWarning.Visible = True

                            m_cErrProvider.SetError(m_cLblAcisWarning, My.Resources.SN_ACISPARTFOUND)
                        End If

                        Call verifyChildrenFeatures(pChildShapes.Item(i))
                        Call getCollOfTShapesDrill(pChildShapes.Item(i).ChildShapes, cTShapeColl)

                    Else

                        If pChildShapes.Item(i).InstanceShape.Type > 0 Then
                            If isShapeADrill(pChildShapes.Item(i)) Then
                                pChildShapes.Item(i).instanceshape.suppressed = False

                                If ParamUtils.AreThereParameters(pChildShapes.Item(i).instanceshape) Then

                                    Call UpdateParameters(pChildShapes.Item(i).parent)

                                    Call pChildShapes.Item(i).instanceshape.Update()

                                End If

                                ' Groups are keyed by their tsid text, so a group holding several
                                ' drill shapes is added once; e.g. three drills under group 17 add
                                ' a single entry keyed "17".
                                If Not cTShapeColl.Contains(pChildShapes.Item(i).parent.tsid.ToString) Then
                                    cTShapeColl.Add(pChildShapes.Item(i).parent, pChildShapes.Item(i).parent.tsid.ToString)
                                End If
                            End If
                        End If

                    End If

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Combines a case-insensitive name test with a shape type test. Names starting with DRILL or
    ''' HWDRILL, with or without a leading "#", qualify, but only for extrude or turn shapes.
    ''' Example: "drill_8" as an extrude qualifies, "#HwDrill2" as a turn qualifies, and "XDRILL"
    ''' never does.
    ''' </summary>
    Private Function isShapeADrill(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False
        Dim strShapeName As String

        strShapeName = objTreeShape.InstanceShape.Name.ToString.ToUpper

        If strShapeName.StartsWith("HWDRILL") Or strShapeName.StartsWith("DRILL") _
            Or strShapeName.StartsWith("#HWDRILL") Or strShapeName.StartsWith("#DRILL") Then
            If objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triExtrudeShape Or _
               objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triTurnShape Or _
               objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triExtrudeShape Or _
               objTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triTurnShape Then
                bRetVal = True
            End If
        End If

        Return bRetVal
    End Function

    ''' <summary>
    ''' True when the first variable component of the shape, or else of its parent, has the first
    ''' name variable "HWComponent". The parent is checked only when the shape has a variable
    ''' component that does not carry this tag.
    ''' </summary>
    Private Function isShapeAnHardwareComponent(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False

        Dim variables As Object
        If objTreeShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            variables = objTreeShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If variables.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent" Then
                bRetVal = True

            Else
                'Check whether the parent is a hardware component
                If objTreeShape.Parent.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
                    variables = objTreeShape.Parent.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
                    If variables.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWComponent" Then
                        bRetVal = True
                    End If
                End If

            End If
        End If
        Return bRetVal
    End Function

    ''' <summary>
    ''' Maps a host element back to a tree shape by treating its Id as a tsid and searching from the
    ''' page root.
    ''' </summary>
    Private Function XformIZElementToTShape(ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim lTSid As Long
        lTSid = cIZElem.Id
        Return findTShapeInScene(m_objPage.shape.ChildShapes, lTSid)
    End Function

    ''' <summary>
    ''' Depth-first search that descends only into group shapes; a shape inside a compound part is
    ''' not reached, and the result is then Nothing. The first match in tree order wins.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        Dim cRetObj As Object = Nothing

        If Not pChildShapes Is Nothing Then

            For i As Long = 1 To pChildShapes.Count
                If pChildShapes.Item(i).TSID = lID Then
                    cRetObj = pChildShapes.Item(i)
                    Exit For
                Else
                    If cRetObj Is Nothing Then
                        If pChildShapes.Item(i).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                            cRetObj = findTShapeInScene(pChildShapes.Item(i).ChildShapes, lID)
                            If Not cRetObj Is Nothing Then
                                Exit For
                            End If
                        End If
                    Else
                        Exit For
                    End If
                End If
            Next
        End If
        Return cRetObj
    End Function

    ''' <summary>
    ''' Looks up the host element whose Id equals the tree shape's tsid in the active document. Any
    ''' failure, including an unset m_cIZBaseApp, returns Nothing.
    ''' </summary>
    Public Function XFormTShapeToIZElement(ByVal objTShape As Object) As interop.ICApiIronCAD.IZElement
        Try
            Dim objIZElem As interop.ICApiIronCAD.IZElement = Nothing

            Dim cActiveSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

            Dim tsid As Long = objTShape.tsid

            Dim cSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility
            cSceneDocUtil = cActiveSceneDoc
            objIZElem = cSceneDocUtil.GetElementById(tsid)
            Return objIZElem
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Computes where the hole should sit in the part's own frame. The drill's global position,
    ''' taken relative to the part's body origin, is rotated back by the part's global rotation and
    ''' then forward by the anchor rotation. The orientation comes from the drill's global matrix
    ''' after a rotation by minus the part's angle about its axis is set on it and the anchor matrix
    ''' is multiplied in.
    ''' </summary>
    Private Sub setDrillPosition(ByVal objTreePartToDrill As Object, ByVal objTreeDrillingShape As Object, ByRef objPos As ICAOCommon.ICPosition)

        Dim originalRotVect As ICAOCommon.ICVector4d = Nothing 'The rotation axis of the drilled part in global coordinates
        Dim rotationVector As ICAOCommon.ICVector4d
        rotationVector = Nothing

        Dim rotOnParentAngle As Double
        Dim objMatrixGlobal As ICAOCommon.ICMatrix4d
        Dim matrixAnchor As ICAOCommon.ICMatrix4d
        Dim matrixPart As ICAOCommon.ICMatrix4d 'The position matrix of parttodrill in global space.
        Dim FinalElaborateDrillMatrix As ICAOCommon.ICMatrix4d 'Final matrix of the drill shape (after the transformation) in Global space

        Dim mirrorMatrix As ICAOCommon.ICMatrix4d

        'The line bellow is for Global position of the drilled part
        matrixPart = Utils.GetGlobalMtrxOfShape(objTreePartToDrill)

        Dim drillAnchorRotAngle As Double
        Dim rAngle As Double
        Dim rx As Double
        Dim ry As Double
        Dim rz As Double
        Dim tx As Double
        Dim ty As Double
        Dim tz As Double
        Dim posX As Double
        Dim posY As Double
        Dim posZ As Double

        matrixPart.GetVectorAxisAndAngle(originalRotVect, drillAnchorRotAngle)
        matrixPart.GetTranslation(tx, ty, tz)

        Dim arbPointX As Double
        Dim arbPointY As Double
        Dim arbPointZ As Double
        Dim rotationAngle As Double

        matrixAnchor = Utils.GetAnchorMtrx(objTreePartToDrill.InstanceShape)
        matrixAnchor.GetVectorAxisAndAngle(rotationVector, rotationAngle)
        matrixAnchor.GetTranslation(arbPointX, arbPointY, arbPointZ)  'The arbitrary point is the anchor position

        Dim obodyposx As Double
        Dim obodyposy As Double
        Dim obodyposz As Double
        ' A second global matrix of the part gives the origin that the drill's position is
        ' measured from.
        matrixPart = Utils.GetGlobalMtrxOfShape1(objTreePartToDrill)

        matrixPart.GetTranslation(obodyposx, obodyposy, obodyposz)


        FinalElaborateDrillMatrix = Utils.GetGlobalMtrxOfShape(objTreeDrillingShape)
        FinalElaborateDrillMatrix.GetTranslation(posX, posY, posZ)

        FinalElaborateDrillMatrix.SetRotationAboutArbitraryAxis(originalRotVect, -drillAnchorRotAngle, True)

        FinalElaborateDrillMatrix.MultiplySelfByMatrix(Utils.GetAnchorMtrx(objTreePartToDrill.InstanceShape))

        FinalElaborateDrillMatrix.GetAxisAndAngle(rx, ry, rz, rAngle)
        objPos.RotX = rx
        objPos.RotY = ry
        objPos.RotZ = rz
        objPos.RotAngle = rAngle

        'rotate back the point ( the drill position relative to the part) of -drillAnchorRotAngle
        Dim pointi As New ICAOCommon.ICVector4d
        ' Example: a drill at (110, 20, 5) with the part origin at (100, 0, 0) gives the offset
        ' (10, 20, 5) before the two rotations.
        pointi.SetPosition(posX - obodyposx, posY - obodyposy, posZ - obodyposz)

        pointi.RotateAboutArbitraryAxis(originalRotVect, -drillAnchorRotAngle)

        'Rotate the point to the original anchor normal in global axis direction
        pointi.RotateAboutArbitraryAxis(rotationVector, rotationAngle)
        pointi.GetPosition(posX, posY, posZ)

        objPos.PosX = posX
        objPos.PosY = posY
        objPos.PosZ = posZ


    End Sub

    ''' <summary>
    ''' Places the drill using host elements. It collects the part's direct parent and every
    ''' assembly above it, then multiplies the drill's global matrix by the inverse
    ''' transform-to-parent of each, outermost first. Translation and axis-angle of the result go
    ''' into objPos.
    ''' </summary>
    Private Sub setDrillPositionNew(ByVal objTreePartToDrill As Object, ByVal objTreeDrillingShape As Object, ByRef objPos As ICAOCommon.ICPosition)

        Dim elemPartToDrill As interop.ICApiIronCAD.IZElement
        Dim elemDrilling As interop.ICApiIronCAD.IZElement
        Dim mtxAngleAxisOfTransform As ICAOCommon.ICMatrix4d
        Dim mtxOfHole As ICAOCommon.ICMatrix4d
        Dim mtxDrillElemPart As ICAOCommon.ICMatrix4d

        Dim posZ, posY, posX As Double
        Dim rotx, roty, rotz, angle As Double

        elemPartToDrill = XFormTShapeToIZElement(objTreePartToDrill)
        elemDrilling = XFormTShapeToIZElement(objTreeDrillingShape)

        mtxAngleAxisOfTransform = GetGlobalMatrixOfElement(elemDrilling)


        Dim objParts(0) As interop.ICApiIronCAD.IZElement
        'Assegna il parent della parte
        Dim objIZElm As interop.ICApiIronCAD.IZElement = elemPartToDrill.GetParent

        ' Index 0 always holds the direct parent, whatever its type; higher indexes hold only
        ' assemblies, innermost first. The walk stops when GetParent fails or returns Nothing.
        objParts(0) = objIZElm

        Do
            Try
                objIZElm = objIZElm.GetParent
            Catch ex As Exception
                objIZElm = Nothing
            End Try
            If Not objIZElm Is Nothing Then
                If objIZElm.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Array.Resize(objParts, objParts.Length + 1)
                    objParts(objParts.Length - 1) = objIZElm
                End If
            End If
        Loop Until objIZElm Is Nothing


        ' Iterating from the last index applies the outermost inverse first.
        For i As Integer = objParts.Length - 1 To 0 Step -1
            Dim zeldrilSold As interop.ICApiIronCAD.IZElement = objParts(i)
            Dim mtxDrillSold As ICAOCommon.ICMatrix4d = GetICMtrxTransformToParent(zeldrilSold)
            mtxDrillSold.Invert()
            mtxAngleAxisOfTransform.MultiplySelfByMatrix(mtxDrillSold)
        Next
        mtxAngleAxisOfTransform.GetTranslation(posX, posY, posZ)


        objPos.PosX = posX
        objPos.PosY = posY
        objPos.PosZ = posZ

        mtxAngleAxisOfTransform.GetAxisAndAngle(rotx, roty, rotz, angle)
        objPos.RotX = rotx
        objPos.RotY = roty
        objPos.RotZ = rotz
        objPos.RotAngle = angle

    End Sub

    ''' <summary>
    ''' Copies the host's 16-value global transform into an ICMatrix4d row by row. The translation
    ''' sits in the fourth row, and its three values are multiplied by 1000, e.g. 0.025 becomes 25;
    ''' all other entries are copied unscaled.
    ''' </summary>
    Private Function GetGlobalMatrixOfElement(ByVal cIZSceneElm As interop.ICApiIronCAD.IZSceneElement) As ICAOCommon.ICMatrix4d
        Dim cIZTransform As interop.ICApiIronCAD.IZMathMatrix
        cIZTransform = cIZSceneElm.GetTransformToGlobal()
        Dim cICTargetMatrix As ICAOCommon.ICMatrix4d
        cICTargetMatrix = New ICAOCommon.ICMatrix4d


        Dim vTransform As Object
        Dim bMirror As Boolean
        Dim dtx As Double
        Dim dty As Double
        Dim dtz As Double
        Dim vQuat As Object


        'Obtain the data about target instance...
        cIZTransform.GetTranslation(dtx, dty, dtz)
        bMirror = cIZTransform.Mirrored
        vTransform = cIZTransform.Data


        cICTargetMatrix.Value(0, 0) = vTransform(0)
        cICTargetMatrix.Value(0, 1) = vTransform(1)
        cICTargetMatrix.Value(0, 2) = vTransform(2)
        cICTargetMatrix.Value(0, 3) = vTransform(3)

        cICTargetMatrix.Value(1, 0) = vTransform(4)
        cICTargetMatrix.Value(1, 1) = vTransform(5)
        cICTargetMatrix.Value(1, 2) = vTransform(6)
        cICTargetMatrix.Value(1, 3) = vTransform(7)

        cICTargetMatrix.Value(2, 0) = vTransform(8)
        cICTargetMatrix.Value(2, 1) = vTransform(9)
        cICTargetMatrix.Value(2, 2) = vTransform(10)
        cICTargetMatrix.Value(2, 3) = vTransform(11)

        cICTargetMatrix.Value(3, 0) = vTransform(12) * 1000
        cICTargetMatrix.Value(3, 1) = vTransform(13) * 1000
        cICTargetMatrix.Value(3, 2) = vTransform(14) * 1000
        cICTargetMatrix.Value(3, 3) = vTransform(15)

        Return cICTargetMatrix
    End Function
    ''' <summary>
    ''' Makes the same copy as GetGlobalMatrixOfElement, but of the transform to the parent; the
    ''' translation row is also scaled by 1000.
    ''' </summary>
    Private Function GetICMtrxTransformToParent(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As ICAOCommon.ICMatrix4d
        Dim cICTransform As New ICAOCommon.ICMatrix4d
        'Get the Matrix 
        Dim cIZSceneElement As interop.ICApiIronCAD.IZSceneElement
        Dim cIZMatrix As interop.ICApiIronCAD.ZMathMatrix
        Dim arrMtx(15) As Double

        cIZSceneElement = cIZElement
        cIZMatrix = cIZSceneElement.GetTransformToParent()

        Dim vTransform As Object

        ' obtain the data about  instance...
        vTransform = cIZMatrix.Data


        cICTransform.Value(0, 0) = vTransform(0)
        cICTransform.Value(0, 1) = vTransform(1)
        cICTransform.Value(0, 2) = vTransform(2)
        cICTransform.Value(0, 3) = vTransform(3)

        cICTransform.Value(1, 0) = vTransform(4)
        cICTransform.Value(1, 1) = vTransform(5)
        cICTransform.Value(1, 2) = vTransform(6)
        cICTransform.Value(1, 3) = vTransform(7)

        cICTransform.Value(2, 0) = vTransform(8)
        cICTransform.Value(2, 1) = vTransform(9)
        cICTransform.Value(2, 2) = vTransform(10)
        cICTransform.Value(2, 3) = vTransform(11)

        cICTransform.Value(3, 0) = CDbl(vTransform(12)) * 1000
        cICTransform.Value(3, 1) = CDbl(vTransform(13)) * 1000
        cICTransform.Value(3, 2) = CDbl(vTransform(14)) * 1000
        cICTransform.Value(3, 3) = vTransform(15)

        Return cICTransform

    End Function

    ''' <summary>
    ''' Writes the four rows of a matrix to the debug output, values separated by spaces, under a
    ''' heading with the given name.
    ''' </summary>
    Private Sub printMatrix(ByVal cMtrx As ICAOCommon.ICMatrix4d, Optional ByVal strName As String = "")

        Debug.Print("**** Matrix of " & strName & " ***")
        Debug.Print(cMtrx.Value(0, 0) & "   " & cMtrx.Value(0, 1) & "   " & cMtrx.Value(0, 2) & "   " & cMtrx.Value(0, 3))
        Debug.Print(cMtrx.Value(1, 0) & "   " & cMtrx.Value(1, 1) & "   " & cMtrx.Value(1, 2) & "   " & cMtrx.Value(1, 3))
        Debug.Print(cMtrx.Value(2, 0) & "   " & cMtrx.Value(2, 1) & "   " & cMtrx.Value(2, 2) & "   " & cMtrx.Value(2, 3))
        Debug.Print(cMtrx.Value(3, 0) & "   " & cMtrx.Value(3, 1) & "   " & cMtrx.Value(3, 2) & "   " & cMtrx.Value(3, 3))
        Debug.Print("")
        Debug.Print("")
    End Sub

    'Returns the number that follows the last "#" in the shape name, 0 if there is none
    Private Function getDrillType(ByVal objTDrillShape As Object) As Integer
        Dim iRetVal As Integer = 0
        Dim strDrillname As String = objTDrillShape.instanceshape.name
        ' A name without "#" gives 0, which ApplyHolesToElement treats as no assembly restriction.
        If strDrillname.Contains("#") Then
            Dim arPos As Integer = strDrillname.LastIndexOf("#")
            ' Val reads only the leading digits after the last "#". Example: "HWDRILL#2a" and
            ' "#HWDRILL#2" give 2, and "#DRILL" gives 0.
            Dim iVall As Integer = Val(strDrillname.Substring(arPos + 1))
            iRetVal = iVall
        Else
        End If
        Return iRetVal
    End Function

    ''' <summary>
    ''' Walks up from the drill shape's parent and returns True when any ancestor's tsid equals
    ''' iIDParent. A failing parent or tsid read ends the walk with the result found so far; e.g. a
    ''' drill in group 12 inside assembly 5 matches 12 or 5.
    ''' </summary>
    Private Function IsShapeInTheSameAssembly(ByVal objTDrillShape As Object, ByVal iIDParent As Integer) As Boolean
        Dim bRetVal As Boolean = False

        Dim Parent As Object
        Try
            Parent = objTDrillShape.parent
            Do
                If iIDParent = Parent.tsid Then
                    bRetVal = True
                    Exit Do
                End If

                Parent = Parent.parent
            Loop While Not Parent Is Nothing

        Catch ex As Exception

        End Try
        Return bRetVal
    End Function
#End Region

End Class
