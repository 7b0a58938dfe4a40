' Creates IronCAD configurations from a chosen set of elements, toggles whether parts and
' assemblies are included in the BOM, and opens a dialog for managing suppressed parts. Each
' public drag-drop handler gets the application from the hook object, checks the licence and then
' either opens a dialog or acts on the active scene. Configurations are built by changing the
' suppression state of the scene tree, capturing it with the configuration manager, and then
' putting the original state back. The private helpers share id arrays passed ByRef: they grow
' them with Array.Resize to record which elements were touched, and later steps read those arrays.
Imports IPROGetICOpenDialogs
Imports IPROFasteners
Imports IPROLibrary
Imports IPROMain
Imports TalreNia
Imports IPROSteels
Imports SelreZo

Imports ICApiIronCAD
Imports ICADSWIFTLib

Partial Public Class ShapeUtils

#Region "Configuration creation based on Custom Data"

    ' Configurations based on Custom Data
    ''Part unsuppression
    Private Sub UnSuppressElements(ByVal cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc, ByRef iSelectedList() As Integer)
        ' The scene document is cast to its utility interface so elements can be looked up by id.
        ' Ids equal to 0 are skipped, which lets callers pass arrays whose first slot was never
        ' filled.
        Dim cIZSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = cIZSceneDoc
        Dim i As Integer = 0
        Dim cIZelem As interop.ICApiIronCAD.IZElement

        ' The For end value is read once at the start, so ids appended during the loop (children
        ' and parents) are not visited again by this loop.
        For i = 0 To iSelectedList.Length - 1
            If iSelectedList(i) <> 0 Then
                cIZelem = cIZSceneDocUtil.GetElementById(iSelectedList(i))
                If Not (cIZelem Is Nothing) Then
                    cIZelem.SetSuppressState(False)
                    ' For an assembly, each direct child is unsuppressed and its id appended;
                    ' nested assemblies are passed to UnsuppressChildren. Example: list {5}, where
                    ' 5 is an assembly with children 6 and 7, becomes {5, 6, 7}.
                    If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZelemChild As interop.ICApiIronCAD.IZElement
                        cIZelemChild = cIZelem.GetFirstChild()
                        While Not (cIZelemChild Is Nothing)
                            cIZelemChild.SetSuppressState(False)
                            ' Growing the ByRef array changes the caller's array, so later checks
                            ' in UnsuppressParent treat these children as kept and do not suppress
                            ' them.
                            System.Array.Resize(iSelectedList, iSelectedList.Length + 1)
                            iSelectedList(iSelectedList.Length - 1) = cIZelemChild.Id
                            If cIZelemChild.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                UnsuppressChildren(cIZelemChild, iSelectedList)
                            End If
                            cIZelemChild = cIZelem.GetNextChild()
                        End While
                    End If
                    ' Climbing to the parent hides the selected element's siblings. Any exception
                    ' from GetParent is swallowed, which simply ends the climb.
                    Try
                        Dim cIZelemParent As interop.ICApiIronCAD.IZElement
                        cIZelemParent = cIZelem.GetParent()
                        If Not (cIZelemParent Is Nothing) Then
                            UnsuppressParent(cIZelemParent, iSelectedList)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only records the ids of every descendant in iSelectedList, recursing into nested assemblies;
    ''' it does not change their suppression state itself.
    ''' </summary>
    Private Sub UnsuppressChildren(ByVal cIZelmParent As interop.ICApiIronCAD.IZElement, ByRef iSelectedList() As Integer)
        Dim cIZelemChild As interop.ICApiIronCAD.IZElement
        cIZelemChild = cIZelmParent.GetFirstChild()
        While Not (cIZelemChild Is Nothing)

            System.Array.Resize(iSelectedList, iSelectedList.Length + 1)
            iSelectedList(iSelectedList.Length - 1) = cIZelemChild.Id
            If cIZelemChild.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                UnsuppressChildren(cIZelemChild, iSelectedList)
            End If
            cIZelemChild = cIZelmParent.GetNextChild()
        End While
    End Sub
    ''' <summary>
    ''' Walks up the tree. At each assembly level, children whose id is not in iSelectedList are
    ''' suppressed, the assembly itself is unsuppressed and its id appended, and then the next
    ''' parent is handled. The walk stops at the first parent that is not an assembly.
    ''' </summary>
    Private Sub UnsuppressParent(ByVal cIZelmParent As interop.ICApiIronCAD.IZElement, ByRef iSelectedList() As Integer)
        If cIZelmParent.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Exit Sub
        End If
        Dim cIZelem As interop.ICApiIronCAD.IZElement
        cIZelem = cIZelmParent.GetFirstChild()
        While Not (cIZelem Is Nothing)
            ' Array.IndexOf returning -1 means this child was neither selected nor reached
            ' earlier, so it is suppressed. Siblings visited after an id is appended are checked
            ' against the grown list.
            Dim iPos As Integer = Array.IndexOf(iSelectedList, cIZelem.Id)
            If (iPos < 0) Then
                cIZelem.SetSuppressState(True)
            End If
            cIZelem = cIZelmParent.GetNextChild
        End While
        ' The parent is recorded only after its children are checked, so its own id plays no part
        ' in the sibling test at this level.
        cIZelmParent.SetSuppressState(False)
        System.Array.Resize(iSelectedList, iSelectedList.Length + 1)
        iSelectedList(iSelectedList.Length - 1) = cIZelmParent.Id
        Try
            Dim cIZelemParent As interop.ICApiIronCAD.IZElement
            cIZelemParent = cIZelmParent.GetParent()
            If Not (cIZelemParent Is Nothing) Then
                UnsuppressParent(cIZelemParent, iSelectedList)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a configuration named after the first selected element; if an element is passed, it
    ''' replaces the current selection first. Everything not selected is hidden, hidden elements are
    ''' turned into suppressed ones, the configuration is captured, and then suppression and
    ''' visibility are restored.
    ''' </summary>
    Private Sub SuppressUsingHideFunctionality(ByVal cIZsceneDoc As interop.ICApiIronCAD.IZSceneDoc, ByVal cIZElement As interop.ICApiIronCAD.IZElement)
        Dim myElementSup As interop.ICApiIronCAD.IZElement = Nothing
        Dim eArray As interop.ICApiIronCAD.IZArray
        Dim cSelMgr As interop.ICApiIronCAD.IZSelectionMgr = cIZsceneDoc.SelectionMgr
        Dim cnt As Integer = 0
        Dim i As Integer
        ' When cIZElement is Nothing, the user's current selection is used as it stands.
        If Not (cIZElement Is Nothing) Then
            cSelMgr.RemoveAllFromSelection()
            cSelMgr.AddElementToSelection(cIZElement, True)
        End If

        Dim iNumberInFilter As Integer = 0
        ' eArray is read before the selection changes below, so it keeps the original selected
        ' elements for both later loops.
        eArray = cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray()
        eArray.Count(iNumberInFilter)
        If iNumberInFilter > 0 Then
            eArray.Get(0, myElementSup)
            ' The configuration name comes from the first selected element only, even when several
            ' are selected.
            Dim strConfName As String = myElementSup.Name

            ' Every element is unhidden and all top-level elements are selected, so the hide step
            ' below hides everything except the elements taken out of the selection.
            cIZsceneDoc.SelectionMgr.UnhideAllElements()
            cIZsceneDoc.SelectionMgr.RemoveAllFromSelection()
            cIZsceneDoc.SelectionMgr.SelectAllTopLevelElements()
            For i = 0 To iNumberInFilter - 1
                eArray.Get(i, myElementSup)

                ' Each originally selected element is removed from the selection so it stays
                ' visible; ManageSelectionElements is then called for it with the scene.
                cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(myElementSup)

                ManageSelectionElements(myElementSup, cIZsceneDoc)
            Next

            ' Hides whatever is still selected, meaning every top-level element that was not in
            ' the original selection.
            cIZsceneDoc.SelectionMgr.HideSelectedElements()

            cIZsceneDoc.SelectionMgr.RemoveAllFromSelection()
            ' The original elements are selected again and their IsHidden flag set to False, cast
            ' by type. Errors from the cast or the property are swallowed for each element.
            For i = 0 To iNumberInFilter - 1
                eArray.Get(i, myElementSup)
                cIZsceneDoc.SelectionMgr.AddElementToSelection(myElementSup, True)
                Try
                    If myElementSup.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim myAssembly As interop.ICApiIronCAD.IZAssembly = myElementSup
                        myAssembly.IsHidden = False
                    Else
                        Dim myPart As interop.ICApiIronCAD.IZPart = myElementSup
                        myPart.IsHidden = False
                    End If
                Catch ex As Exception

                End Try
            Next

            ' iSuppList starts with one slot holding 0. SetShapesSuppression appends the ids it
            ' suppresses, and restoreSuppressedStatus skips the 0 entry.
            Dim iSuppList(0) As Integer
            SetShapesSuppression(cIZsceneDoc, iSuppList)
            ' Create the configuration
            Dim cIZconfMgr As interop.ICApiIronCAD.IZConfigurationMgr
            cIZconfMgr = cIZsceneDoc.ConfigurationMgr
            Try
                Dim cIZconf As interop.ICApiIronCAD.IZConfiguration = Nothing
                Try
                    ' GetConfigurationByName may throw or return Nothing when the name is missing;
                    ' both cases leave cIZconf as Nothing and lead to creation under the plain
                    ' name.
                    cIZconf = cIZconfMgr.GetConfigurationByName(strConfName)
                Catch ex As Exception
                End Try

                If cIZconf Is Nothing Then
                    cIZconf = cIZconfMgr.CreateConfiguration(strConfName, True, False, True)
                Else
                    ' alternative name
                    For iExt As Integer = 1 To 9
                        ' If the name is taken, suffixes _1 to _9 are tried in order and the first
                        ' free one is used. Example: with "Base" and "Base_1" present, "Base_2" is
                        ' created. If all nine exist, no configuration is created.
                        Try
                            cIZconf = Nothing
                            cIZconf = cIZconfMgr.GetConfigurationByName(strConfName & "_" & iExt)
                        Catch ex As Exception
                        End Try

                        If cIZconf Is Nothing Then
                            cIZconf = cIZconfMgr.CreateConfiguration(strConfName & "_" & iExt, True, False, True)
                            Exit For
                        End If

                    Next

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "LorraRia")
            End Try

            ' Unsuppresses exactly the elements that SetShapesSuppression suppressed, so elements
            ' already suppressed before this call stay suppressed.
            restoreSuppressedStatus(cIZsceneDoc, iSuppList)

            ' The hiding was only needed to pick which elements to suppress, so all elements are
            ' shown again once the configuration exists.
            cSelMgr.UnhideAllElements()
            cIZsceneDoc.Redraw()
        End If
    End Sub
    ''' <summary>
    ''' Visits every top-level child of the scene and suppresses the hidden ones, adding their ids
    ''' to the ByRef list.
    ''' </summary>
    Private Sub SetShapesSuppression(ByVal cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc, ByRef iSuppressedList() As Integer)
        Dim cIZelem As interop.ICApiIronCAD.IZElement
        cIZelem = cIZSceneDoc.GetFirstChild
        While Not (cIZelem Is Nothing)
            traverseAssemblyAndSetSuppression(cIZelem, iSuppressedList)
            cIZelem = cIZSceneDoc.GetNextChild
        End While
    End Sub
    ''' <summary>
    ''' A hidden element is suppressed and recorded unless it is already suppressed. A visible
    ''' assembly is searched recursively, while the children of a hidden assembly are not visited
    ''' because suppressing the assembly covers them.
    ''' </summary>
    Private Sub traverseAssemblyAndSetSuppression(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByRef iSuppressedList() As Integer)
        If Not cIZelem Is Nothing Then
            Dim bHide As Boolean = False
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cIZassy As interop.ICApiIronCAD.IZAssembly = cIZelem
                bHide = cIZassy.IsHidden
            Else
                Dim cIZpart As interop.ICApiIronCAD.IZPart = cIZelem
                bHide = cIZpart.IsHidden
            End If
            ' Skipping elements that are already suppressed keeps them out of the list, so the
            ' later restore does not unsuppress them.
            If bHide Then
                If Not cIZelem.GetStateStatus(interop.ICApiIronCAD.eZElementState.Z_SUPPRESSED) Then
                    cIZelem.SetSuppressState(True)
                    System.Array.Resize(iSuppressedList, iSuppressedList.Length + 1)
                    iSuppressedList(iSuppressedList.Length - 1) = cIZelem.Id
                End If
            Else
                ' Visible parts are left as they are; only visible assemblies need a deeper search
                ' for hidden children.
                If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then

                    Dim cIZelemChild As interop.ICApiIronCAD.IZElement
                    cIZelemChild = cIZelem.GetFirstChild()

                    While Not (cIZelemChild Is Nothing)

                        traverseAssemblyAndSetSuppression(cIZelemChild, iSuppressedList)
                        cIZelemChild = cIZelem.GetNextChild()
                    End While
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the list ByVal because it only reads it. Ids of 0 or less, such as the first slot, are
    ''' skipped, and every other id is looked up and unsuppressed.
    ''' </summary>
    Private Sub restoreSuppressedStatus(ByVal cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc, ByVal iSuppList() As Integer)
        Dim cIZSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = cIZSceneDoc
        Dim i As Integer
        Dim iId As Integer
        For i = 0 To iSuppList.Length - 1
            iId = iSuppList(i)
            If iId > 0 Then
                Dim cElem As interop.ICApiIronCAD.IZElement
                cElem = cIZSceneDocUtil.GetElementById(iId)
                cElem.SetSuppressState(False)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Entry point for the custom-data configuration command. It gets the application from the
    ''' hook, quits if any application dialog is still open, checks the licence, and opens
    ''' dlgConfigUsingCustoms on the active scene.
    ''' </summary>
    Public Sub OnDragDropStartConfigUsingCustomData(ByVal pDragDropHook As Object)
        Dim icAppObj As Object = pDragDropHook.application
        Dim icApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            icApp = icAppObj.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            ' The hook's application object is late-bound; the ZIronCADApp property is tried first
            ' and ZInovateApp used as a fallback, with any failure swallowed so icApp can stay
            ' Nothing.
            If icApp Is Nothing Then icApp = icAppObj.ZInovateApp
        Catch ex As Exception
        End Try
        Dim icadWindows As IPROGetICOpenDialogs.GetICOpenWindows
        Dim mainProcessID As Integer
        mainProcessID = icApp.GetProcessID()
        icadWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' The command does nothing while any dialog of the application process is still open.
        If icadWindows.AreAllDialogsClosed(mainProcessID) = False Then
            Return
        End If
        Dim objLic As New IPROMain.IPROLic
        Dim mResult As Boolean = False
        Dim m_lCode As Long = 0
        Dim lCode As Long = 0
        ' An add-in build accepts either a Full or a Trial licence. Otherwise the licence file in
        ' the application folder must return a code whose difference from the output lCode equals
        ' the fixed constant below.
        If objLic.IsIronCADAddinVersion Then
            objLic.SilentMode = False
            Dim nRetIroncadAddinCode As IPROMain.IPROLic.LicenseAddinType = objLic.VerifyIronCADAddInLicense(icApp)
            Select Case nRetIroncadAddinCode
                Case IPROLic.LicenseAddinType.Full
                    mResult = True
                Case IPROLic.LicenseAddinType.Trial
                    mResult = True
            End Select
        Else
            objLic.SilentMode = False
            m_lCode = objLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lCode)

            If (m_lCode - lCode) <> 15061985 Then
                mResult = False
            Else
                mResult = True
            End If

        End If
        objLic = Nothing

        If Not (mResult = True) Then
            Exit Sub
        End If

        If Not (icApp Is Nothing) Then
            Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            ' Nothing is opened when areThereUnfoldeedParts reports True for the active scene.
            cIZSceneDoc = icApp.ActiveDoc

            ' Only if there is no drawing to open!
            If areThereUnfoldeedParts(cIZSceneDoc) = True Then
                Exit Sub
            End If

            Dim dlgConfig As New dlgConfigUsingCustoms
            ' The hook's window handle is wrapped so the dialog opens owned by that window.
            Dim iHwndIC As Integer = pDragDropHook.hwnd
            Dim hwnd As Win32HWNDWrapper
            hwnd = New Win32HWNDWrapper(iHwndIC)
            dlgConfig.ICSceneDoc = cIZSceneDoc
            dlgConfig.LorraRia = Me
            ' The dialog gets the scene and this instance, and is shown modeless with the owner
            ' window.
            dlgConfig.Show(hwnd)
        End If
    End Sub
    ''' <summary>
    ''' Builds or replaces the configuration strConfName so that only the listed elements, their
    ''' descendants and their ancestor chain stay unsuppressed. Work starts from the default
    ''' configuration so the result does not depend on whichever configuration was active.
    ''' </summary>
    Public Sub CreateConfigUsingCustomData(ByVal cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc, ByVal strConfName As String, ByVal iElementList() As Integer)
        Dim cIZconfMgr As interop.ICApiIronCAD.IZConfigurationMgr

        cIZconfMgr = cIZSceneDoc.ConfigurationMgr
        cIZconfMgr.DefaultConfiguration.Activate(True)

        ' Hide all not graphical elements
        Dim iHidList(0) As Integer
        ' iHidList starts with one 0 slot and is passed ByRef so markShapesVisibility can append
        ' to it; restoreDisplayStatus reads it at the end.
        markShapesVisibility(cIZSceneDoc, iHidList)

        ' Suppress all graphical parts
        SuppressElements(cIZSceneDoc)
        ' Then unsuppress elements in list iElementList (all children and parent logic)
        UnSuppressElements(cIZSceneDoc, iElementList)
        ' Redraws so the scene shows the new suppression state before the configuration is
        ' captured.
        cIZSceneDoc.Redraw()
        ' Create the configuration
        Try
            Dim cIZconf As interop.ICApiIronCAD.IZConfiguration = Nothing
            Try
                cIZconf = cIZconfMgr.GetConfigurationByName(strConfName)
            Catch ex As Exception
            End Try
            If cIZconf Is Nothing Then
                cIZconf = cIZconfMgr.CreateConfiguration(strConfName, True, False, True)
            Else
                ' Unlike SuppressUsingHideFunctionality, an existing configuration with the same
                ' name is removed and created again, so the name always points to the newest
                ' state.
                cIZconfMgr.Remove(cIZconf.Id)
                cIZconf = cIZconfMgr.CreateConfiguration(strConfName, True, False, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "LorraRia")
        End Try

        ' Restore initial hidden stage
        restoreDisplayStatus(cIZSceneDoc, iHidList)
        ' Redraws again after the display state is restored.
        cIZSceneDoc.Redraw()

    End Sub

#End Region

#Region "Set included in BOM"
    ''' <summary>
    ''' Sets IncludedInBOM on parts and assemblies. A left-button drop includes them and a
    ''' right-button drop excludes them. Targets are the current selection, otherwise the element
    ''' under the cursor, otherwise every top-level element, and the count of changed elements is
    ''' reported at the end.
    ''' </summary>
    Public Sub OnDragDropSetIncludeInBOM(ByVal pDragDropHook As Object)
        Dim objLic As New IPROMain.IPROLic
        Dim mResult As Boolean = False
        Dim m_lCode As Long = 0
        Dim lCode As Long = 0

        ' Licensing
        Dim icAppObj As Object = pDragDropHook.application
        Dim icApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            icApp = icAppObj.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If icApp Is Nothing Then icApp = icAppObj.ZInovateApp
        Catch ex As Exception
        End Try
        If objLic.IsIronCADAddinVersion Then
            objLic.SilentMode = False
            Dim nRetIroncadAddinCode As IPROMain.IPROLic.LicenseAddinType = objLic.VerifyIronCADAddInLicense(icApp)
            Select Case nRetIroncadAddinCode
                Case IPROLic.LicenseAddinType.Full
                    mResult = True
                Case IPROLic.LicenseAddinType.Trial
                    mResult = True
            End Select
        Else
            objLic.SilentMode = False
            m_lCode = objLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lCode)

            If (m_lCode - lCode) <> 15061985 Then
                mResult = False
            Else
                mResult = True
            End If

        End If
        objLic = Nothing

        If Not (mResult = True) Then
            Exit Sub
        End If

        If Not (icApp Is Nothing) Then
            Dim cIZelem As interop.ICApiIronCAD.IZElement
            Dim cIZArray As interop.ICApiIronCAD.IZArray
            Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = icApp.ActiveDoc
            ' RightButtonDown True gives bInclude False, so a right-button drop excludes elements
            ' from the BOM.
            Dim btnState As Boolean = pDragDropHook.RightButtonDown
            Dim bInclude As Boolean = Not btnState
            Dim i As Integer
            cIZelem = Nothing
            cIZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray

            Dim lNumElementsSelected As Long
            cIZArray.Count(lNumElementsSelected)

            Dim lElaborated As Long = 0
            ' A non-empty selection takes priority over the element the drop landed on.
            If lNumElementsSelected > 0 Then
                For i = 0 To lNumElementsSelected - 1
                    cIZArray.Get(i, cIZelem)
                    SetIncludeInBOMStatus(cIZelem, bInclude, lElaborated)
                Next
            Else
                ' With no selection and no hit element, the whole scene is processed starting from
                ' each top-level child.
                If pDragDropHook.HitElement Is Nothing Then
                    Dim cIZelemSel As interop.ICApiIronCAD.IZElement

                    cIZelemSel = cIZSceneDoc.GetFirstChild
                    While Not (cIZelemSel Is Nothing)
                        SetIncludeInBOMStatus(cIZelemSel, bInclude, lElaborated)
                        cIZelemSel = cIZSceneDoc.GetNextChild
                    End While
                Else
                    Dim cIZelemSel2 As interop.ICApiIronCAD.IZElement
                    ' The hit element's Part(True) object is late-bound, and its tsid is used as
                    ' the id to find the matching scene element.
                    Dim cIZelemDataItem As Object = pDragDropHook.HitElement.Part(True)
                    Dim lID As Long = cIZelemDataItem.tsid
                    Dim cIZSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = cIZSceneDoc
                    cIZelemSel2 = cIZSceneDocUtil.GetElementById(lID)
                    SetIncludeInBOMStatus(cIZelemSel2, bInclude, lElaborated)
                End If
            End If


            ' The message resource holds a %i placeholder that is replaced with the number of
            ' elements changed.
            Dim myMsg As String = My.Resources.SN_SETINCLUDEDINBOM
            If bInclude = False Then
                myMsg = My.Resources.SN_SETEXCLUDEDINBOM
            End If
            ' lElaborated is a Long, and the implicit conversion to String happens inside Replace.
            myMsg = myMsg.Replace("%i", lElaborated)
            MessageBox.Show(myMsg, "LorraRia")

        End If
    End Sub

    ''' <summary>
    ''' Recursively sets IncludedInBOM and counts each element it changes in the ByRef lElaborated.
    ''' Nothing and element types other than the three part types and assembly are ignored without
    ''' counting.
    ''' </summary>
    Private Sub SetIncludeInBOMStatus(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByVal bState As Boolean, ByRef lElaborated As Long)
        If cIZelem Is Nothing Then Exit Sub

        ' If part
        If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
            ' Part, sheet-metal part and facet part are all cast to IZPart and counted once each.
            Dim myPart As interop.ICApiIronCAD.IZPart = cIZelem
            myPart.IncludedInBOM = bState
            lElaborated += 1
        End If

        ' If assembly
        If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            ' An assembly counts itself and then each of its descendants. Example: an assembly
            ' holding two parts adds 3 to lElaborated.
            Dim myAsm As interop.ICApiIronCAD.IZAssembly = cIZelem
            myAsm.IncludedInBOM = bState
            lElaborated += 1
            Dim cIZelemChild As interop.ICApiIronCAD.IZElement
            cIZelemChild = cIZelem.GetFirstChild()

            ' Children are walked with the assembly's own first/next iteration, and nested
            ' assemblies recurse.
            While Not (cIZelemChild Is Nothing)
                SetIncludeInBOMStatus(cIZelemChild, bState, lElaborated)
                cIZelemChild = cIZelem.GetNextChild()
            End While
        End If
    End Sub

#End Region

#Region "Manage suppressed parts"
    ''' <summary>
    ''' Entry point for managing suppressed parts. It applies the same open-dialog check,
    ''' application lookup and licence test as the other handlers, then opens dlgMgrSuppressed with
    ''' the application.
    ''' </summary>
    Public Sub OnDragDropManageSuppressedParts(ByVal pDragDropHook As Object)

        Dim objLic As New IPROMain.IPROLic
        Dim mResult As Boolean = False
        Dim m_lCode As Long = 0
        Dim lCode As Long = 0

        ' Licensing
        Dim icAppObj As Object = pDragDropHook.application
        Dim icApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            icApp = icAppObj.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If icApp Is Nothing Then icApp = icAppObj.ZInovateApp
        Catch ex As Exception
        End Try
        Dim icadWindows As IPROGetICOpenDialogs.GetICOpenWindows
        Dim mainProcessID As Integer
        mainProcessID = icApp.GetProcessID()
        icadWindows = New IPROGetICOpenDialogs.GetICOpenWindows
        ' As in the configuration command, it returns early while any dialog of the application
        ' process is open.
        If icadWindows.AreAllDialogsClosed(mainProcessID) = False Then
            Return
        End If
        If objLic.IsIronCADAddinVersion Then
            objLic.SilentMode = False
            Dim nRetIroncadAddinCode As IPROMain.IPROLic.LicenseAddinType = objLic.VerifyIronCADAddInLicense(icApp)
            Select Case nRetIroncadAddinCode
                Case IPROLic.LicenseAddinType.Full
                    mResult = True
                Case IPROLic.LicenseAddinType.Trial
                    mResult = True
            End Select
        Else
            objLic.SilentMode = False
            m_lCode = objLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lCode)

            If (m_lCode - lCode) <> 15061985 Then
                mResult = False
            Else
                mResult = True
            End If

        End If
        objLic = Nothing

        If Not (mResult = True) Then
            Exit Sub
        End If
        ' A missing application stops the command here, after the licence test has passed.
        If icApp Is Nothing Then
            Return
        End If

        Dim iHwndIC As Integer = pDragDropHook.hwnd
        Dim hwnd As Win32HWNDWrapper
        hwnd = New Win32HWNDWrapper(iHwndIC)
        ' The dialog gets the application object rather than a scene, and is shown modeless with
        ' the hook's window as owner.
        Dim dlgManage As New dlgMgrSuppressed
        dlgManage.ICApplication = icApp
        dlgManage.Show(hwnd)

    End Sub

#End Region
End Class
