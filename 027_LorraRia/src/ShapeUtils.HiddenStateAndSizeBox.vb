' Runs three drag-and-drop hook actions against the CAD host: hiding or isolating elements,
' resetting part size boxes, and starting a place-along-wire command. Each public handler first
' gets the host application object from the hook, trying ZIronCADApp and then ZInovateApp. It then
' runs the same license check and returns quietly when that fails. Hiding and isolating work
' through the active document's selection manager, and private helpers walk up the assembly tree
' to change selection and visibility. Size-box reset recurses down into assemblies and counts its
' successes through a ByRef counter. The hide and reset handlers report any nonzero count by
' putting it in place of "%i" in a resource string.
Imports System.Runtime.InteropServices

Imports System.Math

Imports IPROGetICOpenDialogs
Imports INIUtilities

Imports interop.ICApiIronCAD
Imports ConstantModule

Imports ParamModule

Imports ComponentUtils

Imports DordaTra
Imports IPROMain

Partial Public Class ShapeUtils


    ''' <summary>
    ''' Chooses a mode from the selection and the right button: a selection without the right button
    ''' hides it together with its internally linked elements; a selection with the right button
    ''' isolates it; with no selection, the hit element and its links are hidden, or with no hit and
    ''' the right button everything is unhidden.
    ''' </summary>
    Public Sub OnDragDropSetHiddenState(ByVal pDragDropHook As Object)
        Dim bIsLicensed As Boolean = False
        Dim lic As New IPROMain.IPROLic
        Dim zIronCADApp As IZBaseApp
        Dim lLicType As Long = 0
        Dim lLicSK As Long = 0

        bIsLicensed = False

        Dim oApplication As Object = pDragDropHook.application
        zIronCADApp = Nothing

        ' Each late-bound property is tried in its own Try because the host object may not expose
        ' it; if both fail, zIronCADApp stays Nothing.
        Try
            zIronCADApp = oApplication.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If zIronCADApp Is Nothing Then zIronCADApp = oApplication.ZInovateApp
        Catch ex As Exception
        End Try


        ' In the add-in build, only a Full result sets the flag. Otherwise the .lic file in the
        ' application folder is read, and the license counts only when the returned value minus
        ' lLicSK equals the fixed constant.
        If lic.IsIronCADAddinVersion() Then
            ' Verify License
            lic.SilentMode = False
            Select Case lic.VerifyIronCADAddInLicense(zIronCADApp)

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True
            End Select
        Else
            lic.SilentMode = False
            lLicType = lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicSK)
            If lLicType - lLicSK <> 15061985 Then
                bIsLicensed = False
            Else
                bIsLicensed = True
            End If
        End If

        lic = Nothing

        ' An unlicensed call leaves the document untouched and shows no message from this method.
        If Not bIsLicensed Then
            Exit Sub
        End If

        Dim bItemSelected As Boolean
        Dim cIZElem As IZElement

        Dim cIZarray As IZArray
        Dim cIZsceneDoc As IZSceneDoc
        Dim nCount As Long

        Dim vChildrens As Object

        Dim i As Integer

        Dim cIZSceneElement As IZSceneElement
        Dim pIZElement As IZElement
        Dim pIZPart As IZPart
        Dim pIZAssembly As IZAssembly
        Dim lCount As Integer
        Dim nElevated As Object

        Try
            bItemSelected = pDragDropHook.RightButtonDown
            cIZsceneDoc = zIronCADApp.ActiveDoc

            cIZElem = Nothing

            nElevated = 0

            ' Are selected elements?
            cIZarray = cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray
            ' Count writes the number of selected elements into nCount through its argument.
            cIZarray.Count(nCount)

            If nCount > 0 Then
                If Not bItemSelected Then
                    ' Er, check if has been selected parent element
                    For i = 0 To nCount - 1
                        cIZarray.Get(i, cIZElem)

                        ' Counts each selected element once, plus each linked element whose Id
                        ' differs from it. For example, a linked list of {itself, A, B} adds 1 + 2
                        ' = 3.
                        nElevated = nElevated + 1

                        cIZSceneElement = cIZElem
                        vChildrens = cIZSceneElement.GetInternallyLinkedElements

                        For lCount = 0 To vChildrens.length - 1
                            pIZElement = vChildrens(lCount)
                            ' The linked elements join the selection so that the single
                            ' HideSelectedElements call after the loop hides them together with
                            ' the originals.
                            cIZsceneDoc.SelectionMgr.AddElementToSelection(pIZElement, True)

                            If cIZElem.Id <> pIZElement.Id Then
                                nElevated = nElevated + 1
                            End If
                        Next

                    Next

                    cIZsceneDoc.SelectionMgr.HideSelectedElements()
                Else
                    ' Detect root elements
                    cIZsceneDoc.SelectionMgr.UnhideAllElements()
                    cIZsceneDoc.SelectionMgr.RemoveAllFromSelection()
                    cIZsceneDoc.SelectionMgr.SelectAllTopLevelElements()

                    ' This loop reads cIZarray, which was obtained before the selection was
                    ' cleared, so it walks the user's original choice.
                    For i = 0 To nCount - 1
                        cIZarray.Get(i, cIZElem)
                        ' Example: top-level assembly A holds P1 and P2, and P1 was chosen. P1 is
                        ' deselected, then the climb deselects A and selects P2, so only P2 is
                        ' hidden.
                        cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElem)

                        ' Start check under child by child
                        ManageSelectionElements(cIZElem, cIZsceneDoc)
                    Next

                    cIZsceneDoc.SelectionMgr.HideSelectedElements()

                    ' Unhide Selected
                    cIZsceneDoc.SelectionMgr.RemoveAllFromSelection()

                    ' Reselects the originals and makes each one and its ancestor assemblies
                    ' visible again. An element that is neither an assembly nor a part fails its
                    ' cast, which is swallowed, and the loop moves on.
                    For i = 0 To nCount - 1
                        cIZarray.Get(i, cIZElem)
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)

                        ' Ready to unhide parent!
                        Try
                            If cIZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                                pIZAssembly = cIZElem
                                ' Unhide the part
                                pIZAssembly.IsHidden = False

                                ' Restore Partent Selection
                                SetParentVisibility(cIZElem, False)
                            Else
                                pIZPart = cIZElem
                                pIZPart.IsHidden = False

                                ' Restore Partent Selection
                                SetParentVisibility(cIZElem, False)
                            End If

                        Catch ex As Exception
                        End Try
                    Next

                End If
            Else
                ' User Drag&Drop
                If pDragDropHook.HitElement Is Nothing Then
                    ' With nothing selected and no hit element, a left-button drop does nothing.
                    If bItemSelected Then
                        cIZsceneDoc.SelectionMgr.UnhideAllElements()
                    End If
                Else
                    ' The hit shape's Part(True).tsid is used as the element Id for the lookup in
                    ' the scene document.
                    Dim lID As Long = pDragDropHook.HitElement.Part(True).tsid
                    cIZElem = CType(cIZsceneDoc, IZSceneDocUtility).GetElementById(lID)
                    cIZsceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)

                    nElevated = nElevated + 1

                    cIZSceneElement = cIZElem
                    vChildrens = cIZSceneElement.GetInternallyLinkedElements

                    For lCount = 0 To vChildrens.length - 1
                        pIZElement = vChildrens(lCount)
                        cIZsceneDoc.SelectionMgr.AddElementToSelection(pIZElement, True)

                        If pIZElement.Id <> cIZElem.Id Then
                            nElevated = nElevated + 1
                        End If
                    Next

                    cIZsceneDoc.SelectionMgr.HideSelectedElements()
                End If


            End If


            ' Isolate mode never increments nElevated, so it shows no message. The same holds for
            ' the unhide-all case.
            If nElevated > 0 Then
                Dim msg As String = My.Resources.SN_HIDESTATUS
                ' Replace receives a number, which is converted to text implicitly.
                msg = msg.Replace("%i", nElevated)
                MessageBox.Show(msg, "LorraRia")
            End If

            ' Any exception in the main block ends the handler silently, so no message is shown.
            Exit Sub
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Wraps the ancestor climb in its own Try so that a failure for one element does not stop the
    ''' caller's loop over the others.
    ''' </summary>
    Private Sub ManageSelectionElements(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            ' Start check for root element
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)

            ' Menage childrens elements
            Dim cCIZSceneElement As IZSceneElement = cIZElem

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursive climb that stops at a missing parent or at a parent that is not an assembly. At
    ''' each assembly level it deselects that assembly and selects all of its children except the
    ''' one on the path. It then repeats one level up, with the assembly as the new path element.
    ''' </summary>
    Private Sub SetParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            Dim cIZElemAssieme As IZElement
            Dim cIZElemChild As IZElement

            cIZElemAssieme = cIZElem.GetParent

            If cIZElemAssieme Is Nothing Then
                ' No blocco
            Else
                If cIZElemAssieme.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
                    ' No blocco
                    Exit Sub
                End If

                ' Deseleziono il cad padre
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElemAssieme)

                ' Riseleziono gli altri cad esclunedo quello già in stato selezione perchè
                ' eseguito dall'utente
                cIZElemChild = cIZElemAssieme.GetFirstChild
                ' The loop relies on the parent keeping its place between GetFirstChild and
                ' GetNextChild. The recursive call comes only after the loop has finished.
                Do While Not cIZElemChild Is Nothing
                    If cIZElemChild.Id <> cIZElem.Id Then cIZsceneDoc.SelectionMgr.AddElementToSelection(cIZElemChild, True)

                    cIZElemChild = cIZElemAssieme.GetNextChild
                Loop

                ' Check if it is at parent level
                SetParentSelectionStatus(cIZElemAssieme, cIZsceneDoc)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same upward climb as SetParentSelectionStatus, but it only deselects each ancestor assembly
    ''' and never selects siblings.
    ''' </summary>
    Private Sub FixParentSelectionStatus(ByVal cIZElem As IZElement, ByVal cIZsceneDoc As IZSceneDoc)
        Try
            Dim cIZElemAssieme As IZElement

            cIZElemAssieme = cIZElem.GetParent

            If cIZElemAssieme Is Nothing Then
                ' No blocco
            Else
                If cIZElemAssieme.Type <> eZElementType.Z_ELEMENT_ASSEMBLY Then
                    ' No blocco
                    Exit Sub
                End If

                ' Deseleziono il cad padre
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cIZElemAssieme)

                ' Check if it is at parent level
                FixParentSelectionStatus(cIZElemAssieme, cIZsceneDoc)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks upward and sets IsHidden to bStatus on each parent, treating the parent as an
    ''' assembly. It keeps going while the current element is an assembly, part or sheet-metal part.
    ''' </summary>
    Private Sub SetParentVisibility(ByVal cIZElem As IZElement, ByVal bStatus As Boolean)

        Dim elem As IZElement

        Try
            elem = cIZElem

            Do
                Try
                    ' The type is checked on the current element, so a parent's type is only
                    ' tested on the next pass, after its IsHidden has already been set.
                    If elem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or elem.Type = eZElementType.Z_ELEMENT_PART Or elem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then


                        elem = elem.GetParent

                        If Not elem Is Nothing Then
                            Dim pIZAssieme As IZAssembly = elem
                            pIZAssieme.IsHidden = bStatus
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Catch ex1 As Exception
                    ' A failed cast or property set ends the climb without raising anything.
                    Exit Do
                End Try

            Loop While Not elem Is Nothing

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Resets size boxes on the selected elements. Without a selection it uses the hit element, and
    ''' without that it uses every top-level element of the document. It uses the same license gate
    ''' and also returns when no host application was found.
    ''' </summary>
    Public Sub OnDragDropResetSizeBox(ByVal pDragDropHook As Object)
        Dim bIsLicensed As Boolean = False
        Dim lic As New IPROMain.IPROLic
        Dim zIronCADApp As IZBaseApp
        Dim lLicType As Long = 0
        Dim lLicSK As Long = 0

        bIsLicensed = False

        Dim oApplication As Object = pDragDropHook.application
        zIronCADApp = Nothing

        Try
            zIronCADApp = oApplication.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If zIronCADApp Is Nothing Then zIronCADApp = oApplication.ZInovateApp
        Catch ex As Exception
        End Try

        If lic.IsIronCADAddinVersion() Then
            ' Verify License
            lic.SilentMode = False
            Select Case lic.VerifyIronCADAddInLicense(zIronCADApp)

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True
            End Select
        Else
            lic.SilentMode = False
            lLicType = lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicSK)
            If lLicType - lLicSK <> 15061985 Then
                bIsLicensed = False
            Else
                bIsLicensed = True
            End If
        End If


        lic = Nothing

        If Not bIsLicensed Then
            Exit Sub
        End If

        If zIronCADApp Is Nothing Then
            Exit Sub
        End If

        Dim cIZElem As IZElement

        Dim cIZarray As IZArray
        Dim cIZsceneDoc As IZSceneDoc
        Dim nCount As Long
        Dim i As Integer
        Dim pIZElement As IZElement
        Dim lElaborated As Long = 0

        Dim pCad As IZSceneDocUtility
        Dim lId As Long
        Dim strMsg As String

        ' Unlike the hide handler, this body has no Try, so exceptions from here on reach the
        ' hook's caller.
        cIZsceneDoc = zIronCADApp.ActiveDoc

        cIZElem = Nothing

        ' Are selected elements?
        cIZarray = cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray
        cIZarray.Count(nCount)

        lElaborated = 0
        If nCount > 0 Then
            For i = 0 To nCount - 1
                cIZarray.Get(i, cIZElem)
                ResetSizebox(cIZElem, lElaborated)
            Next
        Else
            ' User Drag&Drop
            If pDragDropHook.HitElement Is Nothing Then
                ' Walks every top-level child of the document, and ResetSizebox descends into any
                ' assemblies among them.
                pIZElement = cIZsceneDoc.GetFirstChild()
                Do While Not pIZElement Is Nothing
                    ResetSizebox(pIZElement, lElaborated)

                    pIZElement = cIZsceneDoc.GetNextChild()
                Loop
            Else
                ' Uses the same Part(True).tsid-to-Id lookup as the hide handler.
                lId = pDragDropHook.HitElement.Part(True).tsid
                pCad = cIZsceneDoc
                pIZElement = pCad.GetElementById(lId)
                ResetSizebox(pIZElement, lElaborated)
            End If


        End If

        ' Counts only successful resets. For example, an assembly with two parts and a nested
        ' assembly holding one facet part gives 3.
        If lElaborated > 0 Then
            strMsg = My.Resources.SN_RESETSBOX
            strMsg = strMsg.Replace("%i", lElaborated)

            MessageBox.Show(strMsg, "LorraRia")
        End If

    End Sub

    ''' <summary>
    ''' Parts and facet parts are treated as size boxes and reset. Assemblies are searched
    ''' recursively, and every other type, including sheet-metal parts, is ignored.
    ''' </summary>
    Private Sub ResetSizebox(ByVal cIZelem As IZElement, ByRef lElaborated As Long)
        Try
            Dim elem As IZElement
            Dim pIZSizeBox As IZSizeBox

            If Not cIZelem Is Nothing Then
                If cIZelem.Type = eZElementType.Z_ELEMENT_PART Or cIZelem.Type = eZElementType.Z_ELEMENT_FACET_PART Then
                    Try
                        pIZSizeBox = cIZelem
                        pIZSizeBox.Reset(True)

                        ' The counter is incremented only after Reset returns, so an element whose
                        ' cast or reset throws is skipped without being counted.
                        lElaborated = lElaborated + 1
                    Catch ex1 As Exception
                        ' No sizebox
                    End Try
                ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                    ' Check childrens
                    elem = cIZelem.GetFirstChild

                    Do While Not elem Is Nothing
                        ' The recursive call walks the child's own children, not cIZelem's, and
                        ' adds to the same counter.
                        ResetSizebox(elem, lElaborated)


                        elem = cIZelem.GetNextChild
                    Loop
                End If

            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Starts the place-along-wire command on the current tree selection, but only when no host
    ''' dialog is open and the license check passes.
    ''' </summary>
    Public Sub OnDragDropPlaceElementAlongWire(ByVal pDragDropHook As Object)
        Dim bIsLicensed As Boolean = False
        Dim lic As New IPROMain.IPROLic
        Dim zIronCADApp As IZBaseApp
        Dim lLicType As Long = 0
        Dim lLicSK As Long = 0

        bIsLicensed = False

        Dim oApplication As Object = pDragDropHook.application
        zIronCADApp = Nothing

        Try
            zIronCADApp = oApplication.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If zIronCADApp Is Nothing Then zIronCADApp = oApplication.ZInovateApp
        Catch ex As Exception
        End Try

        ' The open-dialog check runs before the license check, so when a dialog is open the
        ' handler returns without verifying anything.
        Dim nIdProcess As Integer = zIronCADApp.GetProcessID()
        Dim eyeDlgWindow As IPROGetICOpenDialogs.GetICOpenWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        If eyeDlgWindow.AreAllDialogsClosed(nIdProcess) = False Then Exit Sub

        If lic.IsIronCADAddinVersion() Then
            ' Verify License
            lic.SilentMode = False
            Select Case lic.VerifyIronCADAddInLicense(zIronCADApp)

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True

                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bIsLicensed = True
            End Select
        Else
            lic.SilentMode = False
            lLicType = lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lLicSK)
            If lLicType - lLicSK <> 15061985 Then
                bIsLicensed = False
            Else
                bIsLicensed = True
            End If
        End If

        lic = Nothing

        If Not bIsLicensed Then
            Exit Sub
        End If

        If bIsLicensed = True Then

            Dim bItemSelected As Boolean
            ' Requires more than one tree-shape item in the page selection. Otherwise the warning
            ' below is shown.
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Count > 1 Then
                bItemSelected = pDragDropHook.RightButtonDown
                Dim nOutapplication As Object = pDragDropHook.application

                Dim pShapeAlongWire As GARSAVIKPlaceShapeAlongWire = New GARSAVIKPlaceShapeAlongWire
                ' Hands the application and the whole selected-items collection to the command
                ' object, and ignores its Boolean result.
                If pShapeAlongWire.StartShapeAlongWireCmd(nOutapplication, pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)) Then

                End If
            Else
                MessageBox.Show(My.Resources.SN_NOVALIDSELECTION_ALONGWIRE, _
                                       "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


        End If

    End Sub


End Class
