' Loads thread-design reference tables and user presets from tab- or bar-separated text files into
' WinForms combo boxes and dialog controls, picking a metric file or its "_ENG" counterpart from a
' unit flag. Reference tables are read from the BossThread folder under GetLibraryDBFolder, and
' presets from GetPrefsFolder. Each reader goes line by line to end of file, skips lines that
' start with "#", and shows the exception text in a message box when reading fails. Preset IDs tie
' the functions together: the save functions number a new row one past the last item that
' populateComboSettings loaded, and the get and delete functions find rows by that ID. Saved
' numbers use "." as the decimal separator so Val can read them back in any culture.
Imports System.IO
Imports IronCAD

Imports Microsoft.Win32
Imports System.Text

Module DataUtils

#Region "Database"

    ''' <summary>
    ''' Fills cCombo with one ThreadNormative per usable line of the bar-separated BossThread.ini,
    ''' or BossThread_ENG.ini for imperial units, and selects the first entry. The result becomes
    ''' True once at least one entry is added. A missing file, or a file with no usable lines,
    ''' leaves the result at the function's default False.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As Windows.Forms.ComboBox, _
                                       ByVal bEnglishUnit As Boolean) As Boolean
        cCombo.Items.Clear()

        Dim strFileName As String = GetLibraryDBFolder() & "\BossThread\BossThread.ini"
        If bEnglishUnit = True Then
            strFileName = GetLibraryDBFolder() & "\BossThread\BossThread_ENG.ini"
        End If

        If My.Computer.FileSystem.FileExists(strFileName) Then
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {"|"}
                Dim sr As New StreamReader(strFileName, System.Text.Encoding.Default)
                Dim asIni As ThreadNormative
                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        ' Only a "#" in the very first column marks a comment. A line with spaces
                        ' before the "#" is parsed as data.
                        If (Not line.StartsWith("#")) Then
                            ' Splitting keeps empty fields, so an empty column still holds its
                            ' position. A line needs at least five fields, and any fields after
                            ' the fifth are ignored.
                            paramList = line.Split(delimiters, StringSplitOptions.None)
                            If paramList.Length > 4 Then
                                asIni = New ThreadNormative(paramList(0).Trim, paramList(1).Trim, paramList(2).Trim, paramList(3).Trim, paramList(4).Trim)
                                cCombo.Items.Add(asIni)
                                populateComboNorme = True
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

                ' Selecting index 0 means a non-empty list never starts without a selection.
                If cCombo.Items.Count > 0 Then
                    cCombo.SelectedIndex = 0
                End If

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Loads ThreadInfo rows from the tab-separated file strFileName in the BossThread folder.
    ''' Column 1 is passed as text. Columns 0 and 2 to 5 go through Val, so any non-numeric text
    ''' becomes 0. Rows with six or more fields use all six values, rows with four or five fields
    ''' get 0 for the last two values, and shorter rows are skipped. The result is True only when at
    ''' least one row was added.
    ''' </summary>
    Public Function populateComboThreadDim(ByVal cCombo As Windows.Forms.ComboBox, _
                                           ByVal strFileName As String) As Boolean
        cCombo.Items.Clear()
        Dim strPath As String = GetLibraryDBFolder() & "\BossThread\" & strFileName
        If My.Computer.FileSystem.FileExists(strPath) Then

            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)
                Dim asIni As ThreadInfo
                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            ' RemoveEmptyEntries collapses consecutive tabs, so an empty column
                            ' shifts later values left instead of leaving a gap. For example,
                            ' "M6<tab><tab>1" yields two fields, not three.
                            paramList = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                            If paramList.Length > 5 Then
                                ' The argument order differs from the column order: field 1 is
                                ' passed first, then field 0.
                                asIni = New ThreadInfo(paramList(1).Trim, Val(paramList(0).Trim), Val(paramList(2).Trim), Val(paramList(3).Trim), Val(paramList(4).Trim), Val(paramList(5).Trim))
                                cCombo.Items.Add(asIni)
                                populateComboThreadDim = True
                            ElseIf paramList.Length > 3 Then
                                asIni = New ThreadInfo(paramList(1).Trim, Val(paramList(0).Trim), Val(paramList(2).Trim), Val(paramList(3).Trim), 0, 0)
                                cCombo.Items.Add(asIni)
                                populateComboThreadDim = True
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

                If cCombo.Items.Count > 0 Then
                    cCombo.SelectedIndex = 0
                End If

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills cCombo with the first tab-separated field of each line of Length.dat, or
    ''' Length_ENG.dat for imperial units, by delegating to populateCombo.
    ''' </summary>
    Public Function populateLenghtCombo(ByVal cCombo As Windows.Forms.ComboBox, _
                                        ByVal bEnglishUnit As Boolean) As Boolean

        If bEnglishUnit Then
            Return populateCombo(cCombo, "Length_ENG.dat", 0)
        Else
            Return populateCombo(cCombo, "Length.dat", 0)
        End If

    End Function

    ''' <summary>
    ''' Looks up run-out dimensions for dPitch in RunOut.dat and writes them into cBoss.Dg, G1, G2
    ''' and R. The scan keeps the values from the latest row whose first column is not above dPitch.
    ''' The first row whose pitch exceeds dPitch triggers the assignment of those kept values. For
    ''' example, with rows for pitches 1.0, 1.5 and 2.0 and a dPitch of 1.25, the 1.0 row is
    ''' applied.
    ''' </summary>
    Public Function getRunOutData(ByVal dPitch As Double, _
                                  ByVal cBoss As PShape) As Boolean
        Dim strFileName As String = GetLibraryDBFolder() & "\BossThread\RunOut.dat"

        If My.Computer.FileSystem.FileExists(strFileName) Then
            Dim sr As StreamReader = Nothing
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                sr = New StreamReader(strFileName, System.Text.Encoding.Default)

                Dim dMinDiameter As Double
                Dim dMinLength1 As Double
                Dim dMinLength2 As Double
                Dim dRMin As Double

                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                            ' If the very first data row already exceeds dPitch, the four locals
                            ' still hold 0 and zeros are assigned. If no row exceeds dPitch, the
                            ' loop reaches end of file and cBoss is left unchanged.
                            If Val(paramList(0)) > dPitch Then 'found or over upper limit
                                cBoss.Dg = dMinDiameter
                                cBoss.G1 = dMinLength1
                                cBoss.G2 = dMinLength2
                                cBoss.R = dRMin
                                Exit Do
                            Else
                                ' Values are only ever taken from rows at or below dPitch, so the
                                ' lookup acts as a floor search when the file lists pitches in
                                ' ascending order.
                                dMinDiameter = Val(paramList(1))
                                dMinLength1 = Val(paramList(2))
                                dMinLength2 = Val(paramList(3))
                                dRMin = Val(paramList(4))
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If sr IsNot Nothing Then sr.Close()
                Return False
            End Try
        End If
        ' True is also returned when RunOut.dat does not exist, and when no row matched; in both
        ' cases cBoss is untouched.
        Return True
    End Function

    ''' <summary>
    ''' Offers the two pitch choices for a thread diameter, reading one of four tab-separated tables
    ''' chosen by bGas and bEnglishUnit. Like getRunOutData, it keeps the last row whose first
    ''' column is not above dDiameter and acts on the first row that is. The last two columns of the
    ''' kept row become the combo's items, and the first of them becomes its text. For example, with
    ''' rows 8 (1.25, 1) and 10 (1.5, 1.25) and a dDiameter of 9, the combo lists 1.25 and 1 and
    ''' shows 1.25.
    ''' </summary>
    Public Function populatePitchCombo(ByVal cCombo As Windows.Forms.ComboBox, _
                                       ByVal dDiameter As Double, ByVal bGas As Boolean, _
                                       ByVal bEnglishUnit As Boolean) As Boolean
        Dim strFileName As String = ""
        If bEnglishUnit = False Then
            If bGas = True Then
                strFileName = "GASThreadDiameters.dat"
            Else
                strFileName = "ThreadDiameters.dat"
            End If
        Else
            If bGas = True Then
                strFileName = "GASThreadDiameters_ENG.dat"
            Else
                strFileName = "ThreadDiameters_ENG.dat"
            End If
        End If
        ' Both pitches start at 0, so a diameter below the first row yields two entries of "0".
        Dim Pitch1 As Double = 0
        Dim Pitch2 As Double = 0

        cCombo.Items.Clear()
        Dim strPath As String = GetLibraryDBFolder() & "\BossThread\" & strFileName
        If My.Computer.FileSystem.FileExists(strPath) Then
            Dim sr As StreamReader = Nothing
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                sr = New StreamReader(strPath, System.Text.Encoding.Default)

                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                            If Val(paramList(0)) > dDiameter Then 'found or over upper limit
                                ' Double.ToString follows the current culture and may produce a
                                ' comma. The replace keeps the text in the "." form that Val and
                                ' the saved presets use.
                                cCombo.Items.Add(Pitch1.ToString.Replace(",", "."))
                                cCombo.Items.Add(Pitch2.ToString.Replace(",", "."))
                                cCombo.Text = Pitch1.ToString.Replace(",", ".")
                                Exit Do
                            Else
                                ' Pitches are taken from the end of the row, so a row may have any
                                ' number of leading columns as long as its last two are the
                                ' pitches.
                                Pitch1 = Val(paramList(paramList.Length - 2))
                                Pitch2 = Val(paramList(paramList.Length - 1))
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If sr IsNot Nothing Then sr.Close()
                Return False
            End Try
        End If

        ' When no row exceeds dDiameter, or the file is missing, the combo stays empty and True is
        ' still returned.
        Return True
    End Function

    ''' <summary>
    ''' Lists each pitch from Pitch.Dat, or Pitch_ENG.dat for imperial units. It takes the trimmed
    ''' first tab-separated field of each non-comment line, in file order, and does not preselect an
    ''' item.
    ''' </summary>
    Public Function populatePitchCombo(ByVal cCombo As Windows.Forms.ComboBox, _
                                       ByVal bEnglisUnit As Boolean) As Boolean
        Dim strFileName As String = "Pitch.Dat"
        If bEnglisUnit = True Then
            strFileName = "Pitch_ENG.dat"
        End If

        cCombo.Items.Clear()
        Dim strPath As String = GetLibraryDBFolder() & "\BossThread\" & strFileName
        If My.Computer.FileSystem.FileExists(strPath) Then
            Dim sr As StreamReader = Nothing
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                sr = New StreamReader(strPath, System.Text.Encoding.Default)

                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                            cCombo.Items.Add(paramList(0).Trim)
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If sr IsNot Nothing Then sr.Close()
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds field idxField of each non-comment, tab-separated line of strFileName to cCombo. A line
    ''' with too few fields is skipped rather than raising an error; this includes a blank line,
    ''' which splits into no fields under RemoveEmptyEntries. Unlike the thread loaders, it does not
    ''' preselect an item.
    ''' </summary>
    Private Function populateCombo(ByVal cCombo As Windows.Forms.ComboBox, _
                              ByVal strFileName As String, ByVal idxField As Integer) As Boolean
        cCombo.Items.Clear()
        Dim strPath As String = GetLibraryDBFolder() & "\BossThread\" & strFileName
        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)

                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)
                            If idxField < paramList.Length Then
                                cCombo.Items.Add(paramList(idxField))
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch e As Exception
                MessageBox.Show(e.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads saved presets into cCombo as SettingInfo items, built from column 1 (the name) and
    ''' column 0 (the ID via Val), in file order. strBase picks the file family: the default matches
    ''' the dlgBossThread preset files, and "BossThread1Settings" builds the paths used by the
    ''' dlgBossThread1 functions. The save functions take the last item's ID as the highest, so they
    ''' depend on this file order.
    ''' </summary>
    Public Function populateComboSettings(ByVal cCombo As Windows.Forms.ComboBox, _
                                           ByVal bEnglishUnit As Boolean, Optional ByVal strBase As String = "BossThreadSettings") As Boolean
        cCombo.Items.Clear()
        Dim strPath As String = GetPrefsFolder() & "\" & strBase & ".dat"
        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\" & strBase & "_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strPath) Then
            Try

                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)
                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            ' Empty fields are kept so that column positions match what the save
                            ' functions wrote, since an empty text box is saved as an empty field.
                            paramList = line.Split(delimiters, StringSplitOptions.None)
                            cCombo.Items.Add(New SettingInfo(paramList(1), Val(paramList(0))))
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Restores the preset whose ID equals iID into the dlgBossThread controls. The columns mirror
    ''' SaveBossThreadSettings: 0 ID, 1 name, 2 normative index, 3 diameter or thread size, 4
    ''' length, 5 pitch, 6 callout flag, 7 callout text, 8 and 9 callout option flags, 10 manual
    ''' flag. Only the first row with a matching ID is applied.
    ''' </summary>
    Public Function GetBossThreadSettings(ByVal iID As Integer, ByVal cDlg As dlgBossThread, _
                                          ByVal bEnglishUnit As Boolean) As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThreadSettings.dat"
        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\BossThreadSettings_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strPath) Then
            Dim sr As StreamReader = Nothing
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                sr = New StreamReader(strPath, System.Text.Encoding.Default)
                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.None)
                            If Val(paramList(0)) = iID Then
                                ' The normative is set before the size because its index decides
                                ' how column 3 is read. Index 0 means a free diameter for
                                ' txtDiameter; any other index means the display text of a
                                ' ComboThreadDim item.
                                cDlg.ComboNormative.SelectedIndex = Val(paramList(2))
                                If cDlg.ComboNormative.SelectedIndex = 0 Then
                                    cDlg.txtDiameter.Text = paramList(3)
                                Else
                                    ' ComboThreadDim must already hold an item with exactly this
                                    ' text. Otherwise FindStringExact returns -1, which leaves
                                    ' nothing selected.
                                    cDlg.ComboThreadDim.SelectedIndex = cDlg.ComboThreadDim.FindStringExact(paramList(3))
                                End If
                                cDlg.ComboLength.Text = paramList(4)
                                cDlg.ComboPitch.Text = paramList(5)
                                ' Flags were saved as CInt of a Boolean, which gives -1 for True,
                                ' so any nonzero value means checked.
                                cDlg.ToggleCallout.Checked = (Val(paramList(6)) <> 0)
                                cDlg.txtCallout.Text = paramList(7)
                                cDlg.ToggleCalloutH.Checked = (Val(paramList(8)) <> 0)
                                cDlg.toggleCalloutP.Checked = (Val(paramList(9)) <> 0)
                                cDlg.ToggleManual.Checked = (Val(paramList(10)) <> 0)

                                Exit Do
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If sr IsNot Nothing Then sr.Close()
            End Try
        End If

    End Function


    ''' <summary>
    ''' Removes the preset with ID iID. It copies each other line of the preset file to a .new file,
    ''' then renames the original to .bak and the .new file to .dat. The previous .bak is deleted
    ''' first, so only one backup generation exists.
    ''' </summary>
    Public Function DeleteBossThreadSettings(ByVal iID As Integer, ByVal bEnglishUnit As Boolean) As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThreadSettings.dat"
        Dim strNewPath As String = GetPrefsFolder() & "\BossThreadSettings.new"
        Dim strBakPath As String = GetPrefsFolder() & "\BossThreadSettings.bak"
        Dim strBase As String = "BossThreadSettings"

        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\BossThreadSettings_ENG.dat"
            strNewPath = GetPrefsFolder() & "\BossThreadSettings_ENG.new"
            strBakPath = GetPrefsFolder() & "\BossThreadSettings_ENG.bak"
            strBase = "BossThreadSettings_ENG"
        End If

        ' Leftover .new and .bak files are removed first because RenameFile throws when the target
        ' name already exists. This also ensures the writer below starts from an empty .new file.
        If My.Computer.FileSystem.FileExists(strNewPath) Then
            My.Computer.FileSystem.DeleteFile(strNewPath)
        End If
        If My.Computer.FileSystem.FileExists(strBakPath) Then
            My.Computer.FileSystem.DeleteFile(strBakPath)
        End If
        Dim swNew As New StreamWriter(strNewPath, False, System.Text.Encoding.Default)
        Try
            Dim line As String
            Dim paramList As String()
            Dim delimiters As Char() = {Char.Parse(vbTab)}
            Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)
            Do
                line = sr.ReadLine

                If Not line Is Nothing Then
                    ' Comment and blank lines also pass through this test. Val reads them as 0, so
                    ' they are copied unless iID is 0.
                    paramList = line.Split(delimiters, StringSplitOptions.None)
                    If Val(paramList(0)) <> iID Then
                        swNew.WriteLine(line)
                    End If
                End If

            Loop Until line Is Nothing

            ' Both files are closed before renaming because an open handle would block the rename.
            sr.Close()
            swNew.Close()
            ' RenameFile takes only the new file name, not a path, so the renamed files stay in
            ' the preferences folder.
            My.Computer.FileSystem.RenameFile(strPath, strBase & ".bak")
            My.Computer.FileSystem.RenameFile(strNewPath, strBase & ".dat")

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Appends the dialog's current state as a new preset line named strName, in the column order
    ''' GetBossThreadSettings reads. The new ID is one more than the ID of the last item in
    ''' cDlg.ComboSettings: 5 after a last entry with ID 4, or 1 when the combo is empty. This
    ''' matches the file only if the combo was loaded from the same file by populateComboSettings.
    ''' </summary>
    Public Function SaveBossThreadSettings(ByVal strName As String, ByVal cDlg As dlgBossThread, _
                                           ByVal bEnglishUnit As Boolean) As Boolean
        Dim bAppend As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThreadSettings.dat"

        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\BossThreadSettings_ENG.dat"
        End If

        Dim sw As StreamWriter = Nothing
        ' Append mode keeps the existing presets. Without the file, a new one is created.
        If My.Computer.FileSystem.FileExists(strPath) = True Then
            bAppend = True
        Else
            bAppend = False
        End If
        Try
            sw = New StreamWriter(strPath, bAppend, System.Text.Encoding.Default)
            Dim iID As Integer
            If cDlg.ComboSettings.Items.Count > 0 Then
                Dim cSetting As SettingInfo = CType(cDlg.ComboSettings.Items(cDlg.ComboSettings.Items.Count - 1), SettingInfo)
                iID = cSetting.ID
                iID += 1
            Else
                iID = 1
            End If

            ' Str puts a leading space before a positive number, and Val skips that space when the
            ' ID is read back.
            Dim strParams As String = Str(iID) & vbTab & strName & vbTab
            strParams &= cDlg.ComboNormative.SelectedIndex & vbTab

            ' Normative index 0 stores the typed diameter, and any other index stores the selected
            ' thread size's display text. This matches the branch in GetBossThreadSettings.
            If (cDlg.ComboNormative.SelectedIndex = 0) Then
                ' Commas become periods because Val only accepts "." as the decimal separator,
                ' whatever the culture.
                strParams &= cDlg.txtDiameter.Text.Replace(",", ".") & vbTab
            Else
                strParams &= cDlg.ComboThreadDim.SelectedItem.ToString & vbTab
            End If
            strParams &= cDlg.ComboLength.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboPitch.Text.Replace(",", ".") & vbTab

            ' CInt(True) is -1 and CInt(False) is 0. The readers test for nonzero.
            strParams &= CInt(cDlg.ToggleCallout.Checked) & vbTab
            strParams &= cDlg.txtCallout.Text.Replace(",", ".") & vbTab
            strParams &= CInt(cDlg.ToggleCalloutH.Checked) & vbTab
            strParams &= CInt(cDlg.toggleCalloutP.Checked) & vbTab
            strParams &= CInt(cDlg.ToggleManual.Checked)
            sw.WriteLine(strParams)
            sw.Flush()
            sw.Close()

            Return True
        Catch ex As Exception
            SaveBossThreadSettings = False
            If sw IsNot Nothing Then sw.Close()
            MessageBox.Show(ex.ToString(), "CynoLix - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Restores the first preset matching iID into dlgBossThread1, reading the fourteen columns
    ''' written by SaveBossThread1Settings. These are the ID, name, normative index, diameter,
    ''' length, cylinder diameter and length, run-out diameter and length, pitch, callout flag,
    ''' callout text and two callout option flags. Unlike the dlgBossThread variant, the diameter is
    ''' always restored as text, whatever the normative.
    ''' </summary>
    Public Function GetBossThread1Settings(ByVal iID As Integer, ByVal cDlg As dlgBossThread1, _
                                           ByVal bEnglishUnit As Boolean) As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThread1Settings.dat"
        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\BossThread1Settings_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strPath) Then
            Try
                Dim line As String
                Dim paramList As String()
                Dim delimiters As Char() = {Char.Parse(vbTab)}
                Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)
                Do
                    line = sr.ReadLine

                    If Not line Is Nothing Then
                        If (Not line.StartsWith("#")) Then
                            paramList = line.Split(delimiters, StringSplitOptions.None)
                            If Val(paramList(0)) = iID Then
                                cDlg.ComboNormative.SelectedIndex = Val(paramList(2))
                                cDlg.txtDiameter.Text = paramList(3)
                                cDlg.ComboLength.Text = paramList(4)
                                cDlg.ComboCylDiam.Text = paramList(5)
                                cDlg.ComboCylLength.Text = paramList(6)
                                cDlg.ComboRunOutDiam.Text = paramList(7)
                                cDlg.ComboRunOutLength.Text = paramList(8)
                                cDlg.ComboPitch.Text = paramList(9)
                                cDlg.ToggleCallout.Checked = (Val(paramList(10)) <> 0)
                                cDlg.txtCallout.Text = paramList(11)
                                cDlg.ToggleCalloutH.Checked = (Val(paramList(12)) <> 0)
                                cDlg.toggleCalloutP.Checked = (Val(paramList(13)) <> 0)
                                Exit Do
                            End If
                        End If
                    End If

                Loop Until line Is Nothing

                sr.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Function


    ''' <summary>
    ''' Uses the same copy-and-rename removal as DeleteBossThreadSettings, applied to the
    ''' BossThread1Settings files. The previous .bak is replaced by the file as it was just before
    ''' this delete.
    ''' </summary>
    Public Function DeleteBossThread1Settings(ByVal iID As Integer, ByVal bEnglishUnit As Boolean) As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThread1Settings.dat"
        Dim strNewPath As String = GetPrefsFolder() & "\BossThread1Settings.new"
        Dim strBakPath As String = GetPrefsFolder() & "\BossThread1Settings.bak"
        Dim strBase As String = "BossThread1Settings"

        If bEnglishUnit = True Then
            strPath = GetPrefsFolder() & "\BossThread1Settings_ENG.dat"
            strNewPath = GetPrefsFolder() & "\BossThread1Settings_ENG.new"
            strBakPath = GetPrefsFolder() & "\BossThread1Settings_ENG.bak"
            strBase = "BossThread1Settings_ENG"
        End If

        If My.Computer.FileSystem.FileExists(strNewPath) Then
            My.Computer.FileSystem.DeleteFile(strNewPath)
        End If
        If My.Computer.FileSystem.FileExists(strBakPath) Then
            My.Computer.FileSystem.DeleteFile(strBakPath)
        End If
        Dim swNew As New StreamWriter(strNewPath, False, System.Text.Encoding.Default)
        Try
            Dim line As String
            Dim paramList As String()
            Dim delimiters As Char() = {Char.Parse(vbTab)}
            Dim sr As New StreamReader(strPath, System.Text.Encoding.Default)
            Do
                line = sr.ReadLine

                If Not line Is Nothing Then
                    paramList = line.Split(delimiters, StringSplitOptions.None)
                    ' A row is dropped whenever its first field equals iID, so duplicate IDs are
                    ' all removed together.
                    If Val(paramList(0)) <> iID Then
                        swNew.WriteLine(line)
                    End If
                End If

            Loop Until line Is Nothing

            sr.Close()
            swNew.Close()
            My.Computer.FileSystem.RenameFile(strPath, strBase & ".bak")
            My.Computer.FileSystem.RenameFile(strNewPath, strBase & ".dat")

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "CynoLix - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Appends the current state of cDlg to BossThread1Settings.dat (BossThread1Settings_ENG.dat in imperial units) as a new preset named strName.
    ''' </summary>
    Public Function SaveBossThread1Settings(ByVal strName As String, ByVal cDlg As dlgBossThread1, Optional ByVal bEnglishUnit As Boolean = False) As Boolean
        Dim bAppend As Boolean
        Dim strPath As String = GetPrefsFolder() & "\BossThread1Settings.dat"
        If bEnglishUnit Then strPath = GetPrefsFolder() & "\BossThread1Settings_ENG.dat"
        Dim sw As StreamWriter = Nothing
        If My.Computer.FileSystem.FileExists(strPath) = True Then
            bAppend = True
        Else
            bAppend = False
        End If
        Try
            sw = New StreamWriter(strPath, bAppend, System.Text.Encoding.Default)
            Dim iID As Integer
            ' The new ID is the last loaded preset's ID plus one, as in SaveBossThreadSettings;
            ' for example, a last entry with ID 7 gives 8.
            If cDlg.ComboSettings.Items.Count > 0 Then
                Dim cSetting As SettingInfo = CType(cDlg.ComboSettings.Items(cDlg.ComboSettings.Items.Count - 1), SettingInfo)
                iID = cSetting.ID
                iID += 1
            Else
                iID = 1
            End If

            ' Every field, including the last, is followed by a tab. The line therefore ends with
            ' an empty fifteenth field that GetBossThread1Settings never reads.
            Dim strParams As String = Str(iID) & vbTab & strName & vbTab
            strParams &= cDlg.ComboNormative.SelectedIndex & vbTab
            strParams &= cDlg.txtDiameter.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboLength.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboCylDiam.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboCylLength.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboRunOutDiam.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboRunOutLength.Text.Replace(",", ".") & vbTab
            strParams &= cDlg.ComboPitch.Text.Replace(",", ".") & vbTab
            strParams &= CInt(cDlg.ToggleCallout.Checked) & vbTab
            strParams &= cDlg.txtCallout.Text.Replace(",", ".") & vbTab
            strParams &= CInt(cDlg.ToggleCalloutH.Checked) & vbTab
            strParams &= CInt(cDlg.toggleCalloutP.Checked) & vbTab
            sw.WriteLine(strParams)
            sw.Flush()
            sw.Close()

            Return True
        Catch ex As Exception
            ' The writer is closed before the message box appears, so the file handle is released
            ' while the message stays open.
            SaveBossThread1Settings = False
            If sw IsNot Nothing Then sw.Close()
            MessageBox.Show(ex.ToString(), "CynoLix - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


#End Region

End Module
