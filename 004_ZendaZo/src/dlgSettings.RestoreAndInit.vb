#Region "Imports directives"
Imports System.IO
#End Region

Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtVersionNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtVersionName As System.Windows.Forms.TextBox


#Region "Form level variables"
#End Region


#Region "Button controls event handlers"

    '''<summary>
    '''Handles the click event of the "Restore settings" button. Copy the selected Product Version Settings folder stored
    '''into Preferences folder back to the product settings locations.
    '''</summary>
    '''<param name="sender">Button that rised the event</param>
    '''<param name="e">Event arguments</param>
    Private Sub btnRestoreIC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestoreIC.Click
        Dim ZipPath As String = GetPrefsFolder()

        ' Here I use the selected nodes to make sure the next tests are effectively performed on 
        ' the selected node (special case when the root product node is selected in tree!)
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeProducts.SelectedNodes(0)

        Try
            ' A root product node never gets a Tag, and VB compares a Nothing string as equal to
            ' "", so this test passes only for version nodes. The node Key is used as the roaming
            ' settings folder path, and the Tag as the version folder name under the backup.
            If oNode.Tag <> "" Then  ' Is selected item a product?               
                If Not My.Computer.FileSystem.DirectoryExists(ZipPath & "\ICSettings\" & oNode.Tag & "\Roaming") Then
                    Throw New DirectoryNotFoundException(ZipPath & "\ICSettings\" & oNode.Tag & "\Roaming")
                End If
                ' Delete current settings content
                DeleteFolder(oNode.Key)
                ' The folder is emptied first so that files missing from the backup do not survive
                ' the restore.
                My.Computer.FileSystem.CopyDirectory(ZipPath & "\ICSettings\" & oNode.Tag & "\Roaming", oNode.Key, True)

                Dim strApp As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)

                ' The parent Key is the string "4" and VB converts it for this numeric comparison.
                ' Only children of the CAXADraft root go under LocalApplicationData\CAXA.
                ' Everything else goes under LocalApplicationData\IronCAD.
                If oNode.Parent.Key = 4 Then
                    ' Restore Caxa settings from Preferences folder to Local
                    strApp &= "\CAXA"
                    ' First check if local IC settings per version exist
                    If My.Computer.FileSystem.DirectoryExists(ZipPath & "\ICSettings\" & oNode.Tag & "\Local") Then
                        ' Delete old local content
                        DeleteFolder(strApp & "\" & oNode.Tag)
                        ' Local settings are replaced only when the backup holds a Local folder.
                        ' Otherwise the current local settings are left as they are.
                        My.Computer.FileSystem.CopyDirectory(ZipPath & "\ICSettings\" & oNode.Tag & "\Local", strApp & "\" & oNode.Tag, True)
                    End If
                Else
                    ' Restore IC settings from Preferences folder to Local
                    strApp &= "\IronCAD"
                    ' First check if local IC settings per version exist
                    If My.Computer.FileSystem.DirectoryExists(ZipPath & "\ICSettings\" & oNode.Tag & "\Local") Then
                        ' Delete old local content
                        DeleteFolder(strApp & "\" & oNode.Tag)
                        My.Computer.FileSystem.CopyDirectory(ZipPath & "\ICSettings\" & oNode.Tag & "\Local", strApp & "\" & oNode.Tag, True)
                    End If
                End If
                ' The settings folder has content again, so backing it up makes sense.
                btnBackupIC.Enabled = True

                MessageBox.Show(My.Resources.SN_RESTOREDSETTINGS, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch eX As Exception
            ' Retrieve main exception message
            Dim msg As String = eX.Message

            ' If there is some extra info on the error...
            If eX.Data IsNot Nothing Then
                ' ...then display them
                If eX.Data.Count > 0 Then
                    msg &= vbCrLf & "Extra details:" & vbCrLf

                    ' Each Data entry adds two lines, its key and then its value.
                    For Each DE As DictionaryEntry In eX.Data
                        msg &= DE.Key & vbCrLf & DE.Value & vbCrLf
                    Next
                End If
            End If
            MessageBox.Show(msg, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '''<summary>
    '''Handles the click event of the "Default settings" button. Delete the content of the selected Product Version
    '''Settings folders, bringing it back to a pristine state.
    '''</summary>
    '''<param name="sender">Button that rised the event</param>
    '''<param name="e">Event arguments</param>
    Private Sub btnDefaultIC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefaultIC.Click
        ' Here I use the selected nodes to make sure the next tests are effectively performed 
        ' on the selected node (special case when the root product node is selected in tree!)
        Dim oNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeProducts.SelectedNodes(0)

        Try
            ' Same Tag test as the restore handler. Root nodes fall through and nothing is
            ' deleted.
            If oNode.Tag <> "" Then  ' Is selected item a product?               
                ' The user is asked to confirm only when the folder exists. No and Cancel both
                ' abort.
                If My.Computer.FileSystem.DirectoryExists(oNode.Key) Then
                    ' Is backup already done? Ask user about action.
                    If MessageBox.Show(My.Resources.SN_CONFIRMDELETINGSET, "ZendaZo", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                        Exit Sub
                    End If
                End If

                ' Delete settings content
                Dim di As New IO.DirectoryInfo(oNode.Key)
                ' Only subfolders are deleted. Files lying directly in the settings folder stay.
                ' If the folder does not exist, GetDirectories throws and the error is shown by
                ' the handler below.
                Dim aryFi As IO.DirectoryInfo() = di.GetDirectories()
                For i As Integer = 0 To aryFi.Length - 1
                    DeleteFolder(aryFi(i).FullName)
                Next

                Dim strApp As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
                ' The same root split as the restore: Key "4" means CAXA local settings, any other
                ' root means IronCAD.
                If oNode.Parent.Key = 4 Then
                    ' Delete local Caxa settings
                    strApp &= "\CAXA"
                    ' First check if local IC settings per version exist
                    If My.Computer.FileSystem.DirectoryExists(strApp & "\" & oNode.Tag) Then
                        di = New IO.DirectoryInfo(strApp & "\" & oNode.Tag)
                        aryFi = di.GetDirectories()
                        For i As Integer = 0 To aryFi.Length - 1
                            DeleteFolder(aryFi(i).FullName)
                        Next
                    End If
                Else
                    ' Delete local IC settings
                    strApp &= "\IronCAD"
                    ' First check if local IC settings per version exist
                    If My.Computer.FileSystem.DirectoryExists(strApp & "\" & oNode.Tag) Then
                        di = New IO.DirectoryInfo(strApp & "\" & oNode.Tag)
                        aryFi = di.GetDirectories()
                        For i As Integer = 0 To aryFi.Length - 1
                            DeleteFolder(aryFi(i).FullName)
                        Next
                    End If
                End If
                ' The settings folder now has no subfolders, so the backup button is disabled.
                btnBackupIC.Enabled = False
            End If

        Catch eX As Exception
            ' Retrieve main exception message
            Dim msg As String = eX.Message

            ' If there is some extra info on the error...
            If eX.Data IsNot Nothing Then
                ' ...then display them
                If eX.Data.Count > 0 Then
                    msg &= vbCrLf & "Extra details:" & vbCrLf

                    For Each DE As DictionaryEntry In eX.Data
                        msg &= DE.Key & vbCrLf & DE.Value & vbCrLf
                    Next
                End If
            End If
            MessageBox.Show(msg, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Form related methods"

    '''<summary>
    '''This method initialize the form with up-to-date data read from registry and settings folders.
    '''</summary>
    Private Sub InitDialog()
        Dim reg As Microsoft.Win32.RegistryKey = Nothing
        Dim regLiveUpdate As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' Check if register tree exists. Otherwise copy an empty template
            reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            ' If the key is still missing after the copy, reg stays Nothing. The first GetValue
            ' then throws, and the outer handler shows the error with the dialog unfilled.
            If reg Is Nothing Then
                ' User settings doesn't exist yet. Try to copy values from LocalMachine
                CopyRegistersFromLMtoCU()
                reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            End If

            ' *************************************************************************************
            ' General section
            ' *************************************************************************************
            ComboLanguage.Items.Clear()
            ' English is always index 0 and needs no folder under Bin.
            ComboLanguage.Items.Add(My.Resources.SN_ENG)
            ' ApplDir must end with a backslash, because "Bin\" is appended directly.
            Dim Appdir As String = reg.GetValue("ApplDir") & "Bin\"
            Dim di As New IO.DirectoryInfo(Appdir)
            Dim aryDir As IO.DirectoryInfo() = di.GetDirectories()
            ' Every subfolder of Bin is taken as a language. Unknown ones are listed by their
            ' upper-cased folder name, and the Case Else match below depends on that.
            For i As Integer = 0 To aryDir.Length - 1
                Select Case aryDir(i).Name.ToLower
                    Case "it"
                        ComboLanguage.Items.Add(My.Resources.SN_ITA)
                    Case "de"
                        ComboLanguage.Items.Add(My.Resources.SN_GER)
                    Case "pl"
                        ComboLanguage.Items.Add(My.Resources.SN_POLISH)
                    Case Else
                        ComboLanguage.Items.Add(aryDir(i).Name.ToUpper)
                End Select
            Next
            ' English is the choice when Language is missing or matches no listed item.
            ComboLanguage.SelectedIndex = 0

            Dim strLang As String = CStr(reg.GetValue("Language"))
            If strLang <> "" Then
                Select Case strLang.ToUpper
                    Case "EN"
                        ComboLanguage.SelectedIndex = 0
                    Case "IT"
                        Dim idxIta As Integer = ComboLanguage.FindStringExact(My.Resources.SN_ITA)
                        If (idxIta >= 0) Then ComboLanguage.SelectedIndex = idxIta
                    Case "DE"
                        Dim idxGer As Integer = ComboLanguage.FindStringExact(My.Resources.SN_GER)
                        If (idxGer >= 0) Then ComboLanguage.SelectedIndex = idxGer
                    Case "PL"
                        Dim idxPol As Integer = ComboLanguage.FindStringExact(My.Resources.SN_POLISH)
                        If (idxPol >= 0) Then ComboLanguage.SelectedIndex = idxPol
                    Case Else
                        Dim idxOther As Integer = ComboLanguage.FindStringExact(strLang.ToUpper)
                        If (idxOther >= 0) Then ComboLanguage.SelectedIndex = idxOther
                End Select
            End If

            txtVersionName.Text = CStr(reg.GetValue("NameVersion"))
            txtVersionNumber.Text = CStr(reg.GetValue("ProductVersion"))

            Try
                ' A missing value converts to False, so the add-in is shown as starting. A value
                ' that does not convert is swallowed and the check box keeps its current state.
                ToggleStartAddIn.Checked = Not CBool(reg.GetValue("DontStartUpAddIn"))
            Catch ex As Exception

            End Try
            Try
                ' Setting True first makes an unconvertible value leave the box checked. A missing
                ' value still gives False.
                ToggleEnableDocEvents.Checked = True
                ToggleEnableDocEvents.Checked = CBool(reg.GetValue("EnableDOCEvents"))
            Catch ex As Exception

            End Try
            ' No local Try here, so a non-boolean value ends the whole load in the outer handler.
            ToggleHideAttachmentIcon.Checked = CBool(reg.GetValue("HideIPROAttachmentIcon"))

            ' *************************************************************************************
            ' File Location section
            ' *************************************************************************************
            txtApplication.Text = CStr(reg.GetValue("ApplDir"))
            txtCatalogs.Text = CStr(reg.GetValue("CatalogsDir"))
            txtLibrary.Text = CStr(reg.GetValue("IPROLibraryDir"))
            txtUserLibrary.Text = CStr(reg.GetValue("IPROUserLibraryDir"))
            txtMaterial.Text = CStr(reg.GetValue("MaterialDir"))
            txtNormative.Text = CStr(reg.GetValue("NormeDir"))
            txtTemplate.Text = CStr(reg.GetValue("TemplateDir"))
            txtPreferences.Text = CStr(reg.GetValue("PrefsDir"))
            txtArch.Text = CStr(reg.GetValue("ArchDir"))
            txtFileNumbering.Text = CStr(reg.GetValue("NumberingDir"))

            ' *************************************************************************************
            ' Update section
            ' *************************************************************************************
            regLiveUpdate = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\LiveUpdate", False)
            ' If the LiveUpdate subkey does not exist, regLiveUpdate is Nothing. This line then
            ' throws, and nothing after it is loaded.
            ToggleLiveUpdate.Checked = CBool(regLiveUpdate.GetValue("EnableLiveUpdate"))
            txtLiveUpdate.Text = CStr(regLiveUpdate.GetValue("LiveUpdateDownloadFolder"))

            ' *************************************************************************************
            ' Preferences section
            ' *************************************************************************************
            Dim oRootNode As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim ICFolder As String
            TreeProducts.Nodes.Clear()

            Debug.Print(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData))

            ICFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            ICFolder &= "\IronCAD"
            If My.Computer.FileSystem.DirectoryExists(ICFolder) Then

                ' Root keys "0" to "4" also pick the image with the same index. Key "4" is the one
                ' the restore and default handlers test for CAXA.
                oRootNode = TreeProducts.Nodes.Add("0", "IronCAD")
                oRootNode.Expanded = True
                oRootNode.LeftImages.Add(ImageList.Images(0))
                If My.Computer.FileSystem.DirectoryExists(ICFolder & "\IronCAD\") Then populateNode(oRootNode, ICFolder & "\IronCAD\")

                oRootNode = TreeProducts.Nodes.Add("1", "Inovate")
                oRootNode.Expanded = True
                oRootNode.LeftImages.Add(ImageList.Images(1))
                If My.Computer.FileSystem.DirectoryExists(ICFolder & "\Inovate\") Then populateNode(oRootNode, ICFolder & "\Inovate\")

                oRootNode = TreeProducts.Nodes.Add("2", "IronCAD DRAFT")
                oRootNode.Expanded = True
                oRootNode.LeftImages.Add(ImageList.Images(2))
                If My.Computer.FileSystem.DirectoryExists(ICFolder & "\IronCAD DRAFT\") Then populateNode(oRootNode, ICFolder & "\IronCAD DRAFT\")

                oRootNode = TreeProducts.Nodes.Add("3", "IronCAD COMPOSE")
                oRootNode.Expanded = True
                oRootNode.LeftImages.Add(ImageList.Images(3))
                If My.Computer.FileSystem.DirectoryExists(ICFolder & "\IronCAD COMPOSE\") Then populateNode(oRootNode, ICFolder & "\IronCAD COMPOSE\")

            End If

            ' The CAXADraft root is added whenever the roaming folder exists, even when there is
            ' no IronCAD folder.
            ICFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            If My.Computer.FileSystem.DirectoryExists(ICFolder) Then
                Dim oCaxaNode As Infragistics.Win.UltraWinTree.UltraTreeNode
                oCaxaNode = TreeProducts.Nodes.Add("4", "CAXADraft")
                oCaxaNode.Expanded = True
                oCaxaNode.LeftImages.Add(ImageList.Images(4))
                If My.Computer.FileSystem.DirectoryExists(ICFolder & "\CAXA\") Then populateCAXANode(oCaxaNode, ICFolder & "\CAXA\")
            End If

            ' Gets the installed IC and Inovate versions
            m_strICs = getIronCADInstalled()
            m_strIVs = getInovateInstalled()

            ' *************************************************************************************
            ' Application to be started section
            ' *************************************************************************************
            Me.populateComboApplication()

            ' *************************************************************************************
            ' Export section
            ' *************************************************************************************
            ComboFaceToDXFFname1.SelectedIndex = CInt(Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName1", "1")))
            ComboFaceToDXFFname2.SelectedIndex = CInt(Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName2", "0")))
            ComboFaceToDXFFname3.SelectedIndex = CInt(Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName3", "0")))
            ' The default is passed as an Integer, and GetSetting converts it to its string form.
            ComboSep.SelectedIndex = CInt(Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator", 0)))
            ' CBool accepts "1", "0", "True" or "False". Any other stored text throws to the outer
            ' handler.
            ToggleMaterialSM.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddMaterialToSM", 1))
            ToggleWriteFileNameIntoDrawing.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteFileNameIntoDrawing", 1))
            ToggleSMThickness.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMThicknessIntoDrawing", 1))
            ToggleSMCode.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMCodeIntoDrawing", 1))
            ToggleSMMaterial.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMNameIntoDrawing", 1))
            ToggleWiteDescrInDrawing.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteDescriptionIntoDrawing", 1))
            ToggleWitePNInDrawing.Checked = CBool(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WritePartNumberIntoDrawing", 1))
            ' Going through Val and back to a string cleans up the stored text. For example,
            ' "100mm" shows as "100" and a non-numeric value shows as "0".
            txtStrokeBsplines.Text = CStr(Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "StrokeBSplineFactor", "100")))

            ' *************************************************************************************
            ' IPROXT extras section
            ' *************************************************************************************
            ToggleMultiDialogs.Checked = IsMultiActionAllowed()

            ' *************************************************************************************
            ' Manual update button support
            ' *************************************************************************************
            Dim appPath As String = GetAppFolder()
            ' The folder names below are appended directly, so the path needs a trailing
            ' backslash.
            If Not appPath.EndsWith("\") Then
                ' Verify correct syntax
                appPath &= "\"
            End If

            ' This code only ever hides the buttons. It never makes them visible again, so a later
            ' reload relies on their state from the designer.
            If Not Directory.Exists(appPath + "DataFiles\") Then
                ' Hide update button for DataFiles
                btnUpdateDataFiles.Visible = False
            End If
            If Not Directory.Exists(appPath + "AppData\") Then
                ' Hide update button for AppData
                btnUpdateAppData.Visible = False
            End If
        Catch eX As Exception

            MessageBox.Show(eX.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If reg IsNot Nothing Then reg.Close()
            If regLiveUpdate IsNot Nothing Then regLiveUpdate.Close()
        End Try
    End Sub

    '''<summary>
    '''Populates a combobox with setting values for Export FaceToDXF addin.
    '''</summary>
    Private Sub populateComboNames(ByVal cCombo As System.Windows.Forms.ComboBox)
        ' Index 0 is the empty entry, meaning no part. Saved indexes depend on the order of these
        ' four items.
        cCombo.Items.Add("")
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME1)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME2)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME3)
    End Sub
#End Region

End Class
