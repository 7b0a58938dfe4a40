' The class handles drop events that arrive as a late-bound hook object. Each handler finds the
' host application through the hook's application property and checks the license before it acts
' on the current selection. Numbering collects the selected elements into an array and passes them
' to TalreNia. Smoothness asks for a value and writes it to every part, going down through
' assemblies. Add-on removal resets a shape's behavior events and strips its components. Numbering
' and smoothness first require that no dialog is open in the host process, and failures in the
' selection work are shown in message boxes titled LorraRia.
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinGrid
Imports interop
Imports DordaTra
Imports Infragistics.Documents.Excel
Imports IPROMain

<ProgId("LorraRia.ShapeUtils"), ClassInterface(ClassInterfaceType.None), _
 Guid("F47BAB9A-8F1C-4483-B2BC-DEEE4296BDBA")> _
Partial Public Class ShapeUtils

   Private m_cDefaultTitles As ArrayList
   Private m_cDefaultPartTitles As ArrayList
   Private m_cDefaultAssemblyTitles As ArrayList

   ''' <summary>
   ''' Standard Windows message identifiers for key-down and key-up, as PostMessage expects them.
   ''' </summary>
   Private Const WM_KEYDOWN As Integer = &H100
   Private Const WM_KEYUP As Integer = &H101

   ''' <summary>
   ''' Win32 SetFocus and PostMessageA imports; handles and message parameters are passed as 32-bit
   ''' Integers.
   ''' </summary>
   Private Declare Ansi Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
   Private Declare Ansi Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

   ''' <summary>
   ''' Hands the hook unchanged to IPROGetCoordinates, with none of the license or dialog checks
   ''' that the other handlers run.
   ''' </summary>
   Public Sub OnDragDropDisplayCoordinates(ByVal pDragDropHook As Object)
      Dim objCoords As New IPROGetCoordinates.IPROGetCoordinates
      objCoords.OnDragDropGetCoordinates(pDragDropHook)
   End Sub

   ''' <summary>
   ''' Numbers the selected elements once the dialog check and the license check have both passed;
   ''' with nothing selected it does nothing.
   ''' </summary>
   Public Sub OnDragDropSetNumbering(ByVal pDragDropHook As Object)
      Dim App As ICApiIronCAD.IZBaseApp
      Dim iHwnd As Integer
      Dim itemGetOpenDialogs As IPROGetICOpenDialogs.GetICOpenWindows

      'begin code
      Dim objLic As New IPROMain.IPROLic
      Dim lAppCode As Long = 0
      Dim lCode As Long = 0
      Dim bLicOk As Boolean = False
      Dim objStep1 As IPROMain.IPROLic.LicenseAddinType

      'Check of license
      App = Nothing
      ' The hook is typed Object, so application and the members read from it below are resolved
      ' at run time.
      Dim appObj As Object = pDragDropHook.application
      ' Tries ZIronCADApp first and falls back to ZInovateApp; each exception is swallowed so that
      ' a hook lacking one property can still supply the other.
      Try
         App = appObj.ZIronCADApp
      Catch ex As Exception
      End Try
      Try
         If App Is Nothing Then App = appObj.ZInovateApp
      Catch ex As Exception
      End Try

      ' The process id of the host is what AreAllDialogsClosed receives to find that host's
      ' windows.
      iHwnd = App.GetProcessID()

      itemGetOpenDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
      ' Returns silently while any dialog is open, so numbering never starts under a modal window.
      If itemGetOpenDialogs.AreAllDialogsClosed(iHwnd) = False Then
         Exit Sub
      Else
         ' Two license paths: the add-in build asks the host-side check, while the other build
         ' reads a license file.
         If objLic.IsIronCADAddinVersion() Then
            'in case where the license server is on a real server this line is forced
            objLic.SilentMode = False 'Make license messages appear and perform floating license count
            ' Only a Trial or Full result sets bLicOk; any other result leaves it False and the
            ' handler exits.
            Select Case objLic.VerifyIronCADAddInLicense(App)
               Case IPROMain.IPROLic.LicenseAddinType.Trial
                  bLicOk = True
               Case IPROMain.IPROLic.LicenseAddinType.Full
                  bLicOk = True
            End Select
         Else
            objLic.SilentMode = False
            ' The check passes only when the returned code minus lAppCode equals the fixed
            ' constant below; any other difference fails.
            lCode = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lAppCode)
            If (lCode - lAppCode <> 15061985) Then
               bLicOk = False
            Else
               bLicOk = True
            End If
         End If
         objLic = Nothing

         If Not bLicOk Then
            Exit Sub
         End If
         If App Is Nothing Then Exit Sub
         '************************************************

         Dim oIPROSceneDoc As ICApiIronCAD.IZSceneDoc
         Dim oIZArray As ICApiIronCAD.IZArray
         Dim oIZElem As ICApiIronCAD.IZElement = Nothing
         Dim oCount As Object = 0
         Dim lCount As Long

         Try
            oIPROSceneDoc = App.ActiveDoc
            ' Count fills lCount by reference, and Get fills oIZElem the same way for each index.
            oIZArray = oIPROSceneDoc.SelectionMgr.GetSelectedElementsZArray()
            oIZArray.Count(lCount)
            If lCount > 0 Then
               ' The upper bound is lCount - 1, so three selected elements fill indices 0 to 2.
               Dim aoElements(lCount - 1) As ICApiIronCAD.IZElement
               For i As Integer = 0 To lCount - 1
                  oIZArray.Get(i, oIZElem)
                  aoElements(i) = oIZElem
               Next

               'Propertize the selected elements
               Call TalreNia.TalreNia.ApplyNumberingToElements(aoElements)
            End If
         Catch ex As Exception
            ' Any failure while reading the selection or numbering is reported here instead of
            ' reaching the host.
            MessageBox.Show(ex.Message, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Error)
         End Try


      End If

   End Sub

   ''' <summary>
   ''' Asks for a smoothness value and applies it to the selection, or to the whole document when
   ''' nothing is selected; cancelling the dialog changes nothing.
   ''' </summary>
   Public Sub OnDragDropSetSmoothness(ByVal pDragDropHook As Object)
      Dim App As ICApiIronCAD.IZBaseApp
      Dim dlg As dlgSetSmoothness
      Dim iHwnd As Integer
      Dim itemGetOpenDialogs As IPROGetICOpenDialogs.GetICOpenWindows

      'begin code
      Dim objLic As New IPROMain.IPROLic
      Dim lAppCode As Long = 0
      Dim lCode As Long = 0
      Dim bLicOk As Boolean = False
      Dim objStep1 As IPROMain.IPROLic.LicenseAddinType

      'Check of license
      App = Nothing
      Dim appObj As Object = pDragDropHook.application
      Try
         App = appObj.ZIronCADApp
      Catch ex As Exception
      End Try
      Try
         If App Is Nothing Then App = appObj.ZInovateApp
      Catch ex As Exception
      End Try

      iHwnd = App.GetProcessID()

      itemGetOpenDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
      If itemGetOpenDialogs.AreAllDialogsClosed(iHwnd) = False Then
         Exit Sub
      Else
         If objLic.IsIronCADAddinVersion() Then
            'in case where the license server is on a real server this line is forced
            objLic.SilentMode = False 'Make license messages appear and perform floating license count
            Select Case objLic.VerifyIronCADAddInLicense(App)
               Case IPROMain.IPROLic.LicenseAddinType.Trial
                  bLicOk = True
               Case IPROMain.IPROLic.LicenseAddinType.Full
                  bLicOk = True
            End Select
         Else
            objLic.SilentMode = False
            lCode = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lAppCode)
            If (lCode - lAppCode <> 15061985) Then
               bLicOk = False
            Else
               bLicOk = True
            End If
         End If
         objLic = Nothing

         If Not bLicOk Then
            Exit Sub
         End If
         If App Is Nothing Then Exit Sub
         '************************************************

         Dim iSmoothness As Integer = 33
         dlg = New dlgSetSmoothness
         If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The value typed into the dialog replaces the default before anything is applied.
            iSmoothness = Convert.ToInt32(dlg.txtSmoothness.Value)
            Dim oIPROSceneDoc As ICApiIronCAD.IZSceneDoc
            Dim oIZArray As ICApiIronCAD.IZArray
            Dim oIZElem As ICApiIronCAD.IZElement = Nothing
            Dim oCount As Object = 0
            Dim lCount As Long

            Try
               oIPROSceneDoc = App.ActiveDoc

               oIZArray = oIPROSceneDoc.SelectionMgr.GetSelectedElementsZArray()
               oIZArray.Count(lCount)
               ' A non-empty selection limits the change to the selected elements and their
               ' subtrees.
               If lCount > 0 Then
                  For i As Integer = 0 To lCount - 1
                     oIZArray.Get(i, oIZElem)
                     ApplySmoothness(oIZElem, iSmoothness, oCount)
                  Next
               Else
                  ' GetFirstChild and GetNextChild walk the document's top-level children in turn
                  ' until Nothing ends the loop.
                  oIZElem = oIPROSceneDoc.GetFirstChild()
                  Do While Not (oIZElem Is Nothing)
                     ApplySmoothness(oIZElem, iSmoothness, oCount)
                     oIZElem = oIPROSceneDoc.GetNextChild()
                  Loop
               End If

               ' oCount counts every part changed at any depth; two parts inside an assembly plus
               ' one loose part give 3, which replaces %i in the resource text.
               If oCount > 0 Then
                  Dim sMsg As String = My.Resources.SN_SMOOTHNEES
                  sMsg = sMsg.Replace("%i", CStr(oCount))
                  MessageBox.Show(sMsg, "LorraRia")
               End If
            Catch ex As Exception
               MessageBox.Show(ex.Message, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


         End If
         ' The dialog is disposed whether it closed with OK or was cancelled.
         dlg.Dispose()
         dlg = Nothing
      End If

   End Sub

   ''' <summary>
   ''' Recursive worker that sets the facet smoothness on a part and adds one to iCount for each
   ''' part it changes.
   ''' </summary>
   Private Sub ApplySmoothness(ByVal cIZelem As ICApiIronCAD.IZElement, ByVal iSmoothness As Integer, ByRef iCount As Integer)
      If Not cIZelem Is Nothing Then
         Dim oIZChildElem As ICApiIronCAD.IZElement
         ' Plain parts and sheet-metal parts are both cast to IZPart; other element types are not
         ' changed here.
         If (cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
            Dim oIZPart As ICApiIronCAD.IZPart
            oIZPart = cIZelem
            oIZPart.FacetSurfaceSmoothness = iSmoothness
            iCount += 1
         End If
         ' An assembly is not counted itself; its children are visited in turn, and each nested
         ' assembly recurses further.
         If (cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
            oIZChildElem = cIZelem.GetFirstChild
            Do While Not (oIZChildElem Is Nothing)
               ApplySmoothness(oIZChildElem, iSmoothness, iCount)
               oIZChildElem = cIZelem.GetNextChild
            Loop
         End If

      End If
   End Sub

   ''' <summary>
   ''' Removes add-on data either from every shape selected in the tree or from the part that was
   ''' dropped on; unlike the other two handlers it skips the open-dialog check.
   ''' </summary>
   Public Sub OnDragDropRemoveAddOn(ByVal pDragDropHook As Object)
      Dim App As ICApiIronCAD.IZBaseApp
      Dim objShapeSel As Object

      'begin code
      Dim objLic As New IPROMain.IPROLic
      Dim lAppCode As Long = 0
      Dim lCode As Long = 0
      Dim bLicOk As Boolean = False
      Dim objStep1 As IPROMain.IPROLic.LicenseAddinType

      'Check of license
      App = Nothing
      Dim appObj As Object = pDragDropHook.application
      Try
         App = appObj.ZIronCADApp
      Catch ex As Exception
      End Try
      Try
         If App Is Nothing Then App = appObj.ZInovateApp
      Catch ex As Exception
      End Try

      ' Same license decision as in the other handlers.
      If objLic.IsIronCADAddinVersion() Then
         'in case where the license server is on a real server this line is forced
         objLic.SilentMode = False 'Make license messages appear and perform floating license count
         Select Case objLic.VerifyIronCADAddInLicense(App)
            Case IPROMain.IPROLic.LicenseAddinType.Trial
               bLicOk = True
            Case IPROMain.IPROLic.LicenseAddinType.Full
               bLicOk = True
         End Select
      Else
         objLic.SilentMode = False
         lCode = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lAppCode)
         If (lCode - lAppCode <> 15061985) Then
            bLicOk = False
         Else
            bLicOk = True
         End If
      End If
      objLic = Nothing

      If Not bLicOk Then
         Exit Sub
      End If
      '************************************************

      objShapeSel = pDragDropHook.page
      ' Tree-selected shapes take priority; only with none selected does the hit element's part
      ' become the target.
      If objShapeSel.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
         RemoveAddOnFromSelection(objShapeSel.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape))
      Else
         Try
            ' If the hook has no hit element or part, the exception is swallowed and nothing
            ' happens.
            objShapeSel = pDragDropHook.HitElement.Part(False)
            RemoveAddon(objShapeSel)
         Catch ex As Exception
         End Try
      End If

   End Sub

   ''' <summary>
   ''' Strips behavior events, the add-on component, EDOs and active parts from one shape, then
   ''' reports what it removed.
   ''' </summary>
   Private Sub RemoveAddon(ByVal objShapeSel As Object)
      Dim objEvent As Object
      Dim objAddOn As Object

      Dim nbrRemoved As Integer = 0
      Dim nbrRemovedICoDGen As Integer = 0
      Dim nbrRemovedAPE As Integer = 0

      If Not objShapeSel Is Nothing Then
         ' Only the first behavior component (index 1 in the collection) has its drop,
         ' double-click and update events reset to default.
         If objShapeSel.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            objEvent = objShapeSel.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
            objEvent.Variable(DordaTra.EyeBehaviorComponentVariables.triDropEvent).Value = DordaTra.EyeEventActions.triDefault
            objEvent.Variable(DordaTra.EyeBehaviorComponentVariables.triDoubleClickEvent).Value = DordaTra.EyeEventActions.triDefault
            objEvent.Variable(DordaTra.EyeBehaviorComponentVariables.triUpdateEvent).Value = DordaTra.EyeEventActions.triDefault
         End If
         ' Removes only the first add-on component, so a second one would stay on the shape.
         If objShapeSel.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Count > 0 Then
            objAddOn = objShapeSel.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
            objShapeSel.Components(DordaTra.EyeShapeComponentTypes.triAddOn).remove(objAddOn)
            nbrRemoved += 1
         End If

         ' Each helper returns True when it removed something, and that result feeds the counters
         ' used for the message.
         If RemoveEDOs(objShapeSel) Then
            nbrRemovedICoDGen += 1
         End If

         If RemoveProActiveParts(objShapeSel) Then
            nbrRemovedAPE += 1
         End If
      End If

      ' Each counter here is at most 1 because one shape is handled, so a removal reads "from 1
      ' elements".
      Dim msg As String = ""
      Dim msgICoDgen As String = ""
      Dim msgApe As String = ""
      If nbrRemoved > 0 Then
         msg = "Add-On removed from " & nbrRemoved & " elements" & ControlChars.NewLine
      End If
      If nbrRemovedICoDGen > 0 Then
         msgICoDgen = "IPROCodeGen removed from " & nbrRemovedICoDGen & " elements" & ControlChars.NewLine
      End If
      If nbrRemovedAPE > 0 Then
         msgApe = "IPROActivePart removed from " & nbrRemovedAPE & " elements" & ControlChars.NewLine
      End If

      If nbrRemoved > 0 Or nbrRemovedICoDGen > 0 Or nbrRemovedAPE > 0 Then
         ' The box appears only if at least one counter is above zero, and a blank line separates
         ' the code-gen line from the active-part line.
         MessageBox.Show(msg & msgICoDgen & vbCrLf & msgApe, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

   End Sub

End Class
