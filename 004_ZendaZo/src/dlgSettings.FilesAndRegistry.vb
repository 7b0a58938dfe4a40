' Provides the settings dialog's helpers for the application picker, the folder tree, the folder
' and file prompts, saving and reloading the form fields as a text file, copying a machine-wide
' registry branch into the current user's hive, zipping and unzipping a folder with SharpZipLib,
' and deleting folders and per-user settings. ExportFile and ImportFile share one fixed line
' order, so a field added to one must be added at the same position in the other. The file prompts
' reuse the two dialog fields and set a title and filter before each showing. The registry copy,
' zip and attribute-reset routines recurse depth-first through subkeys or subfolders.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by both import prompts, which set every property they rely on before each showing.
    ''' </summary>
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Shared by both export prompts, which set only Title and Filter, so other properties keep
    ''' whatever an earlier use left.
    ''' </summary>
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Holds display labels rather than the raw names in m_strICs and m_strIVs, so callers must map
    ''' an index back through the arrays.
    ''' </summary>
    Friend WithEvents ComboApplications As System.Windows.Forms.ComboBox

#Region "Class Variables"

#End Region 'Class Variables

#Region "Populate Combo"

    ''' <summary>
    ''' Lists the first array's entries and then the second's, so an item's index equals its array
    ''' position, offset by the first array's length for the second group when the first is not
    ''' Nothing.
    ''' </summary>
    Private Sub populateComboApplication()

        Dim i, j As Integer
        Dim tmpStr As String

        ' Clearing first keeps repeated calls from duplicating items.
        ComboApplications.Items.Clear()

        ' Either array may be Nothing, and that group is then skipped.
        If Not m_strICs Is Nothing Then
            For i = 0 To m_strICs.Length - 1
                ' The raw name is the default; only exact, case-sensitive matches with a listed
                ' name are relabelled, and any other name is shown unchanged.
                tmpStr = m_strICs(i)
                If m_strICs(i) = "IRONCAD 12.0" Then
                    tmpStr = "IRONCAD 2009 (v12.0)"
                ElseIf m_strICs(i) = "IRONCAD 13.0" Then
                    tmpStr = "IRONCAD 2011 (v13.0)"
                ElseIf m_strICs(i) = "IRONCAD 14.0" Then
                    tmpStr = "IRONCAD 2012 (v14.0)"
                ElseIf m_strICs(i) = "IRONCAD 15.0" Then
                    tmpStr = "IRONCAD 2013 (v15.0)"
                ElseIf m_strICs(i) = "IRONCAD 16.0" Then
                    tmpStr = "IRONCAD 2014 (v16.0)"
                ElseIf m_strICs(i) = "IRONCAD 17.0" Then
                    tmpStr = "IRONCAD 2015 (v17.0)"
                ElseIf m_strICs(i) = "IRONCAD 18.0" Then
                    tmpStr = "IRONCAD 2016 (v18.0)"
                ElseIf m_strICs(i) = "IRONCAD 19.0" Then
                    tmpStr = "IRONCAD 2017 (v19.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 13.0" Then
                    tmpStr = "IRONCAD DRAFT 2011 (v13.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 14.0" Then
                    tmpStr = "IRONCAD DRAFT 2012 (v14.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 15.0" Then
                    tmpStr = "IRONCAD DRAFT 2013 (v15.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 16.0" Then
                    tmpStr = "IRONCAD DRAFT 2014 (v16.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 17.0" Then
                    tmpStr = "IRONCAD DRAFT 2015 (v17.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 18.0" Then
                    tmpStr = "IRONCAD DRAFT 2016 (v18.0)"
                ElseIf m_strICs(i) = "IRONCAD DRAFT 19.0" Then
                    tmpStr = "IRONCAD DRAFT 2017 (v19.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 14.0" Then
                    tmpStr = "IRONCAD COMPOSE 2012 (v14.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 15.0" Then
                    tmpStr = "IRONCAD COMPOSE 2013 (v15.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 16.0" Then
                    tmpStr = "IRONCAD COMPOSE 2014 (v16.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 17.0" Then
                    tmpStr = "IRONCAD COMPOSE 2015 (v17.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 18.0" Then
                    tmpStr = "IRONCAD COMPOSE 2016 (v18.0)"
                ElseIf m_strICs(i) = "IRONCAD COMPOSE 19.0" Then
                    tmpStr = "IRONCAD COMPOSE 2017 (v19.0)"
                End If
                ComboApplications.Items.Add(tmpStr)
            Next i
        End If

        If Not m_strIVs Is Nothing Then
            For i = 0 To m_strIVs.Length - 1
                ' Same rule as the first group: unmatched names pass through as they are.
                tmpStr = m_strIVs(i)
                If m_strIVs(i) = "INOVATE 12.0" Then
                    tmpStr = "INOVATE 2009 (v12.0)"
                ElseIf m_strIVs(i) = "INOVATE 13.0" Then
                    tmpStr = "INOVATE 2011 (v13.0)"
                ElseIf m_strIVs(i) = "INOVATE 14.0" Then
                    tmpStr = "INOVATE 2012 (v14.0)"
                ElseIf m_strIVs(i) = "INOVATE 15.0" Then
                    tmpStr = "INOVATE 2013 (v15.0)"
                ElseIf m_strIVs(i) = "INOVATE 16.0" Then
                    tmpStr = "INOVATE 2014 (v16.0)"
                ElseIf m_strIVs(i) = "INOVATE 17.0" Then
                    tmpStr = "INOVATE 2015 (v17.0)"
                ElseIf m_strIVs(i) = "INOVATE 18.0" Then
                    tmpStr = "INOVATE 2016 (v18.0)"
                ElseIf m_strIVs(i) = "INOVATE 19.0" Then
                    tmpStr = "INOVATE 2017 (v19.0)"
                End If
                ComboApplications.Items.Add(tmpStr)
            Next i
        End If

    End Sub

#End Region 'Populate Combo

#Region "Populate Nodes"

    ''' <summary>
    ''' Adds one child per immediate subfolder without recursing; any failure, such as a missing or
    ''' unreadable folder, is swallowed and leaves whatever children were already added.
    ''' </summary>
    Private Sub populateNode(ByVal cNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strFolder As String)

        Dim cSubFolder As System.IO.DirectoryInfo
        Dim cSubFolders() As System.IO.DirectoryInfo

        Dim cCatalogNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim i As Integer

        Try
            cSubFolder = New DirectoryInfo(strFolder)

            cSubFolders = cSubFolder.GetDirectories

            For i = 0 To cSubFolders.Length - 1

                cCatalogNode = cNode.Nodes.Add()

                ' Example: a parent whose text is "Catalogs" and a subfolder "Bolts" give the Tag
                ' "Catalogs\Bolts".
                cCatalogNode.Tag = cNode.Text & "\" & cSubFolders(i).Name
                ' The key carries the full disk path, so a selected node maps back to its folder.
                cCatalogNode.Key = cSubFolders(i).FullName
                cCatalogNode.Text = cSubFolders(i).Name
                cCatalogNode.LeftImages.Add(ImageList.Images(5))

            Next i

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Matches populateNode except that the Tag holds only the folder name, not the parent-relative
    ''' path.
    ''' </summary>
    Private Sub populateCAXANode(ByVal cNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal strFolder As String)

        Dim cSubFolder As System.IO.DirectoryInfo
        Dim cSubFolders() As System.IO.DirectoryInfo

        Dim cCatalogNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim i As Integer

        Try
            cSubFolder = New DirectoryInfo(strFolder)

            cSubFolders = cSubFolder.GetDirectories

            For i = 0 To cSubFolders.Length - 1

                cCatalogNode = cNode.Nodes.Add()

                cCatalogNode.Tag = cSubFolders(i).Name
                cCatalogNode.Key = cSubFolders(i).FullName
                cCatalogNode.Text = cSubFolders(i).Name
                cCatalogNode.LeftImages.Add(ImageList.Images(5))

            Next i

        Catch ex As Exception

        End Try

    End Sub

#End Region 'Populate Nodes

#Region "Folder Selection"

    ''' <summary>
    ''' Seeds the browser from the textbox and, on OK only, writes the chosen folder back with a
    ''' trailing backslash; Cancel leaves the textbox as it was.
    ''' </summary>
    Private Sub SelectFolder(ByVal cText As TextBox, ByVal strDescription As String)

        Dim cDialog As New System.Windows.Forms.FolderBrowserDialog
        Dim strFolder As String

        cDialog.Description = My.Resources.SN_SELECT_FOLDER.Replace("%s", m_strApplName) & strDescription
        cDialog.ShowNewFolderButton = True
        strFolder = cText.Text
        ' GetDirectoryName drops the last segment, so the trailing backslash matters:
        ' "C:\Data\Cat\" seeds "C:\Data\Cat\", but "C:\Data\Cat" seeds "C:\Data\".
        cDialog.SelectedPath = System.IO.Path.GetDirectoryName(strFolder) & "\"

        If cDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' Appending the backslash keeps the stored value in the form that the seeding step
            ' above expects.
            cText.Text = cDialog.SelectedPath & "\"

        End If

    End Sub

#End Region 'Folder Selection

#Region "File Selection"

    ''' <summary>
    ''' Returns the chosen path, or an empty string on cancel, which callers must test for.
    ''' </summary>
    Private Function SelectFileToExport() As String

        SaveFileDialog.Title = "ZendaZo - Select file to save"
        SaveFileDialog.Filter = "ZendaZo (*.ips)|*.ips"
        If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return SaveFileDialog.FileName
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Same contract as SelectFileToExport, for the application settings file type.
    ''' </summary>
    Private Function SelectFileSettingToExport() As String

        SaveFileDialog.Title = "ZendaZo - Select Application file to save"
        SaveFileDialog.Filter = "Application Settings (*.aps)|*.aps"
        If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return SaveFileDialog.FileName
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' CheckFileExists and CheckPathExists make the dialog reject names that do not exist, so a
    ''' non-empty result names an existing file.
    ''' </summary>
    Private Function SelectFileToImport() As String

        OpenFileDialog.Title = "ZendaZo - Select file to open"
        OpenFileDialog.Filter = "ZendaZo (*.ips)|*.ips"
        OpenFileDialog.AddExtension = True
        OpenFileDialog.Multiselect = False
        OpenFileDialog.CheckFileExists = True
        OpenFileDialog.CheckPathExists = True

        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return OpenFileDialog.FileName
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Same contract as SelectFileToImport, for the application settings file type.
    ''' </summary>
    Private Function SelectFileSettingToImport() As String

        OpenFileDialog.Title = "ZendaZo - Select Application file to open"
        OpenFileDialog.Filter = "Application Settings (*.aps)|*.aps"
        OpenFileDialog.AddExtension = True
        OpenFileDialog.Multiselect = False
        OpenFileDialog.CheckFileExists = True
        OpenFileDialog.CheckPathExists = True

        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return OpenFileDialog.FileName
        Else
            Return ""

        End If

    End Function

#End Region 'File Selection

#Region "Export and Import file"

    ''' <summary>
    ''' Writes five header lines and then one value per line in the exact order ImportFile reads
    ''' them back; the system default ANSI encoding is used on both sides. On failure the writer is
    ''' closed, the partial file stays on disk and the message is shown.
    ''' </summary>
    Private Sub ExportFile(ByVal strFile As String)

        Dim cDataOutStream As StreamWriter = Nothing
        Dim ex As Exception

        Try

            cDataOutStream = New StreamWriter(strFile, False, System.Text.Encoding.Default)

            ' Lines starting with "#" are skipped by ImportFile, so the header can change freely.
            cDataOutStream.WriteLine("#")
            cDataOutStream.WriteLine("# IronPROSettings - vers. " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString)
            cDataOutStream.WriteLine("# IronPROXT      - by Prirevo Srl - www.cadvendor.example - ")
            cDataOutStream.WriteLine("#")
            cDataOutStream.WriteLine("#")
            ' The first non-header line is the language index, which ImportFile treats as the
            ' start of the record.
            cDataOutStream.WriteLine(ComboLanguage.SelectedIndex)
            ' A fixed "0" occupies the second data line; ImportFile consumes it so later positions
            ' stay aligned.
            cDataOutStream.WriteLine("0")

            cDataOutStream.WriteLine(txtApplication.Text)

            cDataOutStream.WriteLine(txtCatalogs.Text)
            cDataOutStream.WriteLine(txtLibrary.Text)
            cDataOutStream.WriteLine(txtMaterial.Text)
            cDataOutStream.WriteLine(txtNormative.Text)
            cDataOutStream.WriteLine(txtTemplate.Text)
            cDataOutStream.WriteLine(txtPreferences.Text)
            ' CInt(True) is -1 in VB, so a checked toggle is written as -1 and an unchecked one as
            ' 0; ImportFile's conversion back to Boolean turns any nonzero number into True.
            cDataOutStream.WriteLine(CInt(ToggleLiveUpdate.Checked))
            cDataOutStream.WriteLine(txtArch.Text)
            ' SelectedIndex is -1 when nothing is selected, and that -1 is written and restored as
            ' a cleared selection.
            cDataOutStream.WriteLine(ComboFaceToDXFFname1.SelectedIndex)
            cDataOutStream.WriteLine(ComboFaceToDXFFname2.SelectedIndex)
            cDataOutStream.WriteLine(ComboFaceToDXFFname3.SelectedIndex)
            cDataOutStream.WriteLine(ComboSep.SelectedIndex)
            cDataOutStream.WriteLine(CInt(ToggleMaterialSM.Checked))
            cDataOutStream.WriteLine(txtLiveUpdate.Text)
            cDataOutStream.WriteLine(txtFileNumbering.Text)

            cDataOutStream.Flush()
            cDataOutStream.Close()

        Catch ex
            If cDataOutStream IsNot Nothing Then
                Try
                    cDataOutStream.Close()
                Catch
                End Try
            End If
            MessageBox.Show(ex.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing if the file is missing. The loop skips "#" lines and stops at the first empty
    ''' line or end of file; the first other line starts a positional block that reads the whole
    ''' record.
    ''' </summary>
    Private Sub ImportFile(ByVal strFile As String)

        Dim cDataOutStream As StreamReader = Nothing
        Dim strTmp As String
        Dim blnTmp As Boolean
        Dim exS, exT, exR, exQ As Exception

        If My.Computer.FileSystem.FileExists(strFile) = True Then

            Try

                cDataOutStream = New StreamReader(strFile, System.Text.Encoding.Default)

                Do

                    strTmp = cDataOutStream.ReadLine
                    ' Parsed as (strTmp Is Nothing) = False, which means a line was read.
                    If strTmp Is Nothing = False Then
                        ' An empty line outside the record ends the import; empty values inside
                        ' the record are consumed by the block and do not stop it.
                        If strTmp = "" Then
                            Exit Do
                        End If
                        If strTmp.StartsWith("#") = False Then
                            ' Val("2") gives 2; an index beyond the item count throws, the outer
                            ' handler aborts the import, and fields set before it keep their new
                            ' values.
                            ComboLanguage.SelectedIndex = Val(strTmp)
                            ' Only consumes the placeholder line; "0" converts to False.
                            blnTmp = cDataOutStream.ReadLine

                            txtApplication.Text = cDataOutStream.ReadLine

                            txtCatalogs.Text = cDataOutStream.ReadLine
                            txtLibrary.Text = cDataOutStream.ReadLine
                            txtMaterial.Text = cDataOutStream.ReadLine
                            txtNormative.Text = cDataOutStream.ReadLine
                            txtTemplate.Text = cDataOutStream.ReadLine
                            txtPreferences.Text = cDataOutStream.ReadLine
                            ' "-1" gives True and "0" gives False; text that is neither numeric
                            ' nor True/False throws into the outer handler.
                            ToggleLiveUpdate.Checked = cDataOutStream.ReadLine
                            ' Each inner Try lets a failure stop only its own group, but the next
                            ' group then reads from wherever the stream stands, so its line
                            ' positions shift.
                            Try
                                txtArch.Text = cDataOutStream.ReadLine
                            Catch exS
                            End Try
                            Try
                                ' Example: if the second combo rejects its index, its own line is
                                ' consumed but the next four reads are skipped, and
                                ' txtFileNumbering then receives the third combo's line.
                                ComboFaceToDXFFname1.SelectedIndex = Val(cDataOutStream.ReadLine)
                                ComboFaceToDXFFname2.SelectedIndex = Val(cDataOutStream.ReadLine)
                                ComboFaceToDXFFname3.SelectedIndex = Val(cDataOutStream.ReadLine)
                                ComboSep.SelectedIndex = Val(cDataOutStream.ReadLine)
                                ToggleMaterialSM.Checked = cDataOutStream.ReadLine

                                txtLiveUpdate.Text = cDataOutStream.ReadLine
                            Catch exT
                            End Try
                            Try
                                txtFileNumbering.Text = cDataOutStream.ReadLine
                            Catch exR
                            End Try
                        End If
                    End If
                Loop While strTmp Is Nothing = False

                ' Closes on the normal path; after the record the loop reads on until an empty
                ' line or end of file.
                cDataOutStream.Close()

            Catch exQ
                If cDataOutStream IsNot Nothing Then cDataOutStream.Close()
                ' Shows ToString, including the stack trace, where ExportFile shows only the
                ' message.
                MessageBox.Show(exQ.ToString, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Sub

#End Region 'Export and Import file

#Region "Copy registers from application to Single user"

    ''' <summary>
    ''' Copies the machine-wide branch into the current user's branch, creating the user branch when
    ''' absent; nothing is copied if the machine branch does not exist.
    ''' </summary>
    Private Sub CopyRegistersFromLMtoCU()
        Dim cLMRegKey As RegistryKey
        Dim cCURegKey As RegistryKey

        ' Opened read-only, which is enough for the source side of the copy.
        cLMRegKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        ' Opened writable, since SetValue and CreateSubKey on the destination need write access.
        cCURegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

        If cCURegKey Is Nothing = True Then
            ' CreateSubKey builds both missing levels in one call and returns a writable key.
            cCURegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            cCURegKey = cCURegKey.CreateSubKey("Prirevo\IronPROXT")
        End If

        If cLMRegKey IsNot Nothing Then CopyKey(cLMRegKey, cCURegKey)

    End Sub

    ''' <summary>
    ''' A thin entry point; all the work is in RecurseCopyKey.
    ''' </summary>
    Private Sub CopyKey(ByVal cSKeySource As RegistryKey, ByVal cSKeyDest As RegistryKey)

        RecurseCopyKey(cSKeySource, cSKeyDest)

    End Sub

    ''' <summary>
    ''' Depth-first: copies this key's values with their original kinds, then creates or opens each
    ''' subkey in the destination and recurses. Same-named destination values are overwritten, and
    ''' values only in the destination are kept.
    ''' </summary>
    Private Sub RecurseCopyKey(ByVal cSKeySource As RegistryKey, ByVal cSKeyDest As RegistryKey)

        Dim obj As Object
        Dim kind As RegistryValueKind
        Dim keyValue As String
        Dim curSourceSubKey As RegistryKey
        Dim curDestSubKey As RegistryKey
        Dim curSubKeyName As String

        ' Copy the values
        For Each keyValue In cSKeySource.GetValueNames()
            ' GetValue without options expands environment variables in expandable strings, so
            ' such values are written back with the ExpandString kind but already expanded.
            obj = cSKeySource.GetValue(keyValue)                     ' Get data from source
            kind = cSKeySource.GetValueKind(keyValue)                ' Get the datatype of source
            cSKeyDest.SetValue(keyValue, obj, kind)                  ' Copy to the destination key
        Next
        ' Written through now: the dialog reopens the key under another spelling of its path.
        cSKeyDest.Flush()

        ' Walk through the subkeys recursively
        For Each curSubKeyName In cSKeySource.GetSubKeyNames()
            ' Read mode is enough for the source; CreateSubKey opens the destination subkey when
            ' it already exists.
            curSourceSubKey = cSKeySource.OpenSubKey(curSubKeyName)  ' Open the current subkey (in read mode)
            curDestSubKey = cSKeyDest.CreateSubKey(curSubKeyName)    ' Create the dest subkey (in write mode)

            RecurseCopyKey(curSourceSubKey, curDestSubKey)           ' Here's the recursive call
            ' Each pair is closed after its subtree is done, so handles do not pile up over a deep
            ' walk.
            curSourceSubKey.Close()
            curDestSubKey.Close()
        Next
    End Sub

    ''' <summary>
    ''' Reads PrefsDir from the user branch, replaces a literal %APPDATA% token with the roaming
    ''' application-data folder, and falls back to a fixed path when the key or value is missing or
    ''' empty.
    ''' </summary>
    Function GetPrefsFolder() As String
        Dim cCURegKey As RegistryKey
        Dim strPrefFolder, strAppFolder As String

        strPrefFolder = ""
        cCURegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If cCURegKey Is Nothing = False Then
            ' A missing value yields Nothing; a non-string value is converted to text by the
            ' implicit conversion.
            strPrefFolder = cCURegKey.GetValue("PrefsDir")
            ' Only the %APPDATA% token is replaced; other tokens stay literal. Example:
            ' "%APPDATA%\Prefs" becomes "C:\Users\name\AppData\Roaming\Prefs".
            If strPrefFolder IsNot Nothing AndAlso strPrefFolder.Contains("%APPDATA%") = True Then
                strAppFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                strPrefFolder = strPrefFolder.Replace("%APPDATA%", strAppFolder)

            End If
        End If
        ' VB treats Nothing as equal to "", so a missing value also takes the fallback.
        If strPrefFolder = "" Then
            strPrefFolder = "C:\IronPROXT\Prefs"
        End If

        Return strPrefFolder

    End Function

#End Region 'Copy registers from application to Single user

#Region "Create Zip File"

    ''' <summary>
    ''' Writes every file under folderName, at any depth, into a new archive at maximum compression;
    ''' File.Create replaces an existing archive of that name.
    ''' </summary>
    Sub CreateZipFile(outPathname As String, folderName As String)
        Dim intFolder As Integer

        Dim fsOut As FileStream = File.Create(outPathname)
        Dim zipStream As ZipOutputStream = New ZipOutputStream(fsOut)

        zipStream.SetLevel(9) ' 0-9, 9 being the highest level of compression

        ' Counts the characters to strip so entry names start below the folder. Example: "C:\Data"
        ' (7 characters) gives 8, so "C:\Data\a\b.txt" becomes "a\b.txt"; "C:\Data\" also gives 8.
        intFolder = folderName.Length + (If(folderName.EndsWith("\"), 0, 1))

        Try
            CompressFolder(folderName, zipStream, intFolder)
        Finally
            ' Because it is in Finally, the file handle is released even when CompressFolder
            ' throws, which leaves a partial archive.
            zipStream.IsStreamOwner = True
            ' Makes the Close also Close the underlying stream
            zipStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds this folder's files, then recurses into each subfolder with the same offset; empty
    ''' folders produce no entries.
    ''' </summary>
    Private Sub CompressFolder(path As String, zipStream As ZipOutputStream, folderOffset As Integer)
        Dim strFile, strFolder As String
        Dim strFiles() As String = Directory.GetFiles(path)

        For Each strFile In strFiles
            Dim fi As New FileInfo(strFile)
            Dim strEntryName As String = strFile.Substring(folderOffset)  ' Makes the name in zip based on the folder
            strEntryName = ZipEntry.CleanName(strEntryName)       ' Removes drive from name and fixes slash direction
            Dim newEntry As New ZipEntry(strEntryName)
            newEntry.DateTime = fi.LastWriteTime            ' Note the zip format stores 2 second granularity
            ' The size comes from FileInfo, so the entry header carries the file length before the
            ' data is written.
            newEntry.Size = fi.Length
            zipStream.PutNextEntry(newEntry)

            ' Zip the file in buffered chunks
            ' the "using" will close the stream even if an exception occurs
            Dim buffer As Byte() = New Byte(4095) {}
            Using streamReader As FileStream = File.OpenRead(strFile)
                ' Copies in 4 KB chunks through the shared buffer.
                StreamUtils.Copy(streamReader, zipStream, buffer)
            End Using
            ' Each entry must be closed before the next PutNextEntry starts a new one.
            zipStream.CloseEntry()
        Next

        Dim strFolders() As String = Directory.GetDirectories(path)
        For Each strFolder In strFolders
            CompressFolder(strFolder, zipStream, folderOffset)
        Next
    End Sub

#End Region 'Create Zip File

#Region "Extract Zip File"

    ''' <summary>
    ''' Writes each file entry below outFolder, creating folders as needed and overwriting existing
    ''' files. Entries that resolve outside the folder are skipped silently, and other exceptions
    ''' propagate to the caller after the archive is closed.
    ''' </summary>
    Public Sub ExtractZipFile(archiveFilenameIn As String, outFolder As String)
        Dim fsIn As FileStream = Nothing
        Dim zf As ZipFile = Nothing

        Try
            fsIn = File.OpenRead(archiveFilenameIn)
            zf = New ZipFile(fsIn)

            For Each zipEntry As ZipEntry In zf
                ' Directory entries are skipped because folders are created from each file's own
                ' path.
                If zipEntry.IsFile = False Then
                    Continue For
                End If

                Dim entryFileName As String = zipEntry.Name
                ' GetFullPath resolves ".." segments, so an entry named "..\x.txt" resolves
                ' outside outFolder and fails the check below.
                Dim fullZipToPath As String = Path.GetFullPath(Path.Combine(outFolder, entryFileName))
                If IsPathInsideFolder(fullZipToPath, outFolder) = False Then
                    Continue For
                End If

                Dim buffer As Byte() = New Byte(4095) {}
                Using zipStream As Stream = zf.GetInputStream(zipEntry)

                    Dim directoryName As String = Path.GetDirectoryName(fullZipToPath)
                    ' Creating the whole chain first lets File.Create succeed for entries in
                    ' nested folders.
                    If directoryName.Length > 0 Then
                        Directory.CreateDirectory(directoryName)
                    End If

                    Using streamWriter As FileStream = File.Create(fullZipToPath)
                        StreamUtils.Copy(zipStream, streamWriter, buffer)
                    End Using
                End Using
            Next
        Finally
            If zf IsNot Nothing Then
                ' Marking the ZipFile as owner makes its Close also close fsIn.
                zf.IsStreamOwner = True
                zf.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when strPath resolves to a location below strFolder. An empty folder means the
    ''' current directory, and the comparison ignores case.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal strPath As String, ByVal strFolder As String) As Boolean
        Dim strBase As String = If(String.IsNullOrEmpty(strFolder), Directory.GetCurrentDirectory(), Path.GetFullPath(strFolder))
        ' The trailing separator stops a sibling with a longer name from passing: "C:\Out2\f" does
        ' not start with "C:\Out\".
        If Not strBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            strBase &= Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

#End Region 'Extract Zip File

#Region "Delete Folder"

    ''' <summary>
    ''' The parameter has no declared type. Attributes are cleared first so that the recursive
    ''' delete is not stopped by read-only files; any error is shown with the exception's Data
    ''' entries appended.
    ''' </summary>
    Private Sub DeleteFolder(ByVal strFolder)
        Try

            SetFileAttributeNormal(strFolder)
            System.IO.Directory.Delete(strFolder, True)

        Catch ex As Exception
            Dim exceptionText As String = ex.Message

            If ex.Data IsNot Nothing Then
                If ex.Data.Count > 0 Then

                    exceptionText &= vbCrLf & "Extra details:" & vbCrLf
                    For Each de As DictionaryEntry In ex.Data
                        ' Each Data entry is shown as its key line followed by its value line.
                        exceptionText &= de.Key & vbCrLf & de.Value & vbCrLf
                    Next
                End If
            End If
            MessageBox.Show(exceptionText, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Resets every file's attributes to Normal, depth-first; folder attributes are left untouched.
    ''' An exception abandons the rest of the current folder, but because each recursive call has
    ''' its own Try, the caller's loop continues with the next sibling.
    ''' </summary>
    Private Sub SetFileAttributeNormal(ByVal strFolder As String)

        Try

            Dim strFiles() As String
            Dim strFile As String
            Dim cFileInfo As IO.FileInfo
            strFiles = System.IO.Directory.GetFiles(strFolder)

            For Each strFile In strFiles

                cFileInfo = New IO.FileInfo(strFile)
                ' Normal clears ReadOnly, Hidden and System together.
                cFileInfo.Attributes = IO.FileAttributes.Normal

            Next

            Dim strFolders() As String = System.IO.Directory.GetDirectories(strFolder)

            For Each strDir As String In strFolders

                SetFileAttributeNormal(strDir)

            Next

        Catch ex As Exception

        End Try

    End Sub

#End Region 'Delete Folder

    ''' <summary>
    ''' Deletes settings only after the user confirms with OK.
    ''' </summary>
    Private Sub btnResetSetting_Click(sender As Object, e As EventArgs) Handles btnResetSetting.Click
        If MessageBox.Show(My.Resources.SN_DELETE_IRONPRO_SETTINGS.Replace("%s", m_strApplName), "ZendaZo", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
            RemoveAppSettings()
        End If
    End Sub

    ''' <summary>
    ''' Removes every subkey under "VB and VBA Program Settings" whose name starts with the prefix.
    ''' That key is where SaveSetting stores per-user values. The names are compared in upper case.
    ''' </summary>
    Private Sub RemoveAppSettings()

        Try
            Dim currentReg As RegistryKey
            Dim strSubKey() As String
            Dim i As Integer
            ' Opened writable because DeleteSubKeyTree needs write access; if the key does not
            ' exist, nothing is deleted.
            currentReg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings", True)
            If currentReg Is Nothing = False Then
                strSubKey = currentReg.GetSubKeyNames()
                For i = 0 To strSubKey.Length - 1
                    ' Upper-casing first makes the match case-insensitive, so "IronPro" and
                    ' "IRONPRO" subkeys are both removed.
                    If strSubKey(i).ToUpper.StartsWith("IRONPRO") = True Then
                        Try
                            ' The per-subkey Try lets one failed delete leave the remaining
                            ' matches still processed.
                            currentReg.DeleteSubKeyTree(strSubKey(i))
                        Catch
                        End Try
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
