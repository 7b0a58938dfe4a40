' Handles the settings dialog's buttons for applying settings, for import, export and defaults,
' and for backing up each product's settings. Apply writes the controls' values into a per-user
' registry key, into the SaveSetting store and into a LiveUpdate subkey, then closes the form. The
' tree's selection handler decides which product buttons are enabled. Each node's Key is the
' product's roaming settings folder and its Tag is a relative name used under the preferences
' folder's ICSettings directory and under a LocalApplicationData folder. Backup copies both
' folders into ICSettings\<Tag>. Export stages the same layout in the temp folder, adds a marker
' .dat file and zips it. Import unzips, checks that marker, then replaces the live folders.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Windows.Forms
Imports System.Collections

Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handlers read the first selected node's Key as a directory path and its Tag as a
    ''' relative settings name; an empty Tag disables every product action.
    ''' </summary>
    Friend WithEvents TreeProducts As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents btnExportIC As System.Windows.Forms.Button
    Friend WithEvents btnRestoreIC As System.Windows.Forms.Button
    Friend WithEvents btnBackupIC As System.Windows.Forms.Button
    Friend WithEvents btnImportIC As System.Windows.Forms.Button
    Friend WithEvents btnDefaultIC As System.Windows.Forms.Button
    Friend WithEvents ToggleStartAddIn As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleLiveUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents ComboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleEnableDocEvents As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Handles both apply buttons. All writes share one outer Try, so an exception on any unguarded
    ''' write skips the remaining saves, shows the message and leaves the form open.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply1.Click, btnApply.Click
        Try
            Dim IPROSubKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

            ' Only these four selections map to codes; any other selection leaves the stored
            ' Language value as it was.
            If ComboLanguage.SelectedItem = My.Resources.SN_ENG Then
                IPROSubKey.SetValue("Language", "en")
            ElseIf ComboLanguage.SelectedItem = My.Resources.SN_GER Then
                IPROSubKey.SetValue("Language", "de")
            ElseIf ComboLanguage.SelectedItem = My.Resources.SN_ITA Then
                IPROSubKey.SetValue("Language", "it")
            ElseIf ComboLanguage.SelectedItem = My.Resources.SN_POLISH Then
                IPROSubKey.SetValue("Language", "pl")
            End If

            ' Check boxes are stored as 0 or 1, because CInt(True) is -1 in VB and Math.Abs makes
            ' it 1. DontStartUpAddIn stores the inverse: checked gives Not True = False = 0. Each
            ' of these writes has its own Try, so a failure here does not stop the later saves.
            Try
                IPROSubKey.SetValue("DontStartUpAddIn", Math.Abs(CInt((Not ToggleStartAddIn.Checked))))
            Catch ex As Exception

            End Try
            Try
                IPROSubKey.SetValue("EnableDOCEvents", Math.Abs(CInt((ToggleEnableDocEvents.Checked))))
            Catch ex As Exception

            End Try
            Try
                IPROSubKey.SetValue("HideIPROAttachmentIcon", Math.Abs(CInt((ToggleHideAttachmentIcon.Checked))))
            Catch ex As Exception

            End Try

            ' Paths are stored exactly as typed, with no check that the folders exist.
            IPROSubKey.SetValue("ApplDir", txtApplication.Text)
            IPROSubKey.SetValue("CatalogsDir", txtCatalogs.Text)
            IPROSubKey.SetValue("IPROLibraryDir", txtLibrary.Text)
            IPROSubKey.SetValue("IPROUserLibraryDir", txtUserLibrary.Text)
            IPROSubKey.SetValue("MaterialDir", txtMaterial.Text)
            IPROSubKey.SetValue("NormeDir", txtNormative.Text)
            IPROSubKey.SetValue("TemplateDir", txtTemplate.Text)
            IPROSubKey.SetValue("PrefsDir", txtPreferences.Text)
            IPROSubKey.SetValue("ArchDir", txtArch.Text)
            IPROSubKey.SetValue("NumberingDir", txtFileNumbering.Text)
            ' The key is closed before the next group of values, which goes through SaveSetting
            ' into the per-user VB program settings area rather than this key.
            IPROSubKey.Close()

            ' Combo boxes are stored by SelectedIndex, so the saved values depend on the order of
            ' the combo items; -1 is stored when nothing is selected.
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName1", CStr(ComboFaceToDXFFname1.SelectedIndex))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName2", CStr(ComboFaceToDXFFname2.SelectedIndex))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName3", CStr(ComboFaceToDXFFname3.SelectedIndex))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator", CStr(ComboSep.SelectedIndex))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddMaterialToSM", CStr(Math.Abs(CInt(ToggleMaterialSM.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteFileNameIntoDrawing", CStr(Math.Abs(CInt(ToggleWriteFileNameIntoDrawing.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMThicknessIntoDrawing", CStr(Math.Abs(CInt(ToggleSMThickness.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMCodeIntoDrawing", CStr(Math.Abs(CInt(ToggleSMCode.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMNameIntoDrawing", CStr(Math.Abs(CInt(ToggleSMMaterial.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteDescriptionIntoDrawing", CStr(Math.Abs(CInt(ToggleWiteDescrInDrawing.Checked))))
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WritePartNumberIntoDrawing", CStr(Math.Abs(CInt(ToggleWitePNInDrawing.Checked))))
            ' Val reads only the leading number of the text and gives 0 for text that does not
            ' start with a number: "2.5mm" is saved as 2.5 and "abc" as 0.
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "StrokeBSplineFactor", CStr(Val(txtStrokeBsplines.Text)))
            Call SetMultiActionAllowed(ToggleMultiDialogs.Checked)

            ' LiveUpdate values live in their own subkey. The form closes only after this last
            ' write succeeds.
            Dim LiveUpdate As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\LiveUpdate", True)
            LiveUpdate.SetValue("EnableLiveUpdate", Math.Abs(CInt(ToggleLiveUpdate.Checked)))
            LiveUpdate.SetValue("LiveUpdateDownloadFolder", txtLiveUpdate.Text)
            LiveUpdate.Close()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' An empty string from SelectFileToExport means no file was chosen, so nothing is written.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim FileName As String = SelectFileToExport()
        If FileName <> "" Then
            ExportFile(FileName)
        End If

    End Sub

    ''' <summary>
    ''' An empty string from SelectFileToImport means the choice was cancelled and nothing is read.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim FileName As String = SelectFileToImport()
        If FileName <> "" Then
            ImportFile(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Resets per-user settings from the machine-wide key. The LocalMachine key is opened
    ''' read-only, and the per-user key is created under Software when it does not exist yet. Both
    ''' keys are then handed to CopyKey.
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Try
            Dim RegistryDefault As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Dim RegistryUser As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

            If RegistryUser Is Nothing Then
                Dim SoftwareKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
                RegistryUser = SoftwareKey.CreateSubKey("Prirevo\IronPROXT")
                SoftwareKey.Close()
            End If

            CopyKey(RegistryDefault, RegistryUser)
            ' The machine key can be Nothing when it is absent, hence the guarded Close.
            If RegistryDefault IsNot Nothing Then RegistryDefault.Close()
            RegistryUser.Close()
            ' The three file name combos are reset here, the first to index 1 and the others to 0,
            ' before InitDialog reloads the dialog.
            ComboFaceToDXFFname1.SelectedIndex = 1
            ComboFaceToDXFFname2.SelectedIndex = 0
            ComboFaceToDXFFname3.SelectedIndex = 0

            InitDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' All five buttons are disabled first, so a node with an empty Tag leaves them all off.
    ''' Default, export and import need only a Tag. Restore also needs an existing
    ''' ICSettings\&lt;Tag&gt; backup under the preferences folder. Backup needs the Key folder to
    ''' contain at least one subdirectory.
    ''' </summary>
    Private Sub TreeProducts_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeProducts.AfterSelect
        btnBackupIC.Enabled = False
        btnRestoreIC.Enabled = False
        btnDefaultIC.Enabled = False
        btnExportIC.Enabled = False
        btnImportIC.Enabled = False
        If e.NewSelections(0).Tag <> "" Then
            btnDefaultIC.Enabled = True
            btnExportIC.Enabled = True
            btnImportIC.Enabled = True

            ' verifico che esista il la directory backup
            Dim PrefsFolder As String = GetPrefsFolder()
            If My.Computer.FileSystem.DirectoryExists(PrefsFolder & "\ICSettings\" & e.NewSelections(0).Tag) Then
                btnRestoreIC.Enabled = True
            End If

            ' Only subdirectories are counted, so a Key folder that holds nothing but files does
            ' not enable backup.
            Dim TreeProdDir As DirectoryInfo = New System.IO.DirectoryInfo(e.NewSelections(0).Key)
            If TreeProdDir.EnumerateDirectories().Count > 0 Then
                btnBackupIC.Enabled = True
            End If

        End If


    End Sub

    ''' <summary>
    ''' Copies the selected product's settings into PrefsFolder\ICSettings\&lt;Tag&gt;. The Key
    ''' folder goes under Roaming, and the matching LocalApplicationData folder, when it exists,
    ''' goes under Local.
    ''' </summary>
    Private Sub btnBackupIC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupIC.Click
        Dim PrefFolder As String = GetPrefsFolder()
        Dim SelectedNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeProducts.SelectedNodes(0)

        Try
            If SelectedNode.Tag <> "" Then
                ' An existing backup is replaced only when the user answers Yes; No and Cancel
                ' both leave it as it is. Deleting the old folder first keeps files that are gone
                ' from the current settings out of the new backup.
                If My.Computer.FileSystem.DirectoryExists(PrefFolder & "\ICSettings\" & SelectedNode.Tag) Then
                    If MessageBox.Show(My.Resources.SN_OWERWRITESETTINGS, "ZendaZo", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> DialogResult.Yes Then
                        Exit Sub
                    End If
                    'cancello preventivamente la vecchia directory
                    DeleteFolder(PrefFolder & "\ICSettings\" & SelectedNode.Tag)
                End If

                My.Computer.FileSystem.CopyDirectory(SelectedNode.Key, PrefFolder & "\ICSettings\" & SelectedNode.Tag & "\Roaming", True)
                ' salvo le imp. locali
                Dim LocalSettingsFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
                ' The parent node's key picks the folder under LocalApplicationData: key 4 selects
                ' one folder name and every other key selects the other. The same rule is repeated
                ' in export and import.
                If SelectedNode.Parent.Key = 4 Then
                    LocalSettingsFolder = LocalSettingsFolder + "\CAXA"
                    If My.Computer.FileSystem.DirectoryExists(LocalSettingsFolder & "\" & SelectedNode.Tag) Then
                        My.Computer.FileSystem.CopyDirectory(LocalSettingsFolder & "\" & SelectedNode.Tag, PrefFolder & "\ICSettings\" & SelectedNode.Tag & "\Local", True)
                    End If
                Else
                    LocalSettingsFolder = LocalSettingsFolder + "\IronCAD"
                    If My.Computer.FileSystem.DirectoryExists(LocalSettingsFolder & "\" & SelectedNode.Tag) Then
                        My.Computer.FileSystem.CopyDirectory(LocalSettingsFolder & "\" & SelectedNode.Tag, PrefFolder & "\ICSettings\" & SelectedNode.Tag & "\Local", True)
                    End If
                End If

                ' A backup folder now exists, so restore is enabled at once, matching the test in
                ' TreeProducts_AfterSelect.
                btnRestoreIC.Enabled = True

            End If
        Catch ex As Exception
            ' The error text is extended with every entry of the exception's Data dictionary,
            ' written as a key line followed by a value line.
            Dim sMsg As String = ex.Message
            If ex.Data IsNot Nothing Then
                If ex.Data.Count > 0 Then
                    sMsg = sMsg + vbCrLf + "Extra details:" + vbCrLf

                    'Iterate over your collection 
                    For Each de As DictionaryEntry In ex.Data
                        sMsg &= de.Key & vbCrLf & de.Value & vbCrLf
                    Next

                End If
            End If


            MessageBox.Show(sMsg, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stages the same Roaming/Local layout as backup in %TEMP%\ICSettings\&lt;Tag&gt;, writes a
    ''' marker file, zips that folder into the chosen file and then deletes the staging folder.
    ''' </summary>
    Private Sub btnExportIC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportIC.Click

        Dim SelectedNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeProducts.SelectedNodes(0)
        Try
            If SelectedNode.Tag <> "" Then
                Dim Fname As String
                Dim sw As StreamWriter

                ' esporta queste impostazioni
                Fname = SelectFileSettingToExport()
                If Fname <> "" Then
                    ' ottengo le imp dell'ambiente da esportare
                    Dim TempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
                    ' A staging folder left by an earlier run is removed first, so its stale files
                    ' do not end up in the archive.
                    If My.Computer.FileSystem.DirectoryExists(TempFolder & "\ICSettings") Then
                        DeleteFolder(TempFolder & "\ICSettings")
                    End If

                    My.Computer.FileSystem.CopyDirectory(SelectedNode.Key, TempFolder & "\ICSettings\" & SelectedNode.Tag & "\Roaming", True)
                    Dim LocalSettingsFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
                    If SelectedNode.Parent.Key = 4 Then
                        LocalSettingsFolder = LocalSettingsFolder + "\CAXA"
                    Else
                        LocalSettingsFolder = LocalSettingsFolder + "\IronCAD"
                    End If

                    If My.Computer.FileSystem.DirectoryExists(LocalSettingsFolder & "\" & SelectedNode.Tag) Then
                        My.Computer.FileSystem.CopyDirectory(LocalSettingsFolder & "\" & SelectedNode.Tag, TempFolder & "\ICSettings\" & SelectedNode.Tag & "\Local", True)
                    End If

                    Try
                        ' The marker is named after the Tag with backslashes removed, so Tag
                        ' "X\2020" gives X2020.dat, and its last line is the Tag itself. Import
                        ' looks for this file name to check that an archive belongs to the
                        ' selected product. If writing the marker fails, the error is shown but
                        ' the folder is still zipped.
                        sw = New StreamWriter(TempFolder & "\ICSettings\" & SelectedNode.Tag & "\" & SelectedNode.Tag.replace("\", "") & ".dat", False, System.Text.Encoding.Default)
                        sw.WriteLine("#")
                        sw.WriteLine("# IronPROSettings - vers. " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString)
                        sw.WriteLine("# IronPROXT      - by Prirevo Srl - www.cadvendor.example - ")
                        sw.WriteLine("#")
                        sw.WriteLine("#")
                        sw.WriteLine(SelectedNode.Tag)
                        sw.Flush()
                        sw.Close()
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                    ' zippo il tutto
                    CreateZipFile(Fname, TempFolder & "\ICSettings\" & SelectedNode.Tag)
                    ' pulizia
                    DeleteFolder(TempFolder & "\ICSettings")

                End If
            End If

        Catch ex As Exception
            ' Builds the error text the same way as the backup handler.
            Dim sMsg As String = ex.Message
            If ex.Data IsNot Nothing Then
                If ex.Data.Count > 0 Then
                    sMsg = sMsg + vbCrLf + "Extra details:" + vbCrLf

                    'Iterate over your collection 
                    For Each de As DictionaryEntry In ex.Data
                        sMsg &= de.Key & vbCrLf & de.Value & vbCrLf
                    Next

                End If
            End If


            MessageBox.Show(sMsg, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts an archive only when its root holds the marker named after the selected Tag. On a
    ''' match, the live Key folder is deleted and replaced by the archive's Roaming folder. The
    ''' local folder is replaced only when the archive contains Local.
    ''' </summary>
    Private Sub btnImportIC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportIC.Click
        Dim SelectedNode As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeProducts.SelectedNodes(0)
        Try
            If SelectedNode.Tag <> "" Then
                Dim Fname As String = SelectFileSettingToImport()
                If Fname <> "" Then
                    Dim TempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp
                    ' A leftover extraction folder is removed first, so files from an earlier
                    ' archive cannot satisfy the marker check.
                    If My.Computer.FileSystem.DirectoryExists(TempFolder & "\ICRestoreSettings") Then
                        DeleteFolder(TempFolder & "\ICRestoreSettings")
                    End If
                    ' Import expects the marker file and the Roaming and Local folders directly
                    ' under this extraction root.
                    ExtractZipFile(Fname, TempFolder & "\ICRestoreSettings\")
                    If My.Computer.FileSystem.FileExists(TempFolder & "\ICRestoreSettings\" & SelectedNode.Tag.ToString.Replace("\", "") & ".dat") Then
                        ' delete current settings
                        DeleteFolder(SelectedNode.Key)
                        ' The Key folder was just deleted, so after this copy it holds only the
                        ' archived files.
                        My.Computer.FileSystem.CopyDirectory(TempFolder & "\ICRestoreSettings\Roaming\", SelectedNode.Key, True)

                        Dim LocalSettingsFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
                        If SelectedNode.Parent.Key = 4 Then
                            LocalSettingsFolder = LocalSettingsFolder + "\CAXA"
                        Else
                            LocalSettingsFolder = LocalSettingsFolder + "\IronCAD"
                        End If
                        ' When the archive has no Local folder, the existing local settings stay
                        ' untouched.
                        If My.Computer.FileSystem.DirectoryExists(TempFolder & "\ICRestoreSettings\Local") Then
                            DeleteFolder(LocalSettingsFolder & "\" & SelectedNode.Tag)
                            My.Computer.FileSystem.CopyDirectory(TempFolder & "\ICRestoreSettings\Local", LocalSettingsFolder & "\" & SelectedNode.Tag, True)
                        End If

                        MessageBox.Show(My.Resources.SN_IMPORTEDSETTINGS, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' On a mismatch, the first .dat found names the product the archive was
                        ' made for (X2020.dat shows X2020). With no .dat the name stays empty.
                        ' Nothing live has been changed in this branch.
                        Dim Tfolder As DirectoryInfo = New System.IO.DirectoryInfo(TempFolder & "\ICRestoreSettings\")
                        Dim oFiles As System.IO.FileInfo() = Tfolder.GetFiles("*.dat")
                        Dim oFile As System.IO.FileInfo
                        Dim SN As String = ""

                        If oFiles.Length > 0 Then
                            oFile = oFiles(0)
                            SN = (oFile.Name.Replace(".dat", ""))
                        End If
                        MessageBox.Show(
                            My.Resources.SN_FILEFORMAT & SN & vbCrLf & My.Resources.SN_IMPORT_IMPOSSIBLE & SelectedNode.Tag.ToString.Replace("\", ""),
                            "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    ' The extracted copy is removed after both outcomes, but not when an exception
                    ' jumps to the Catch.
                    DeleteFolder(TempFolder & "\ICRestoreSettings")
                End If
            End If
        Catch ex As Exception
            ' Builds the error text the same way as the backup handler, including any Data
            ' entries.
            Dim sMsg As String = ex.Message
            If ex.Data IsNot Nothing Then
                If ex.Data.Count > 0 Then
                    sMsg = sMsg + vbCrLf + "Extra details:" + vbCrLf

                    'Iterate over your collection 
                    For Each de As DictionaryEntry In ex.Data
                        sMsg &= de.Key & vbCrLf & de.Value & vbCrLf
                    Next

                End If
            End If


            MessageBox.Show(sMsg, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
