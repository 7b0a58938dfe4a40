Imports Microsoft.Win32
Imports System.Text
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal


''' <summary>
''' Registers an add-in with, or removes it from, every host installation listed as a subkey of the
''' machine-wide New User Settings key, with installations sorted into three families by subkey-name
''' prefix and passed on as family codes 0, 1 and 2. main picks the mode from the first command-line
''' argument, gathers the three lists, and for each chosen installation runs installIronPRO, which
''' writes COM and Applications registrations, custom property names, open catalogs and catalog
''' sets, then copies templates. Installations left unchecked in the selection dialog are cleaned by
''' removeIronPRO. Nearly every step reads the product variant (IsICMechanical, IsICVellavik) and
''' the application folder (GetAppFolder) fresh from the machine registry rather than from module
''' state. The order matters: SetLockID runs first, the add-in's start flag is reset after
''' installing, and setUserRegisters runs last to copy the machine product key into the current
''' user's hive.
''' </summary>
Module IPROInstallation

    '=====================================
    '= Constants
    '=====================================
    Private Const m_strKey As String = "PLACEHOLDER_KEY_32_CHARACTERS___"
    ''' <summary>
    ''' Key and IV used only by encryptyString, which turns each into bytes with ASCII encoding; the
    ''' key must encode to 16, 24 or 32 bytes and the IV to 16, or the assignment to the Rijndael
    ''' object throws.
    ''' </summary>
    Private Const m_strIV As String = "PLACEHOLDER_IV16"


    ''' <summary>
    ''' Entry point with three modes: "Uninstall" strips the add-in from every installation found,
    ''' "ClearSettings" deletes saved per-user settings, and anything else installs. The exact,
    ''' case-sensitive argument match decides the mode. Exit Function in the first two modes returns
    ''' the Integer default of 0, the same value as the final Return, and skips setUserRegisters.
    ''' </summary>
    <STAThread()> Public Function main(ByVal cmdArgs As String()) As Integer
        ' Each list stays Nothing when its finder matches no subkey or cannot open the registry
        ' key, and every consumer below checks for Nothing before using it.
        Dim strICList As String() = Nothing
        Dim strICListIV As String() = Nothing
        Dim strICListSP As String() = Nothing

        'LICENSE ID
        SetLockID()

        ' When True the selection dialog is never shown and every found installation is treated as
        ' selected.
        Dim iStartedByInstaller As Boolean = False

        ' If IPRO is installed silently there is a registry key named IPROInstallationMode
        If IsStartedByInstaller() Then
            iStartedByInstaller = True
            ResetIsStartedByInstaller()
        End If

        '
        ' IF "UNINSTALL" IS SPECIFIED, REMOVE IRONPRO FROM ALL IC INSTALLATIONS FOUND
        '
        If cmdArgs.Length > 0 Then
            ' Each family is removed inside its own Try, so a registry failure in one family does
            ' not stop removal from the next.
            If cmdArgs(0) = "Uninstall" Then

                Try
                    strICList = getIronCADInstalled()
                    If Not strICList Is Nothing Then
                        removeIronPRO(strICList, 0)
                    End If
                Catch ex As Exception
                End Try
                Try
                    strICListIV = getInovateInstalled()
                    If Not strICListIV Is Nothing Then
                        removeIronPRO(strICListIV, 1)
                    End If
                Catch ex As Exception
                End Try
                Try
                    strICListSP = getSalesPointInstalled()
                    If Not strICListSP Is Nothing Then
                        removeIronPRO(strICListSP, 2)
                    End If
                Catch ex As Exception
                End Try

                ' Uninstall ends here, so setUserRegisters and the start-flag reset below do not
                ' run.
                Exit Function
            Else
                ' ClearSettings deletes only the per-user saved settings; host registrations are
                ' left untouched.
                If cmdArgs(0) = "ClearSettings" Then
                    RemoveAppSettings()
                    Exit Function
                Else
                    ' Any other first argument, such as a source drive path, also switches to
                    ' unattended mode, so passing a path suppresses the dialog exactly as the
                    ' silent-install marker does.
                    iStartedByInstaller = True
                End If
            End If
        End If

        Dim iICNumber As Integer
        Dim iIVNumber As Integer
        Dim iSPNumber As Integer

        '
        ' RETRIEVE LIST OF IRONCAD INSTALLED
        '
        strICList = getIronCADInstalled()
        strICListIV = getInovateInstalled()
        strICListSP = getSalesPointInstalled()

        '
        ' INSTALL IRONPRO ON IRONCAD INSTALLATIONS FOUND
        ' SHOW DIALOG ONLY IF NEEDED
        '
        If (Not strICList Is Nothing) Or (Not strICListIV Is Nothing) Or (Not strICListSP Is Nothing) Then

            ' Counts start at 0 and stay there for a Nothing list, because reading Length on
            ' Nothing throws a NullReferenceException that the empty Catch below swallows.
            iICNumber = 0
            iIVNumber = 0
            iSPNumber = 0
            Try
                iICNumber = strICList.Length
            Catch ex As Exception

            End Try
            Try
                iIVNumber = strICListIV.Length
            Catch ex As Exception

            End Try
            Try
                iSPNumber = strICListSP.Length
            Catch ex As Exception

            End Try

            ' The dialog path is taken only when some family has two or more installations; counts
            ' of 1, 1 and 0, for example, go to the Else branch, which installs everything found
            ' without asking.
            If iICNumber > 1 Or iIVNumber > 1 Or iSPNumber > 1 Then

                ' The dialog receives all three full lists; the Selected and NotSelected
                ' properties read later are filled by the dialog itself or, in unattended mode, by
                ' the assignments below.
                Dim dlgSel As New dlgICSelection
                dlgSel.ICList = strICList
                dlgSel.IVList = strICListIV
                dlgSel.SPList = strICListSP
                If Not iStartedByInstaller Then
                    Dim dr As DialogResult = dlgSel.ShowDialog

                    ' Abort or Cancel leaves before any host registration is written; only the
                    ' work done by SetLockID has already happened.
                    If dr = Windows.Forms.DialogResult.Abort Or dr = Windows.Forms.DialogResult.Cancel Then
                        Exit Function
                    End If
                Else
                    ' In unattended mode the full lists are copied into the Selected properties,
                    ' so the install and disable steps below use the same property paths in both
                    ' modes.
                    dlgSel.ICSelected = strICList
                    dlgSel.IVSelected = strICListIV
                    dlgSel.SPSelected = strICListSP
                End If

                ' One Try covers all three families, so an exception escaping installIronPRO for
                ' one family skips the families after it in this block; the count guards skip
                ' families with no installations.
                Try
                    If iICNumber > 0 Then
                        installIronPRO(dlgSel.ICSelected, 0)
                    End If
                    If iIVNumber > 0 Then
                        installIronPRO(dlgSel.IVSelected, 1)
                    End If
                    If iSPNumber > 0 Then
                        installIronPRO(dlgSel.SPSelected, 2)
                    End If
                Catch ex As Exception

                End Try

                ' Removing the deselected installations lets a rerun of the dialog withdraw the
                ' add-in from hosts the user unchecks.
                Try
                    If iICNumber > 0 Then
                        removeIronPRO(dlgSel.ICNotSelected, 0)
                    End If

                    If iIVNumber > 0 Then
                        removeIronPRO(dlgSel.IVNotSelected, 1)
                    End If
                    If iSPNumber > 0 Then
                        removeIronPRO(dlgSel.SPNotSelected, 2)
                    End If
                Catch ex As Exception

                End Try

                ' Runs after installing so the OpenOption value is set only for the installations
                ' that now carry the add-in.
                Try
                    If iICNumber > 0 Then
                        disableVisualLoad(dlgSel.ICSelected)
                    End If

                    If iIVNumber > 0 Then
                        disableVisualLoad(dlgSel.IVSelected)
                    End If
                    If iSPNumber > 0 Then
                        disableVisualLoad(dlgSel.SPSelected)
                    End If
                Catch ex As Exception

                End Try

                ' Writes DontStartUpAddIn = 0 in the current user's product key, creating that key
                ' if needed, so the add-in may start with the host.
                SetOkToStopIPROAddin(0)

                '
                ' IF COMMAND LINE ARGUMENT [0] = DRIVE LETTER, LOOP THROUGH DIRECTORIES//FILES IN Path\fscommand\SM_ICFiles
                ' COPY ALL FILES FOUND INTO THE SAME PATH IN IRONCAD INSTALLATION DIRECTORIES
                ' THIS IS REQUIRED FOR INSTALLING FLEX LICENSES FOR EQUIPMENT CATALOGS
                '
                If cmdArgs.Length > 0 Then
                    Dim strDriveLetterInstCD As String = ""
                    Try
                        Try
                            ' GetDriveInfo throws for an argument that is not a usable drive or
                            ' path, leaving the drive string empty; for "E:\" DriveInfo.Name is
                            ' "E:\".
                            Dim diCD As DriveInfo = My.Computer.FileSystem.GetDriveInfo(cmdArgs(0))
                            strDriveLetterInstCD = diCD.Name
                        Catch exDriveLetterInstCD As Exception
                        End Try

                        '
                        ' If I'm starting the application from CD copy helper files
                        If strDriveLetterInstCD <> "" Then
                            Try
                                ' Strips the root backslash so the folder test builds a clean
                                ' path: "E:\" becomes "E:" and the test checks
                                ' "E:\fscommand\SM_ICFiles".
                                If strDriveLetterInstCD.Contains(":\") Then
                                    strDriveLetterInstCD = strDriveLetterInstCD.Replace("\", "")
                                End If
                                If My.Computer.FileSystem.DirectoryExists(strDriveLetterInstCD & "\fscommand\SM_ICFiles") Then
                                    ' Only the first family's selected installations receive the
                                    ' extra files; the trailing backslash is needed because
                                    ' copyExtraFilesToIC appends a year folder name directly.
                                    copyExtraFiles(strDriveLetterInstCD & "\fscommand\SM_ICFiles\", dlgSel.ICSelected)
                                End If
                            Catch exCD As Exception
                            End Try
                        End If

                        Try
                            Dim strAppFolder As String = GetAppFolder()

                            ' Copy also license file if I start application from installation CD
                            If My.Computer.FileSystem.FileExists(cmdArgs(0) & "IronPROXT.lic") Then
                                ' The license file name is appended straight to the argument, so
                                ' the argument must end with a backslash (for example "E:\").
                                ' CopyFile does not overwrite, so an existing copy in the
                                ' application folder makes it throw and the inner Catch skips the
                                ' move below.
                                My.Computer.FileSystem.CopyFile(cmdArgs(0) & "IronPROXT.lic", strAppFolder & "IronPROXT.lic")

                                '
                                ' Copy licence file to CommonApplicationData as license file cannot be written
                                ' from DonShellServer with a low integrity level
                                Dim strLicencePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Prirevo\Licensing\"
                                ' The shared licensing folder under CommonApplicationData is
                                ' created on first use before its permissions are changed.
                                If Not Directory.Exists(strLicencePath) Then
                                    Directory.CreateDirectory(strLicencePath)
                                End If
                                ' Adds an inheritable Everyone full-control rule so that processes
                                ' with lower rights can later write the license file in this
                                ' folder.
                                GrantFullControlToEveryone(strLicencePath)
                                ' MoveFile removes the file from the medium path; the copy in the
                                ' application folder was made just before.
                                My.Computer.FileSystem.MoveFile(cmdArgs(0) & "IronPROXT.lic", strLicencePath & "IronPROXT.lic")
                            End If
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' Only failures outside the inner Try blocks reach this message box; in
                        ' this branch most steps swallow their own exceptions.
                        MessageBox.Show(ex.ToString)
                    End Try
                End If


            Else
                ' Install if only one IC installation exists
                Try
                    ' Each family is installed in its own Try; installIronPRO returns at once for
                    ' a Nothing list, so families with no installations cost nothing.
                    installIronPRO(strICList, 0)
                Catch ex As Exception

                End Try
                Try
                    installIronPRO(strICListIV, 1)
                Catch ex As Exception

                End Try
                Try
                    installIronPRO(strICListSP, 2)
                Catch ex As Exception

                End Try
                ' Here the start flag is reset before disabling visual load, the reverse of the
                ' dialog branch; the two steps touch different keys, so the order does not change
                ' the result.
                SetOkToStopIPROAddin(0)

                Try
                    disableVisualLoad(strICList)
                Catch ex As Exception

                End Try
                Try
                    disableVisualLoad(strICListIV)
                Catch ex As Exception

                End Try
                Try
                    disableVisualLoad(strICListSP)
                Catch ex As Exception

                End Try
                '
                ' IF COMMAND LINE ARGUMENT [0] = DRIVE LETTER, LOOP THROUGH DIRECTORIES//FILES IN Path\fscommand\SM_ICFiles
                ' COPY ALL FILES FOUND INTO THE SAME PATH IN IRONCAD INSTALLATION DIRECTORIES
                ' THIS IS REQUIRED FOR INSTALLING FLEX LICENSES FOR EQUIPMENT CATALOGS
                '
                If cmdArgs.Length > 0 Then
                    Dim strDriveLetterInstCD As String = ""
                    ' Unlike the dialog branch, the drive and license steps here share one Try, so
                    ' any failure after the drive lookup shows the message box and skips the
                    ' remaining steps.
                    Try
                        Try
                            Dim diCD As DriveInfo = My.Computer.FileSystem.GetDriveInfo(cmdArgs(0))
                            strDriveLetterInstCD = diCD.Name
                        Catch exDriveLetterInstCD As Exception
                        End Try
                        '
                        ' If I'm starting the application from CD copy helper files
                        If strDriveLetterInstCD <> "" Then

                            If strDriveLetterInstCD.Contains(":\") Then
                                strDriveLetterInstCD = strDriveLetterInstCD.Replace("\", "")
                            End If
                            If My.Computer.FileSystem.DirectoryExists(strDriveLetterInstCD & "\fscommand\SM_ICFiles") Then
                                ' With no dialog the full first-family list receives the extra
                                ' files.
                                copyExtraFiles(strDriveLetterInstCD & "\fscommand\SM_ICFiles\", strICList)
                            End If
                        End If

                        Dim strAppFolder As String = GetAppFolder()

                        ' Copy also license file if I start application from installation CD 
                        If My.Computer.FileSystem.FileExists(cmdArgs(0) & "IronPROXT.lic") Then
                            My.Computer.FileSystem.CopyFile(cmdArgs(0) & "IronPROXT.lic", strAppFolder & "IronPROXT.lic")

                            '
                            ' Copy licence file to CommonApplicationData as license file cannot be written
                            ' from DonShellServer with a low integrity level
                            Dim strLicencePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Prirevo\Licensing\"
                            If Not Directory.Exists(strLicencePath) Then
                                Directory.CreateDirectory(strLicencePath)
                            End If
                            GrantFullControlToEveryone(strLicencePath)
                            My.Computer.FileSystem.MoveFile(cmdArgs(0) & "IronPROXT.lic", strLicencePath & "IronPROXT.lic")
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try

                End If
            End If

        End If

        ' Runs after either install path and also when no installation was found, keeping the
        ' user's product key in step with the machine key.
        setUserRegisters()


        Return 0
    End Function

    '=====================================
    '= Get list of IronCAD installed
    '=====================================
    Private Function getIronCADInstalled() As String()
        ' Finds first-family installations: subkeys of the machine New User Settings key whose
        ' upper-cased names start with this function's prefix. A missing key makes OpenSubKey
        ' return Nothing, GetSubKeyNames throw, and the function return Nothing. The doubled
        ' backslashes are literal in VB strings; the .NET RegistryKey class collapses them into
        ' single separators.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strICList As String()
        Dim strRet As String() = Nothing
        Dim iICCount As Integer

        Try
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            strICList = regKey.GetSubKeyNames
            iICCount = 0

            ' The array grows by one slot per match, so the result holds only matching names, in
            ' registry enumeration order, and is Nothing rather than empty when nothing matches.
            For i = 0 To strICList.Length - 1
                If strICList(i).ToUpper.StartsWith("IRONCAD") Then
                    ReDim Preserve strRet(iICCount)
                    strRet(iICCount) = strICList(i)
                    iICCount = iICCount + 1
                End If
            Next i

        Catch ex As Exception


        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Same scan as getIronCADInstalled with a different name prefix; main passes its results with
    ''' family code 1.
    ''' </summary>
    Private Function getInovateInstalled() As String()
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strICList As String()
        Dim strRet As String() = Nothing
        Dim iICCount As Integer

        Try
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            strICList = regKey.GetSubKeyNames
            iICCount = 0

            For i = 0 To strICList.Length - 1
                If strICList(i).ToUpper.StartsWith("INOVATE") Then
                    ReDim Preserve strRet(iICCount)
                    strRet(iICCount) = strICList(i)
                    iICCount = iICCount + 1
                End If
            Next i

        Catch ex As Exception

        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Same scan again with a third prefix; main passes its results with family code 2.
    ''' </summary>
    Private Function getSalesPointInstalled() As String()
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strICList As String()
        Dim strRet As String() = Nothing
        Dim iICCount As Integer

        Try
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            strICList = regKey.GetSubKeyNames
            iICCount = 0

            For i = 0 To strICList.Length - 1
                If strICList(i).ToUpper.StartsWith("SALESPOINT") Then
                    ReDim Preserve strRet(iICCount)
                    strRet(iICCount) = strICList(i)
                    iICCount = iICCount + 1
                End If
            Next i

        Catch ex As Exception

        End Try

        Return strRet
    End Function


    ''' <summary>
    ''' Installs into each named installation of one family, in a fixed order: thread definitions,
    ''' COM and Applications registration, the extra add-in entry, custom properties, open catalogs,
    ''' catalog sets, then templates. iIC is only passed through; setThreadCosmeticToIronCADRegistry
    ''' and setCustomTitle skip family 1.
    ''' </summary>
    Private Sub installIronPRO(ByVal strICList As String(), ByVal iIC As Integer)

        ' Nothing and empty lists are both no-ops, which lets main pass finder results without
        ' checking them.
        If strICList Is Nothing Then Exit Sub
        If strICList.Length = 0 Then Exit Sub

        For i As Integer = 0 To strICList.Length - 1
            setThreadCosmeticToIronCADRegistry(strICList(i), iIC)
            setAddInIronPRO(strICList(i), iIC)
            ' Takes no installation argument, so the same machine-wide entries are rewritten once
            ' for each installation in the loop; CreateSubKey and SetValue leave the same end
            ' state each time.
            setEspritAddIn()
            setCustomTitles(strICList(i), iIC)
            setOpenCatalogs(strICList(i), iIC)
            AddCatalogSet(strICList(i), iIC)
            copyTemplates(strICList(i), iIC)

        Next
    End Sub


    ''' <summary>
    ''' Reverses installation for each named installation: Applications entries, custom property
    ''' names and both kinds of catalog entries; it does not delete copied template folders.
    ''' </summary>
    Private Sub removeIronPRO(ByVal strICList As String(), ByVal iIC As Integer)

        If strICList Is Nothing Then Exit Sub
        If strICList.Length = 0 Then Exit Sub

        For i As Integer = 0 To strICList.Length - 1
            removeAddIn(strICList(i), iIC)
            removeCustomTitles(strICList(i), iIC)
            RemoveCatalogs(strICList(i), iIC)
            RemoveCatalogSet(strICList(i), iIC)

        Next

    End Sub

    ''' <summary>
    ''' Applies copyExtraFilesToIC to each installation name; Nothing and empty lists do nothing.
    ''' </summary>
    Private Sub copyExtraFiles(ByVal strSourceDir As String, ByVal strICList As String())
        If strICList Is Nothing Then Exit Sub
        If strICList.Length = 0 Then Exit Sub

        For i As Integer = 0 To strICList.Length - 1
            copyExtraFilesToIC(strSourceDir, strICList(i))
        Next
    End Sub

    ''' <summary>
    ''' Copies a versioned helper tree from the installation medium into one installation's install
    ''' folder, after moving aside the existing localized folders it replaces.
    ''' </summary>
    Private Sub copyExtraFilesToIC(ByVal strSourceDir As String, ByVal strICVersion As String)
        Dim strICYear As String = ""
        ' Only version names listed here map to a source year folder; for any other name the year
        ' stays empty and the method returns without touching the install folder.
        Select Case strICVersion
            Case "IRONCAD 17.0"
                strICYear = "2015"
        End Select

        If strICYear = "" Then
            Exit Sub
        End If

        ' The source directory must already end with a backslash; for example
        ' "E:\fscommand\SM_ICFiles\" plus "2015" gives the folder whose files are copied.
        If Not My.Computer.FileSystem.DirectoryExists(strSourceDir & strICYear) Then
            Exit Sub
        End If

        '
        ' Rename original en-us folder
        Dim strEntryKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Directories"
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            ' The install path read here is later joined with "AppData\en-us" with no separator,
            ' so it is expected to end with a backslash.
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
            Dim strICEnvPath As String = CType(regKey.GetValue("Install"), String)

            Try
                Dim strEnUsPath As String = strICEnvPath & "AppData\en-us"
                ' The existing en-us folder is renamed and an empty one created in its place; if
                ' the renamed folder already exists from an earlier run the rename throws, the
                ' Catch skips the CreateDirectory, and the old folder stays in place.
                My.Computer.FileSystem.RenameDirectory(strEnUsPath, "en-us_OLD")
                My.Computer.FileSystem.CreateDirectory(strEnUsPath)
            Catch ex As Exception
            End Try

            Try
                Dim strEnUsPath As String = strICEnvPath & "bin\CAXADraft\Template\en-US\"
                My.Computer.FileSystem.RenameDirectory(strEnUsPath, "en-us_OLD")
                My.Computer.FileSystem.CreateDirectory(strEnUsPath)
            Catch ex As Exception
            End Try

            ' A modeless progress dialog whose bar maximum is the number of files found in the
            ' whole source tree.
            Dim formCopying As New dlgCopyFiles
            Dim strFiles As String() = IO.Directory.GetFiles(strSourceDir & strICYear, "*.*", IO.SearchOption.AllDirectories)
            formCopying.Text = "Copy of " & strFiles.Length & "elements..."
            formCopying.ProgressBar.Minimum = 0
            formCopying.ProgressBar.Value = formCopying.ProgressBar.Minimum
            formCopying.ProgressBar.Maximum = strFiles.Length
            formCopying.Show()

            For Each strSource As String In strFiles
                Try
                    Dim fi As IO.FileInfo = New IO.FileInfo(strSource)
                    ' Rebuilds each file's relative folder under the install path: for source root
                    ' "E:\fscommand\SM_ICFiles\2015" and a file in "...\2015\AppData\en-us", the
                    ' substring is "\AppData\en-us" and the destination becomes the install path
                    ' plus "\\AppData\en-us\", whose doubled separator Windows accepts.
                    Dim strDestination As String = strICEnvPath & "\" & fi.DirectoryName.Substring((strSourceDir & strICYear).Length) & "\"
                    If Not System.IO.Directory.Exists(strDestination) Then
                        System.IO.Directory.CreateDirectory(strDestination)
                    End If

                    ' Overwrites existing files; a file that fails to copy is skipped by the empty
                    ' Catch without moving the progress bar.
                    System.IO.File.Copy(strSource, strDestination & fi.Name, True)
                    ' DoEvents before and after the label and bar updates lets the dialog repaint
                    ' during the loop, which runs on the UI thread.
                    Application.DoEvents()
                    formCopying.lblFileName.Text = strSource
                    formCopying.ProgressBar.Value += 1
                    formCopying.ProgressBar.Update()
                    Application.DoEvents()

                Catch ex As Exception
                End Try
            Next
            formCopying.Close()
            formCopying.Dispose()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes VisualLoad = 0 under each installation's per-user OpenOption key; an installation
    ''' without that key is skipped rather than having the key created.
    ''' </summary>
    Private Sub disableVisualLoad(ByVal strICList As String())

        If strICList Is Nothing Then Exit Sub
        If strICList.Length = 0 Then Exit Sub

        For i As Integer = 0 To strICList.Length - 1
            ' Per-user keys omit the New User Settings level, so the installation name sits
            ' directly under the host's Software key.
            Dim strEntryKey As String = "Software\\IronCAD\\" & strICList(i) & "\\OpenOption"

            Try
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
                If Not regKey Is Nothing Then
                    regKey.SetValue("VisualLoad", 0)
                End If

            Catch ex As Exception


            End Try
        Next

    End Sub
    ''' <summary>
    ''' Adds an add-in entry under another application's AddIns key, once in the native registry
    ''' view and once under Wow6432Node, the 32-bit view. Each entry is written only if its parent
    ''' AddIns key already exists; CreateSubKey opens an existing entry, so reruns overwrite the
    ''' same three values.
    ''' </summary>
    Private Sub setEspritAddIn()

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim regSubKey As Microsoft.Win32.RegistryKey
        Dim strEntryKey As String

        Try
            strEntryKey = "SOFTWARE\D.P.Technology\ESPRIT\20\AddIns"
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
            If Not regKey Is Nothing Then
                regSubKey = regKey.CreateSubKey("IPROEspritToIc.EspritToIC")
                If regSubKey IsNot Nothing Then
                    regSubKey.SetValue("Description", "Integration with IronCAD")
                    regSubKey.SetValue("FriendlyName", "Integration with IronCAD")
                    ' LoadBehavior is stored as a DWORD; the number is written as the target
                    ' application expects it.
                    regSubKey.SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            strEntryKey = "SOFTWARE\Wow6432Node\D.P.Technology\ESPRIT\AddIns"
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
            If Not regKey Is Nothing Then
                regSubKey = regKey.CreateSubKey("IPROEsprit19ToIc.EspritToIC")
                If regSubKey IsNot Nothing Then
                    regSubKey.SetValue("Description", "Integration with IronCAD")
                    regSubKey.SetValue("FriendlyName", "Integration with IronCAD")
                    regSubKey.SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    '=====================================
    '= Set add_in into registry
    '=====================================
    Private Sub setAddInIronPRO(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Registers three COM classes for the host and adds each to the per-user and new-user
        ' Applications lists of one installation. The name of the first class follows the product
        ' variant: the IsICMechanical check wins, then IsICVellavik, otherwise the default name.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim regSubKey As Microsoft.Win32.RegistryKey
        Dim regSubKeyCat As Microsoft.Win32.RegistryKey
        Dim strEntryKey As String
        Dim strSubKey As String
        Dim strAddInName As String = "IronPROXT"

        If IsICMechanical() Then
            strAddInName = "ICMechanical"
        Else
            If IsICVellavik() Then
                strAddInName = "IC-Vellavik"
            End If
        End If

        Try
            strEntryKey = "CLSID\\{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}"
            ' The CLSID key must already exist, since OpenSubKey does not create it; if it is
            ' missing the NullReferenceException on the next line jumps to the outer Catch and
            ' skips this class's Applications entries as well.
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Description")
            regSubKeyCat.SetValue("", strAddInName)

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Name")
            regSubKeyCat.SetValue("", strAddInName)

            ' Implemented categories
            strEntryKey = "CLSID\\{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}\\Implemented Categories"
            ' The same two category GUIDs are written both as implemented and as required
            ' categories of the class.
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' IDrawBoard_IsPre7Calculation add-in
            regKey.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")

            ' Pre-render category add-in
            regKey.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")

            ' Required categories
            strEntryKey = "CLSID\\{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)
            regSubKeyCat = regKey.CreateSubKey("Required Categories")

            ' IDrawBoard_IsPre7Calculation add-in
            regSubKeyCat.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")


            ' Pre-render category add-in
            regSubKeyCat.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")


            ' The per-user and new-user writes sit in separate Try blocks, so a missing per-user
            ' Applications key does not stop the machine-wide entry.
            Try
                strSubKey = "Software\\IronCAD\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey(strAddInName)
                ' The subkey's default value holds the class's CLSID string, which ties the
                ' Applications entry to the COM class registered above.
                regSubKey.SetValue("", "{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}")
                ' Only this first class is set to load on startup and be listed; the next two
                ' classes are registered with both flags at 0.
                regSubKey.SetValue("LoadOnStartup", 1, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 1, RegistryValueKind.DWord)
            Catch ex As Exception
            End Try

            Try
                strSubKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey(strAddInName)
                regSubKey.SetValue("", "{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}")
                regSubKey.SetValue("LoadOnStartup", 1, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 1, RegistryValueKind.DWord)

            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try

        ' Second class, registered the same way under fixed names, with LoadOnStartup and
        ' ShowInList both 0 in both hives.
        Try
            strEntryKey = "CLSID\\{D36F61E8-2353-4D7E-8BAF-4EABDA86594A}"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Description")
            regSubKeyCat.SetValue("", "IronPROXT-Esprit")

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Name")
            regSubKeyCat.SetValue("", "IronPROXT_Esprit")

            ' Implemented categories
            strEntryKey = "CLSID\\{D36F61E8-2353-4D7E-8BAF-4EABDA86594A}\\Implemented Categories"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' IDrawBoard_IsPre7Calculation add-in
            regKey.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")

            ' Pre-render category add-in
            regKey.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")

            ' Required categories
            strEntryKey = "CLSID\\{D36F61E8-2353-4D7E-8BAF-4EABDA86594A}"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)
            regSubKeyCat = regKey.CreateSubKey("Required Categories")

            ' IDrawBoard_IsPre7Calculation add-in
            regSubKeyCat.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")


            ' Pre-render category add-in
            regSubKeyCat.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")


            Try
                strSubKey = "Software\\IronCAD\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey("IronPROXT_Esprit")
                regSubKey.SetValue("", "{D36F61E8-2353-4D7E-8BAF-4EABDA86594A}")
                regSubKey.SetValue("LoadOnStartup", 0, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 0, RegistryValueKind.DWord)
            Catch ex As Exception
            End Try

            Try
                strSubKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey("IronPROXT_Esprit")
                regSubKey.SetValue("", "{D36F61E8-2353-4D7E-8BAF-4EABDA86594A}")
                regSubKey.SetValue("LoadOnStartup", 0, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 0, RegistryValueKind.DWord)

            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try

        ' Third class, registered the same way, with startup and list flags at 0.
        Try

            strEntryKey = "CLSID\\{FF0833D8-0DE3-48BF-800C-F36740EF432A}"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Description")
            regSubKeyCat.SetValue("", "IronPROXT Batch AddIn Manager")

            ' Write descriptive name
            regSubKeyCat = regKey.CreateSubKey("Name")
            regSubKeyCat.SetValue("", "IronPROXT_BAM")

            ' Implemented categories
            strEntryKey = "CLSID\\{FF0833D8-0DE3-48BF-800C-F36740EF432A}\\Implemented Categories"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)

            ' IDrawBoard_IsPre7Calculation add-in
            regKey.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")

            ' Pre-render category add-in
            regKey.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")

            ' Required categories
            strEntryKey = "CLSID\\{FF0833D8-0DE3-48BF-800C-F36740EF432A}"
            regKey = My.Computer.Registry.ClassesRoot.OpenSubKey(strEntryKey, True)
            regSubKeyCat = regKey.CreateSubKey("Required Categories")

            ' IDrawBoard_IsPre7Calculation add-in
            regSubKeyCat.CreateSubKey("{35B059DB-BDA6-4d16-AF33-7309088286DC}")


            ' Pre-render category add-in
            regSubKeyCat.CreateSubKey("{6CA5004A-8CD0-454d-88BA-E9700C9789A6}")


            Try
                strSubKey = "Software\\IronCAD\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey("IronPROXT_BAM")
                regSubKey.SetValue("", "{FF0833D8-0DE3-48BF-800C-F36740EF432A}")
                regSubKey.SetValue("LoadOnStartup", 0, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 0, RegistryValueKind.DWord)
            Catch ex As Exception
            End Try

            Try
                strSubKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Applications"
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strSubKey, True)

                regSubKey = regKey.CreateSubKey("IronPROXT_BAM")
                regSubKey.SetValue("", "{FF0833D8-0DE3-48BF-800C-F36740EF432A}")
                regSubKey.SetValue("LoadOnStartup", 0, RegistryValueKind.DWord)
                regSubKey.SetValue("ShowInList", 0, RegistryValueKind.DWord)

            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try
    End Sub

    '=====================================
    '= Remove add_in from registry
    '=====================================
    Private Sub removeAddIn(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Deletes the add-in's Applications entries for one installation, using the same
        ' variant-dependent name as setAddInIronPRO.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strAddInName As String = "IronPROXT"

        If IsICMechanical() Then
            strAddInName = "ICMechanical"
        Else
            If IsICVellavik() Then
                strAddInName = "IC-Vellavik"
            End If
        End If

        Try
            Dim strSubKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Applications"

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strSubKey, True)
            ' DeleteSubKey without the second argument throws when the entry is absent, so each
            ' machine-wide delete has its own Try to keep one missing entry from blocking the
            ' other.
            regKey.DeleteSubKey(strAddInName)
        Catch ex As Exception

        End Try

        Try
            Dim strSubKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Applications"

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strSubKey, True)
            regKey.DeleteSubKey("IronPROXT_BAM")
        Catch ex As Exception

        End Try

        Try
            Dim strSubKey As String = "Software\\IronCAD\\" & strICVersion & "\\Applications"

            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strSubKey, True)
            ' Passing False makes a missing entry a no-op, so both per-user deletes can share one
            ' Try.
            regKey.DeleteSubKey(strAddInName, False)
            regKey.DeleteSubKey("IronPROXT_BAM", False)
        Catch ex As Exception

        End Try


    End Sub

    '=====================================
    '= Set custom titles into registry
    '=====================================
    Private Sub setCustomTitles(ByVal strICVersion As String, ByVal iIC As Integer)

        ' Adds four custom property names with their types; each call skips names already present,
        ' so rerunning the installer adds no duplicates.
        setCustomTitle(strICVersion, "FLD_ID", "Number", iIC)

        setCustomTitle(strICVersion, "FLD_Title", "Text", iIC)

        setCustomTitle(strICVersion, "FLD_Prj", "Text", iIC)

        setCustomTitle(strICVersion, "FLD_Label", "Text", iIC)

    End Sub

    '=====================================
    '= Remove custom titles into registry
    '=====================================
    Private Sub removeCustomTitles(ByVal strICVersion As String, ByVal iIC As Integer)

        ' Removes the same four names that setCustomTitles adds.
        RemoveCustomName(strICVersion, "FLD_ID", iIC)

        RemoveCustomName(strICVersion, "FLD_Title", iIC)

        RemoveCustomName(strICVersion, "FLD_Prj", iIC)

        RemoveCustomName(strICVersion, "FLD_Label", iIC)

    End Sub

    '=====================================
    '= Add catalog set
    '=====================================
    Private Sub AddCatalogSet(ByVal strICVersion As String, ByVal iIC As Integer)

        ' Builds the catalog set under every language subkey of one installation, except for
        ' installations whose names begin with the two listed edition prefixes. The two product
        ' variants have their own builders and return here before the default set is written.
        If strICVersion.StartsWith("IRONCAD DRAFT") Or strICVersion.StartsWith("IRONCAD COMPOSE") Then
            Exit Sub
        End If

        ' Set catalog set for ICMech
        If IsICMechanical() Then
            AddCatalogSetICMechanical(strICVersion, iIC)
            Exit Sub
        End If

        ' Set catalog set for IC-Narzedzia
        If IsICVellavik() Then
            AddCatalogSetVellavik(strICVersion, iIC)
            Exit Sub
        End If

        ' GetAppFolder returns a path with a trailing backslash, so "Catalogs\" appends cleanly.
        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\"
        Dim DirInfo As DirectoryInfo
        Dim FileInfoArr As FileInfo()

        DirInfo = New DirectoryInfo(strAppFolder)

        ' A constructor never yields Nothing, so this block always runs; a missing Catalogs folder
        ' shows up later when GetFiles throws inside the Try.
        If Not DirInfo Is Nothing Then

            Dim strEntryKey As String
            Dim strkeyName As String
            Dim strNewSubKey As String

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim newSubKey As Microsoft.Win32.RegistryKey
            Dim strLanCode As String
            Try
                strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"
                ' Per-user language subkeys drive the loop; if the installation has no
                ' LangDependent key nothing is written.
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
                If Not regKey Is Nothing Then
                    Dim strSubKeys() As String = regKey.GetSubKeyNames
                    For i As Integer = 0 To strSubKeys.Length - 1
                        strNewSubKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\CatalogSets\\"
                        newSubKey = My.Computer.Registry.CurrentUser.OpenSubKey(strNewSubKey, True)
                        Try
                            ' Deleting the old set first clears leftover Cat values from an
                            ' earlier install that had more catalogs.
                            newSubKey.DeleteSubKey("IronPRO")
                        Catch ex As Exception
                        End Try
                        ' If a language has no CatalogSets key, newSubKey is Nothing, this
                        ' CreateSubKey throws, and the outer Catch ends the loop for the remaining
                        ' languages.
                        regKey = newSubKey.CreateSubKey("IronPRO")
                        ' The four fixed catalogs always take slots Cat0001 to Cat0004, whether or
                        ' not their files exist.
                        regKey.SetValue("Cat0001", strAppFolder & "IronPRO_XT Mech.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0002", strAppFolder & "IronPRO_XT Tools.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0003", strAppFolder & "IronPRO_XT Utils.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0004", strAppFolder & "IronPRO_XT Arch.icc", RegistryValueKind.String)
                        Dim iCount As Integer = 5
                        FileInfoArr = DirInfo.GetFiles("*.icc")
                        For j As Integer = 0 To FileInfoArr.Length - 1
                            ' Excludes the four fixed names so they are not listed twice; every
                            ' other .icc file in the folder is numbered from Cat0005 upward.
                            If Not FileInfoArr(j).Name = "IronPRO_XT Mech.icc" And _
                                    Not FileInfoArr(j).Name = "IronPRO_XT Tools.icc" And _
                                    Not FileInfoArr(j).Name = "IronPRO_XT Utils.icc" And _
                                    Not FileInfoArr(j).Name = "IronPRO_XT Arch.icc" Then
                                ' Left-pads the counter with zeros to four digits: 5 becomes
                                ' "0005" and 12 becomes "0012".
                                strLanCode = Trim(CStr(iCount))
                                Do While Len(strLanCode) < 4
                                    strLanCode = "0" & strLanCode
                                Loop
                                strkeyName = "Cat" & strLanCode
                                regKey.SetValue(strkeyName, FileInfoArr(j).FullName, RegistryValueKind.String)
                                iCount = iCount + 1
                            End If
                        Next
                        ' Count is the total number of .icc files in the folder: with the four
                        ' fixed files plus one extra present it is 5, matching Cat0001 to Cat0005.
                        regKey.SetValue("Count", FileInfoArr.Length, RegistryValueKind.DWord)
                    Next
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Same procedure as AddCatalogSet for the variant detected by IsICVellavik, writing a
    ''' differently named set with its own four fixed catalog files.
    ''' </summary>
    Private Sub AddCatalogSetVellavik(ByVal strICVersion As String, ByVal iIC As Integer)

        If strICVersion.StartsWith("IRONCAD DRAFT") Or strICVersion.StartsWith("IRONCAD COMPOSE") Then
            Exit Sub
        End If

        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\"
        Dim DirInfo As DirectoryInfo
        Dim FileInfoArr As FileInfo()

        DirInfo = New DirectoryInfo(strAppFolder)

        If Not DirInfo Is Nothing Then

            Dim strEntryKey As String
            Dim strkeyName As String
            Dim strNewSubKey As String

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim newSubKey As Microsoft.Win32.RegistryKey
            Dim strLanCode As String
            Try
                strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
                If Not regKey Is Nothing Then
                    Dim strSubKeys() As String = regKey.GetSubKeyNames
                    For i As Integer = 0 To strSubKeys.Length - 1
                        strNewSubKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\CatalogSets\\"
                        newSubKey = My.Computer.Registry.CurrentUser.OpenSubKey(strNewSubKey, True)
                        Try
                            newSubKey.DeleteSubKey("IC-Vellavik")
                        Catch ex As Exception
                        End Try
                        regKey = newSubKey.CreateSubKey("IC-Vellavik")
                        regKey.SetValue("Cat0001", strAppFolder & "IC-Mechanika.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0002", strAppFolder & "IC-Narzędzia.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0003", strAppFolder & "IC-Dodatki.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0004", strAppFolder & "IC-Architektura.icc", RegistryValueKind.String)

                        Dim iCount As Integer = 5
                        FileInfoArr = DirInfo.GetFiles("*.icc")
                        For j As Integer = 0 To FileInfoArr.Length - 1
                            If Not FileInfoArr(j).Name = "IC-Mechanika.icc" And _
                                    Not FileInfoArr(j).Name = "IC-Narzędzia.icc" And _
                                    Not FileInfoArr(j).Name = "IC-Dodatki.icc" And _
                                    Not FileInfoArr(j).Name = "IC-Architektura.icc" Then
                                strLanCode = Trim(CStr(iCount))
                                Do While Len(strLanCode) < 4
                                    strLanCode = "0" & strLanCode
                                Loop
                                strkeyName = "Cat" & strLanCode
                                regKey.SetValue(strkeyName, FileInfoArr(j).FullName, RegistryValueKind.String)
                                iCount = iCount + 1
                            End If
                        Next
                        regKey.SetValue("Count", FileInfoArr.Length, RegistryValueKind.DWord)
                    Next
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Same procedure for the variant detected by IsICMechanical, with its own fixed files and set
    ''' name.
    ''' </summary>
    Private Sub AddCatalogSetICMechanical(ByVal strICVersion As String, ByVal iIC As Integer)

        If strICVersion.StartsWith("IRONCAD DRAFT") Or strICVersion.StartsWith("IRONCAD COMPOSE") Then
            Exit Sub
        End If

        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\"
        Dim DirInfo As DirectoryInfo
        Dim FileInfoArr As FileInfo()

        DirInfo = New DirectoryInfo(strAppFolder)

        If Not DirInfo Is Nothing Then

            Dim strEntryKey As String
            Dim strkeyName As String
            Dim strNewSubKey As String

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim newSubKey As Microsoft.Win32.RegistryKey
            Dim strLanCode As String
            Try
                strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
                If Not regKey Is Nothing Then
                    Dim strSubKeys() As String = regKey.GetSubKeyNames
                    For i As Integer = 0 To strSubKeys.Length - 1
                        strNewSubKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\CatalogSets\\"
                        newSubKey = My.Computer.Registry.CurrentUser.OpenSubKey(strNewSubKey, True)
                        Try
                            ' Deletes the default variant's set, not this variant's own; an
                            ' existing set under this variant's name is reopened by CreateSubKey
                            ' below, and its values are overwritten but not cleared.
                            newSubKey.DeleteSubKey("IronPRO")
                        Catch ex As Exception
                        End Try
                        regKey = newSubKey.CreateSubKey("IC-Mechanical")
                        regKey.SetValue("Cat0001", strAppFolder & "ICMech Mech.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0002", strAppFolder & "ICMech Tools.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0003", strAppFolder & "ICMech Utils.icc", RegistryValueKind.String)
                        regKey.SetValue("Cat0004", strAppFolder & "ICMech Arch.icc", RegistryValueKind.String)
                        Dim iCount As Integer = 5
                        FileInfoArr = DirInfo.GetFiles("*.icc")
                        For j As Integer = 0 To FileInfoArr.Length - 1
                            If Not FileInfoArr(j).Name = "ICMech Mech.icc" And _
                                    Not FileInfoArr(j).Name = "ICMech Tools.icc" And _
                                    Not FileInfoArr(j).Name = "ICMech Utils.icc" And _
                                    Not FileInfoArr(j).Name = "ICMech Arch.icc" Then
                                strLanCode = Trim(CStr(iCount))
                                Do While Len(strLanCode) < 4
                                    strLanCode = "0" & strLanCode
                                Loop
                                strkeyName = "Cat" & strLanCode
                                regKey.SetValue(strkeyName, FileInfoArr(j).FullName, RegistryValueKind.String)
                                iCount = iCount + 1
                            End If
                        Next
                        regKey.SetValue("Count", FileInfoArr.Length, RegistryValueKind.DWord)
                    Next
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub


    '=====================================
    '= Remove catalog set
    '=====================================
    Private Sub RemoveCatalogSet(ByVal strICVersion As String, ByVal iIC As Integer)

        ' Deletes the catalog sets of all three variants under every per-user language subkey,
        ' each in its own Try so a missing one does not stop the rest.
        Try

            Dim strEntryKey As String
            Dim strNewSubKey As String

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim newSubKey As Microsoft.Win32.RegistryKey

            strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
            If Not regKey Is Nothing Then
                Dim strSubKeys() As String = regKey.GetSubKeyNames
                For i As Integer = 0 To strSubKeys.Length - 1
                    strNewSubKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\CatalogSets\\"
                    newSubKey = My.Computer.Registry.CurrentUser.OpenSubKey(strNewSubKey, True)
                    Try
                        newSubKey.DeleteSubKey("IronPRO")
                    Catch ex As Exception
                    End Try
                    Try
                        newSubKey.DeleteSubKey("IC-Vellavik")
                    Catch ex As Exception
                    End Try
                    Try
                        newSubKey.DeleteSubKey("IC-Mechanical")
                    Catch ex As Exception
                    End Try
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub


    '=====================================
    '= Copy templates in localized directory
    '=====================================
    Private Sub copyTemplates(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Copies template folders from the application folder into the en-us and it-it Template
        ' folders of one installation, whose install path comes from the machine-wide Directories
        ' key.
        Dim strEntryKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Directories"

        '
        ' Copy IronPRO_XT Scenes and Drawings...
        '
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, False)
            Dim strICEnvPath As String = CType(regKey.GetValue("Install"), String)
            Dim strTemplatePathEnUs As String = strICEnvPath & "AppData\en-us\Template"
            ' GetAppFolder already ends with a backslash, so a doubled separator appears here: an
            ' application folder "C:\App\" gives "C:\App\\Templates\", and the next line collapses
            ' it to "C:\App\Templates\".
            Dim strAppTemplatePath As String = GetAppFolder() & "\Templates\"
            strAppTemplatePath = strAppTemplatePath.Replace("\\", "\")


            Try

                Dim strPathSource As String = strAppTemplatePath & "Scene"

                If My.Computer.FileSystem.DirectoryExists(strPathSource) Then
                    Dim di As New IO.DirectoryInfo(strPathSource)
                    Dim diar1 As IO.DirectoryInfo() = di.GetDirectories()

                    ' Each subfolder of the source Scene folder is copied with overwrite on, so
                    ' files added by an earlier run are replaced and extra files already in the
                    ' target are kept.
                    For i As Integer = 0 To diar1.Length - 1
                        My.Computer.FileSystem.CopyDirectory(diar1(i).FullName, strTemplatePathEnUs & "\Scene\" & diar1(i).Name, True)
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try
                Dim strPathSource As String = strAppTemplatePath & "Drawing"

                If My.Computer.FileSystem.DirectoryExists(strPathSource) Then
                    Dim di As New IO.DirectoryInfo(strPathSource)
                    Dim diar1 As IO.DirectoryInfo() = di.GetDirectories()

                    For i As Integer = 0 To diar1.Length - 1
                        My.Computer.FileSystem.CopyDirectory(diar1(i).FullName, strTemplatePathEnUs & "\Drawing\" & diar1(i).Name, True)
                    Next i
                End If
            Catch ex As Exception
            End Try

            ' The same Scene and Drawing copies are repeated for the it-it Template folder.
            strTemplatePathEnUs = strICEnvPath & "AppData\it-it\Template"

            strAppTemplatePath = strAppTemplatePath.Replace("\\", "\")

            Try
                Dim strPathSource As String = strAppTemplatePath & "Scene"
                Dim di As New IO.DirectoryInfo(strPathSource)

                If My.Computer.FileSystem.DirectoryExists(strPathSource) Then
                    Dim diar1 As IO.DirectoryInfo() = di.GetDirectories()

                    For i As Integer = 0 To diar1.Length - 1
                        My.Computer.FileSystem.CopyDirectory(diar1(i).FullName, strTemplatePathEnUs & "\Scene\" & diar1(i).Name, True)
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try
                Dim strPathSource As String = strAppTemplatePath & "Drawing"

                If My.Computer.FileSystem.DirectoryExists(strPathSource) Then
                    Dim di As New IO.DirectoryInfo(strPathSource)
                    Dim diar1 As IO.DirectoryInfo() = di.GetDirectories()

                    For i As Integer = 0 To diar1.Length - 1
                        My.Computer.FileSystem.CopyDirectory(diar1(i).FullName, strTemplatePathEnUs & "\Drawing\" & diar1(i).Name, True)
                    Next i
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        '
        ' Copy TMC Scene template(s)...
        ' 
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, False)

            Dim strICEnvPath As String = CType(regKey.GetValue("Install"), String)

            Dim strTemplatePathEnUs As String = strICEnvPath & "AppData\en-us\Template"

            ' The second template tree goes into a fixed subfolder of Scene; a missing source
            ' makes CopyDirectory throw, and an en-us failure also skips the it-it copy below it.
            Dim strAppTemplatePath As String = GetAppFolder() & "\TMC_Templates\Scene\"

            My.Computer.FileSystem.CopyDirectory(strAppTemplatePath, strTemplatePathEnUs & "\Scene\TMC\", True)

            strTemplatePathEnUs = strICEnvPath & "AppData\it-it\Template"

            My.Computer.FileSystem.CopyDirectory(strAppTemplatePath, strTemplatePathEnUs & "\Scene\TMC\", True)

        Catch ex As Exception
        End Try

    End Sub

    '=====================================
    '= Remove templates from localized directory
    '=====================================
    Private Sub removeTemplates(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Deletes the Scene and Drawing template subfolders in the en-us Template folder of one
        ' installation. The registry lookup sits outside the Try, so a missing Directories key or
        ' Install value throws to the caller.
        Dim strEntryKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Directories"
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
        Dim strICEnvPath As String = CType(regKey.GetValue("Install"), String)
        Dim strTemplatePathEnUs As String = strICEnvPath & "AppData\en-us\Template"

        Try
            My.Computer.FileSystem.DeleteDirectory(strTemplatePathEnUs & "\Scene\IronPRO", FileIO.DeleteDirectoryOption.DeleteAllContents, FileIO.RecycleOption.DeletePermanently)
            My.Computer.FileSystem.DeleteDirectory(strTemplatePathEnUs & "\Drawing\IronPRO", FileIO.DeleteDirectoryOption.DeleteAllContents, FileIO.RecycleOption.DeletePermanently)

        Catch ex As Exception

        End Try

    End Sub

    '=====================================
    '= Set custom title into registry
    '=====================================
    Private Sub setCustomTitle(ByVal strICVersion As String, ByVal strFieldName As String, ByVal strFieldType As String, ByVal iIC As Integer)
        ' Appends one name and type pair to an installation's per-user custom property list unless
        ' the name is already listed; family 1 is skipped entirely.
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strEntryKey As String = "Software\\IronCAD\\" & strICVersion & "\\CustPropList"

        ' Do not write into "New User Settings" keys any more
        If iIC = 1 Then
            Exit Sub
        End If

        Try
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
            ' Val of the value's text gives the list length; a missing CustListCount makes
            ' GetValue return Nothing, ToString throw, and the Catch leave the list unchanged.
            Dim liCustListCount As Integer = Val(regKey.GetValue("CustListCount").ToString)
            Dim bFound As Boolean = False
            Dim strLanCode As String
            Dim strCodeName As String
            Dim strCustPropName As String
            Dim strRead As String
            ' Indexes here start at 0, so a list of length 3 holds CustPropName0000 to
            ' CustPropName0002; unlike the catalog lists, these are 0-based.
            For i As Integer = 0 To liCustListCount - 1
                strLanCode = Trim(CStr(i))
                Do While Len(strLanCode) < 4
                    strLanCode = "0" & strLanCode
                Loop

                strCodeName = "CustPropName" & strLanCode

                ' The name comparison is case-insensitive, so a name already present in different
                ' casing counts as found.
                strRead = CType(regKey.GetValue(strCodeName), String)

                If UCase(strRead) = UCase(strFieldName) Then
                    bFound = True
                    Exit For
                End If
            Next
            ' With length 3 and no match, the pair is written as CustPropName0003 and
            ' CustPropType0003 and CustListCount becomes 4.
            If Not bFound Then
                strLanCode = Trim(CStr(liCustListCount))
                Do While Len(strLanCode) < 4
                    strLanCode = "0" & strLanCode
                Loop
                strCodeName = "CustPropName" & strLanCode
                strCustPropName = "CustPropType" & strLanCode
                regKey.SetValue(strCodeName, strFieldName)
                regKey.SetValue(strCustPropName, strFieldType)
                regKey.SetValue("CustListCount", liCustListCount + 1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the name and type values of every matching entry but leaves CustListCount and the
    ''' other indexes unchanged, so the list may have gaps afterwards; family 1 is skipped.
    ''' </summary>
    Private Sub RemoveCustomName(ByVal strICVersion As String, ByVal strFieldName As String, ByVal iIC As Integer)
        Try


            ' Do not write into "New User Settings" keys any more
            If iIC = 1 Then
                Exit Sub
            End If

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim strEntryKey As String = "Software\\IronCAD\\" & strICVersion & "\\CustPropList"
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
            Dim liCustListCount As Integer = Val(regKey.GetValue("CustListCount").ToString)
            Dim bFound As Boolean = False
            For i As Integer = 0 To liCustListCount - 1
                Dim strLanCode As String = Trim(CStr(i))
                Do While Len(strLanCode) < 4
                    strLanCode = "0" & strLanCode
                Loop
                Dim strCodeName As String = "CustPropName" & strLanCode
                Dim strCustPropName As String = "CustPropType" & strLanCode
                Dim strRead As String = CType(regKey.GetValue(strCodeName), String)
                ' DeleteValue throws if the type value is missing, which ends the scan through the
                ' outer Catch.
                If UCase(strRead) = UCase(strFieldName) Then
                    regKey.DeleteValue(strCodeName)
                    regKey.DeleteValue(strCustPropName)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub


    '=====================================
    '= Set open catalogs into registry
    '=====================================
    Private Sub setOpenCatalogs(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Chooses the catalog source by the installation name prefix: the two edition prefixes get
        ' their own folders, and every other name gets the full Catalogs folder.
        If strICVersion.StartsWith("IRONCAD DRAFT") Then
            setOpenCatalogsDraft(strICVersion, iIC)
        Else
            If strICVersion.StartsWith("IRONCAD COMPOSE") Then
                setOpenCatalogsCompose(strICVersion, iIC)
            Else
                setOpenCatalogsFull(strICVersion, iIC)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Adds the single variant-specific catalog from the ICCompose subfolder, if that file exists,
    ''' to the installation's open catalogs.
    ''' </summary>
    Private Sub setOpenCatalogsCompose(ByVal strICVersion As String, ByVal iIC As Integer)
        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\ICCompose\"

        Dim DirInfo As DirectoryInfo

        DirInfo = New DirectoryInfo(strAppFolder)

        If Not DirInfo Is Nothing Then
            If IsICMechanical() Then
                Try
                    If IO.File.Exists(strAppFolder & "ICMech.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech.icc", iIC)
                    End If
                Catch ex As Exception

                End Try
            Else
                If IsICVellavik() Then
                    Try
                        If IO.File.Exists(strAppFolder & "IC-Mechanika.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Mechanika.icc", iIC)
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        ' The existence check and the stored path differ only in letter case; the
                        ' file-system check ignores case, and the registry keeps the casing passed
                        ' to setOpenCatalog.
                        If IO.File.Exists(strAppFolder & "Ironpro_XT.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT.icc", iIC)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same selection as setOpenCatalogsCompose, reading from the ICDraft subfolder.
    ''' </summary>
    Private Sub setOpenCatalogsDraft(ByVal strICVersion As String, ByVal iIC As Integer)
        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\ICDraft\"

        Dim DirInfo As DirectoryInfo

        DirInfo = New DirectoryInfo(strAppFolder)

        If Not DirInfo Is Nothing Then
            If IsICMechanical() Then
                Try
                    If IO.File.Exists(strAppFolder & "ICMech.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech.icc", iIC)
                    End If
                Catch ex As Exception

                End Try
            Else
                If IsICVellavik() Then
                    Try
                        If IO.File.Exists(strAppFolder & "IC-Mechanika.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Mechanika.icc", iIC)
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        If IO.File.Exists(strAppFolder & "Ironpro_XT.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT.icc", iIC)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds the variant's four fixed catalogs, when present, and then every other .icc file in the
    ''' Catalogs folder whose name starts with the variant's prefix.
    ''' </summary>
    Private Sub setOpenCatalogsFull(ByVal strICVersion As String, ByVal iIC As Integer)

        Dim strAppFolder As String = GetAppFolder()
        strAppFolder = strAppFolder & "Catalogs\"

        Dim DirInfo As DirectoryInfo
        Dim FileInfoArr As FileInfo()

        DirInfo = New DirectoryInfo(strAppFolder)

        If Not DirInfo Is Nothing Then

            If IsICMechanical() Then
                Try
                    If IO.File.Exists(strAppFolder & "ICMech Mech.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech Mech.icc", iIC)
                    End If
                    If IO.File.Exists(strAppFolder & "ICMech Tools.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech Tools.icc", iIC)
                    End If
                    If IO.File.Exists(strAppFolder & "ICMech Utils.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech Utils.icc", iIC)
                    End If
                    If IO.File.Exists(strAppFolder & "ICMech Arch.icc") Then
                        setOpenCatalog(strICVersion, strAppFolder & "ICMech Arch.icc", iIC)
                    End If
                    ' Catalogs for other variants in the same folder are left out because their
                    ' names lack this variant's prefix.
                    FileInfoArr = DirInfo.GetFiles("*.icc")
                    For i As Integer = 0 To FileInfoArr.Length - 1
                        ' Only the first name is lowered before comparing, so the other three
                        ' fixed files pass this filter; they are still not listed twice, because
                        ' setOpenCatalog finds their paths already present with a case-insensitive
                        ' match.
                        If Not FileInfoArr(i).Name.ToLower = "icmech mech.icc" And _
                            Not FileInfoArr(i).Name = "icmech tools.icc" And _
                            Not FileInfoArr(i).Name = "icmech utils.icc" And _
                            Not FileInfoArr(i).Name = "icmech arch.icc" Then
                            If FileInfoArr(i).Name.ToLower.StartsWith("icmech") Then
                                setOpenCatalog(strICVersion, FileInfoArr(i).FullName, iIC)
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            Else
                If IsICVellavik() Then
                    Try
                        If IO.File.Exists(strAppFolder & "IC-Mechanika.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Mechanika.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "IC-Narzędzia.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Narzędzia.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "IC-Dodatki.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Dodatki.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "IC-Architektura.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IC-Architektura.icc", iIC)
                        End If
                        FileInfoArr = DirInfo.GetFiles("*.icc")
                        For i As Integer = 0 To FileInfoArr.Length - 1
                            ' Same filtering for the second variant; any file whose lowered name
                            ' starts with "ic-" counts as one of its catalogs.
                            If Not FileInfoArr(i).Name.ToLower = "ic-mechanika.icc" And _
                                Not FileInfoArr(i).Name = "ic-narzędzia.icc" And _
                                Not FileInfoArr(i).Name = "ic-dodatki.icc" And _
                                Not FileInfoArr(i).Name = "ic-architektura.icc" Then
                                If FileInfoArr(i).Name.ToLower.StartsWith("ic-") Then
                                    setOpenCatalog(strICVersion, FileInfoArr(i).FullName, iIC)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        If IO.File.Exists(strAppFolder & "Ironpro_XT Mech.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT Mech.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "Ironpro_XT Tools.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT Tools.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "Ironpro_XT Utils.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT Utils.icc", iIC)
                        End If
                        If IO.File.Exists(strAppFolder & "Ironpro_XT Arch.icc") Then
                            setOpenCatalog(strICVersion, strAppFolder & "IronPRO_XT Arch.icc", iIC)
                        End If
                        FileInfoArr = DirInfo.GetFiles("*.icc")
                        For i As Integer = 0 To FileInfoArr.Length - 1
                            If Not FileInfoArr(i).Name.ToLower = "ironpro_xt mech.icc" And _
                                Not FileInfoArr(i).Name = "ironpro_xt tools.icc" And _
                                Not FileInfoArr(i).Name = "ironpro_xt utils.icc" And _
                                Not FileInfoArr(i).Name = "ironpro_xt arch.icc" Then
                                If FileInfoArr(i).Name.ToLower.StartsWith("ironpro") Then
                                    setOpenCatalog(strICVersion, FileInfoArr(i).FullName, iIC)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Sub


    '=====================================
    '= Set open catalogs into registry
    '=====================================
    Private Sub setOpenCatalog(ByVal strICVersion As String, ByVal strCatalogFile As String, ByVal iIC As Integer)
        ' Adds one catalog path to the Scene Catalogs list under every per-user language subkey,
        ' then to the machine-wide new-user lists. If the per-user LangDependent key is missing
        ' neither step runs.
        Dim strEntryKey As String = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"

        Dim regKey As Microsoft.Win32.RegistryKey

        regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
        If Not regKey Is Nothing Then
            Dim strSubKeys() As String = regKey.GetSubKeyNames
            For i As Integer = 0 To strSubKeys.Length - 1
                strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\Scene Catalogs\\"
                setOpenCatalog(strEntryKey, strCatalogFile)
            Next

            ' Set open catalog for New User Settings...
            setOpenCatalogNewUserSettings(strICVersion, strCatalogFile, iIC)

        End If

    End Sub
    ''' <summary>
    ''' Appends one catalog path to one Scene Catalogs key unless it is already listed. Doubled
    ''' backslashes are collapsed first so that equal paths compare equal.
    ''' </summary>
    Private Sub setOpenCatalog(ByVal strKey As String, ByVal strCatalogFile As String)
        ' Remove \\ from path
        strCatalogFile = strCatalogFile.Replace("\\", "\")
        Try

            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strKey, True)

            ' Renumbering first makes the values a gap-free Cat0001 to CatN with a matching Count,
            ' so the 1-based scan below reaches every entry.
            ReorderCatalogCounter(regKey)

            ' A missing key leaves regKey as Nothing; ReorderCatalogCounter swallows that, but
            ' GetValue here throws and the Catch writes nothing.
            Dim liCatalogCount As Integer = Val(regKey.GetValue("Count").ToString)

            Dim bFound As Boolean = False
            If liCatalogCount > 0 Then
                Dim strLanCode As String
                Dim strCodeName As String
                Dim strCatalog As String
                ' Case-insensitive comparison against each slot, so the same path in different
                ' casing is treated as already listed.
                For i As Integer = 1 To liCatalogCount
                    strLanCode = Trim(CStr(i))
                    Do While Len(strLanCode) < 4
                        strLanCode = "0" & strLanCode
                    Loop

                    strCodeName = "Cat" & strLanCode

                    strCatalog = CType(regKey.GetValue(strCodeName), String)

                    If UCase(strCatalog) = UCase(strCatalogFile) Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            ' With Count 3 and no match, the path goes into Cat0004 and Count becomes 4, stored as
            ' a DWORD since an Integer is passed.
            If Not bFound Then
                liCatalogCount = liCatalogCount + 1
                Dim strLanCode As String
                strLanCode = Trim(CStr(liCatalogCount))
                Do While Len(strLanCode) < 4
                    strLanCode = "0" & strLanCode
                Loop
                Dim strCodeName As String
                strCodeName = "Cat" & strLanCode
                regKey.SetValue(strCodeName, strCatalogFile)
                regKey.SetValue("Count", liCatalogCount)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Repeats the per-language add for the machine-wide New User Settings keys of one
    ''' installation; a missing LangDependent key throws a NullReferenceException to the caller,
    ''' whose Try catches it.
    ''' </summary>
    Private Sub setOpenCatalogNewUserSettings(ByVal strICVersion As String, ByVal strCatalogFile As String, ByVal iIC As Integer)
        Dim strEntryKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\LangDependent"

        Dim regKey As Microsoft.Win32.RegistryKey

        regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
        Dim strSubKeys() As String = regKey.GetSubKeyNames
        For i As Integer = 0 To strSubKeys.Length - 1
            strEntryKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\Scene Catalogs\\"
            setOpenCatalogNewUserSettings(strEntryKey, strCatalogFile)
        Next

    End Sub

    ''' <summary>
    ''' Machine-hive version of the two-argument setOpenCatalog: renumber, scan slots 1 to Count
    ''' case-insensitively, then append if absent. Unlike that method it does not collapse doubled
    ''' backslashes in the path.
    ''' </summary>
    Private Sub setOpenCatalogNewUserSettings(ByVal strKey As String, ByVal strCatalogFile As String)
        Try


            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strKey, True)

            ReorderCatalogCounter(regKey)

            Dim liCatalogCount As Integer = Val(regKey.GetValue("Count").ToString)

            Dim bFound As Boolean = False
            If liCatalogCount > 0 Then
                Dim strLanCode As String
                Dim strCodeName As String
                Dim strCatalog As String
                For i As Integer = 1 To liCatalogCount
                    strLanCode = Trim(CStr(i))
                    Do While Len(strLanCode) < 4
                        strLanCode = "0" & strLanCode
                    Loop

                    strCodeName = "Cat" & strLanCode

                    strCatalog = CType(regKey.GetValue(strCodeName), String)

                    If UCase(strCatalog) = UCase(strCatalogFile) Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If Not bFound Then
                liCatalogCount = liCatalogCount + 1
                Dim strLanCode As String
                strLanCode = Trim(CStr(liCatalogCount))
                Do While Len(strLanCode) < 4
                    strLanCode = "0" & strLanCode
                Loop
                Dim strCodeName As String
                strCodeName = "Cat" & strLanCode
                regKey.SetValue(strCodeName, strCatalogFile)
                regKey.SetValue("Count", liCatalogCount)
            End If

        Catch ex As Exception
        End Try
    End Sub


    '=====================================
    '= Remove catalogs from registry
    '=====================================
    Private Sub RemoveCatalogs(ByVal strICVersion As String, ByVal iIC As Integer)
        ' Removes the add-in's catalogs from every per-user language's Scene Catalogs key, then
        ' always from the machine-wide new-user keys, which run even if the per-user part failed.
        Dim strEntryKey As String

        Dim regKey As Microsoft.Win32.RegistryKey
        Try


            strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent"

            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strEntryKey, True)
            Dim strSubKeys() As String = regKey.GetSubKeyNames
            For i As Integer = 0 To strSubKeys.Length - 1
                strEntryKey = "Software\\IronCAD\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\Scene Catalogs\\"
                RemoveCatalog(strEntryKey)
            Next

        Catch ex As Exception
        End Try

        RemoveCatalogsFromNewUserSettings(strICVersion)

    End Sub
    ''' <summary>
    ''' Deletes the entries of one per-user Scene Catalogs key whose path names the product or lies
    ''' in the application's Catalogs folder, then renumbers what remains.
    ''' </summary>
    Private Sub RemoveCatalog(ByVal strKey As String)

        Try

            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strKey, True)

            ' The loop bound is the value count minus one: three catalogs plus Count give
            ' ValueCount 4, bound 3, and the loop checks Cat0000 to Cat0003, covering every
            ' 1-based slot.
            Dim liCatalogCount As Integer = regKey.ValueCount - 1

            If liCatalogCount > 0 Then
                Dim strLanCode As String
                Dim strCodeName As String
                Dim strCatalog As String
                Dim strProductName As String
                Dim bFound As Boolean = False
                For i As Integer = 0 To liCatalogCount
                    strLanCode = Trim(CStr(i))
                    Do While Len(strLanCode) < 4
                        strLanCode = "0" & strLanCode
                    Loop

                    strCodeName = "Cat" & strLanCode
                    ' The product marker searched for is a fixed name, replaced by the other
                    ' variant's marker when IsICMechanical is true; this is evaluated on every
                    ' pass of the loop.
                    strProductName = "IronPRO"
                    If IsICMechanical() Then
                        strProductName = "ICMech"
                    End If

                    strCatalog = CType(regKey.GetValue(strCodeName), String)

                    If UCase(strCatalog).Contains(UCase(strProductName)) Then
                        regKey.DeleteValue(strCodeName)
                    Else
                        ' Entries without the marker are still removed when their path lies inside
                        ' the application's Catalogs folder, which catches catalog files with
                        ' other names.
                        Dim strAppFolder As String = GetAppFolder()
                        strAppFolder = strAppFolder & "Catalogs\"
                        If UCase(strCatalog).Contains(strAppFolder.ToUpper) Then
                            regKey.DeleteValue(strCodeName)
                        End If
                    End If
                Next

                ' Renumbering closes the gaps left by deletions and resets Count to the number of
                ' catalogs remaining.
                ReorderCatalogCounter(regKey)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies RemoveCatalogFromNewUserSettings to each language subkey under the machine-wide
    ''' new-user LangDependent key of one installation; a missing key is swallowed.
    ''' </summary>
    Private Sub RemoveCatalogsFromNewUserSettings(ByVal strICVersion As String)
        Dim strEntryKey As String

        Dim regKey As Microsoft.Win32.RegistryKey

        Try

            strEntryKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\LangDependent"

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strEntryKey, True)
            Try

                Dim strSubKeys() As String = regKey.GetSubKeyNames
                For i As Integer = 0 To strSubKeys.Length - 1
                    strEntryKey = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\LangDependent\\" & strSubKeys(i) & "\\Scene Catalogs\\"
                    RemoveCatalogFromNewUserSettings(strEntryKey)
                Next
            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Machine-hive counterpart of RemoveCatalog, matching on the product marker only, without the
    ''' application-folder rule.
    ''' </summary>
    Private Sub RemoveCatalogFromNewUserSettings(ByVal strKey As String)

        Try

            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strKey, True)

            Dim liCatalogCount As Integer = regKey.ValueCount - 1

            If liCatalogCount > 0 Then
                Dim strLanCode As String
                Dim strCodeName As String
                Dim strCatalog As String
                Dim strProductName As String
                Dim bFound As Boolean = False
                For i As Integer = 0 To liCatalogCount
                    strLanCode = Trim(CStr(i))
                    Do While Len(strLanCode) < 4
                        strLanCode = "0" & strLanCode
                    Loop

                    strCodeName = "Cat" & strLanCode
                    strProductName = "IronPRO"
                    If IsICMechanical() Then
                        strProductName = "ICMech"
                    End If
                    ' Checked after the IsICMechanical test, so this variant's "IC-" marker wins
                    ' whenever both tests are true.
                    If IsICVellavik() Then
                        strProductName = "IC-"
                    End If

                    strCatalog = CType(regKey.GetValue(strCodeName), String)

                    If UCase(strCatalog).Contains(UCase(strProductName)) Then
                        regKey.DeleteValue(strCodeName)
                    End If
                Next
                ReorderCatalogCounter(regKey)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites a catalog key so its entries are numbered Cat0001 upward with no gaps and Count
    ''' holds their number. Every value name is paired with its data as "name;data", sorted,
    ''' deleted, then rewritten in sorted order; a key with no values passes through unchanged.
    ''' </summary>
    Private Sub ReorderCatalogCounter(ByVal cSCatalogKey As Microsoft.Win32.RegistryKey)
        Try


            Dim strValues() As String = cSCatalogKey.GetValueNames
            Dim strSortString(0 To strValues.Length - 1) As String
            For j As Integer = 0 To strValues.Length - 1
                strSortString(j) = strValues(j) & ";" & cSCatalogKey.GetValue(strValues(j))
            Next
            ' The zero-padded names make text order equal numeric order, and "Count" sorts after
            ' every "Cat" name: Cat0001=A, Cat0003=B, Count become Cat0001=A, Cat0002=B, Count=2.
            Array.Sort(strSortString)
            ' Every value is deleted first, so each later name is written fresh; any value not
            ' named Count, even one with another name, comes back as a Cat entry.
            For j As Integer = strValues.Length - 1 To 0 Step -1
                cSCatalogKey.DeleteValue(strValues(j))
            Next
            Dim iCount As Integer = 1
            Dim strLanCode As String
            Dim strSplit(0) As Char
            ' Splitting on ";" keeps only the text up to the next semicolon in the data, so a path
            ' containing ";" is shortened when it is rewritten.
            For Each strItem As String In strSortString
                strSplit(0) = ";"
                Dim strValue() As String = strItem.Split(strSplit)
                If Not strValue(0).StartsWith("Count") Then
                    strLanCode = Trim(CStr(iCount))
                    Do While Len(strLanCode) < 4
                        strLanCode = "0" & strLanCode
                    Loop

                    Dim strCodeName As String = "Cat" & strLanCode
                    cSCatalogKey.SetValue(strCodeName, strValue(1), RegistryValueKind.String)
                    iCount = iCount + 1
                Else
                    ' The new Count is the original number of values minus one, which matches the
                    ' number of Cat entries only when the key held exactly one Count value; with
                    ' no Count value none is written.
                    cSCatalogKey.SetValue(strValue(0), strValues.Length - 1, RegistryValueKind.DWord)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates or overwrites a fixed set of cosmetic-thread tool settings, each a GUID-named subkey
    ''' with a Description and Type value, under one installation's machine-wide New User Settings
    ''' key. Family 1 and empty installation names are skipped.
    ''' </summary>
    Private Sub setThreadCosmeticToIronCADRegistry(ByVal strICVersion As String, ByVal iIc As Integer)
        ' Do not write into "New User Settings" keys any more
        If iIc = 1 Then
            Exit Sub
        End If
        Try
            If strICVersion <> "" Then
                Dim strEntryKey As String = "Software\\IronCAD\\New User Settings\\" & strICVersion & "\\Tool Settings\\Cosmetic Threads\\"
                Dim strNewKey As String
                Dim regKey As Microsoft.Win32.RegistryKey

                ' By default
                'Bolt - Screw - ScrewNoHead - ScrewTapNoHead - ScrewSelfDrilling - ScrewTapNotFilled - Nut - Grooves - DrillPoints - DrillDiameter - HoleSimple - HoleCBore - HoleCSink - HoleCDrill - BossThread - Sweep_Cylinder - Sweep_Cone

                ' IronPRO standard
                'Bolt - Nut - HoleSimple - HoleCBore - HoleCSink - HoleCDrill - Grooves - BossThread

                ' Set Bolt (End User Type = Cylindric/Conic)
                strNewKey = strEntryKey & "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"
                ' CreateSubKey creates any missing parent keys along the path and opens existing
                ' ones, so reruns only rewrite the two values.
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_Bolt")
                regKey.SetValue("Type", 1)

                ' Set Screw (End User Type = Cylindric/Conic)
                strNewKey = strEntryKey & "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_Screw")
                regKey.SetValue("Type", 2)

                ' Set ScrewNoHead (End User Type = Cylindric/Conic)
                strNewKey = strEntryKey & "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_ScrewNoHead")
                regKey.SetValue("Type", 2)

                ' Set Nut (End User Type = Nut)
                strNewKey = strEntryKey & "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_Nut")
                regKey.SetValue("Type", 3)

                ' Set Grooves (End User Type = Profile)
                strNewKey = strEntryKey & "{354AE0B5-5BEE-48AE-BB31-B7F65A441A34}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_Grooves")
                regKey.SetValue("Type", 4)

                ' HoleSimple (End User Type = Profile)
                strNewKey = strEntryKey & "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_HoleSimple")
                regKey.SetValue("Type", 4)

                ' HoleCBore (End User Type = Profile)
                strNewKey = strEntryKey & "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_HoleCBore")
                regKey.SetValue("Type", 4)

                ' HoleCSink (End User Type = Profile)
                strNewKey = strEntryKey & "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_HoleCSink")
                regKey.SetValue("Type", 4)

                ' HoleCDrill (End User Type = Profile)
                strNewKey = strEntryKey & "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_HoleCDrill")
                regKey.SetValue("Type", 4)

                ' BossThread (End User Type = Cylindric/Conic)
                strNewKey = strEntryKey & "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
                regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strNewKey)
                regKey.SetValue("Description", "IronPRO_BossThread")
                regKey.SetValue("Type", 1)
            End If

        Catch ex As Exception

        End Try

    End Sub


    '=====================================
    '= Get application folder
    '=====================================
    Private Function GetAppFolder() As String
        ' Reads the application folder from the machine product key. When the key or the ApplDir
        ' value is missing, a fixed default is used, and doubled backslashes are collapsed so
        ' callers can append names directly.
        Dim strAppFolder As String
        Dim regKey As Microsoft.Win32.RegistryKey

        regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software")
        strAppFolder = Nothing
        If Not regKey Is Nothing Then
            regKey = regKey.OpenSubKey("Prirevo")
            If Not regKey Is Nothing Then
                regKey = regKey.OpenSubKey("IronPROXT")
                If Not regKey Is Nothing Then
                    strAppFolder = regKey.GetValue("ApplDir")
                End If
            End If
        End If
        ' VB string comparison treats Nothing as equal to "", so a missing ApplDir value also
        ' falls back to the default.
        If strAppFolder = "" Then
            strAppFolder = "C:\IronPROXT\"
        End If

        GetAppFolder = strAppFolder.Replace("\\", "\")
    End Function


    ''' <summary>
    ''' Writes the given integer as DontStartUpAddIn in the current user's product key, creating the
    ''' key under Software if it does not exist yet.
    ''' </summary>
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
        If Not regKey Is Nothing Then
            regKey.SetValue("DontStartUpAddIn", iValue)
        Else

            'HKEY_CURRENT_USER\Software\Prirevo\IronPROXT\DontStartUpAddIn

            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)

            regKey = regKey.CreateSubKey("Prirevo\IronPROXT")

            regKey.SetValue("DontStartUpAddIn", iValue)

        End If
        regKey.Close()

    End Sub


    ''' <summary>
    ''' Deletes every subkey of the per-user VB and VBA Program Settings key, where SaveSetting
    ''' stores data, whose upper-cased name starts with the product prefix; each tree is deleted in
    ''' its own Try.
    ''' </summary>
    Private Sub RemoveAppSettings()
        Try
            Dim regCurrentUser As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings", True)
            If Not regCurrentUser Is Nothing Then
                Dim strKeyNames() As String = regCurrentUser.GetSubKeyNames
                For i As Integer = 0 To strKeyNames.Length - 1
                    If strKeyNames(i).ToUpper.StartsWith("IRONPRO") Then
                        Try
                            regCurrentUser.DeleteSubKeyTree(strKeyNames(i))
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the current user's product key in line with the machine key: when both already have an
    ''' application folder and the same NameVersion only ProductVersion is synced; otherwise the
    ''' whole machine key is copied over.
    ''' </summary>
    Private Sub setUserRegisters()
        Dim bUpdateInfo As Boolean = True

        Dim regLMachine As Microsoft.Win32.RegistryKey
        Dim regCurrentUser As Microsoft.Win32.RegistryKey
        Try

            regLMachine = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            regCurrentUser = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
            If Not regCurrentUser Is Nothing Then

                Dim strApplDir As String = ""
                strApplDir = regCurrentUser.GetValue("ApplDir")
                ' With no ApplDir in the user key, bUpdateInfo stays True and a full copy follows,
                ' which covers a first run for this user.
                If strApplDir <> "" Then
                    Dim strNV As String = regCurrentUser.GetValue("NameVersion")
                    Dim strNVInstall As String = regLMachine.GetValue("NameVersion")
                    ' Two missing NameVersion values compare equal as Nothing, which also skips
                    ' the full copy.
                    If strNV = strNVInstall Then
                        bUpdateInfo = False
                    End If
                    Dim strPVInstall As String = regLMachine.GetValue("ProductVersion")
                    Dim strPV As String = regCurrentUser.GetValue("ProductVersion")
                    ' ProductVersion is synced whenever the two differ, even when a full copy is
                    ' skipped.
                    If strPVInstall <> strPV Then
                        regCurrentUser.SetValue("ProductVersion", strPVInstall)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If bUpdateInfo Then
                Dim regKeyNamePl As Microsoft.Win32.RegistryKey
                Dim regKeyNameUsr As Microsoft.Win32.RegistryKey
                regKeyNamePl = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
                regKeyNameUsr = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
                ' Creates the user key when it is missing so CopyKey has a destination.
                If regKeyNameUsr Is Nothing Then
                    regKeyNameUsr = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
                    regKeyNameUsr = regKeyNameUsr.CreateSubKey("Prirevo\IronPROXT")
                End If
                ' A missing machine key passes Nothing as the source, and the
                ' NullReferenceException is swallowed by the Catch.
                CopyKey(regKeyNamePl, regKeyNameUsr)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CopyKey(ByVal cSKeySource As Microsoft.Win32.RegistryKey, ByVal cSKeyDest As Microsoft.Win32.RegistryKey)
        RecurseCopyKey(cSKeySource, cSKeyDest)
    End Sub
    ''' <summary>
    ''' Copies every value with its registry kind, then recurses into each subkey, creating it in
    ''' the destination. Existing destination values are overwritten and values not in the source
    ''' are kept.
    ''' </summary>
    Private Sub RecurseCopyKey(ByVal cSKeySource As Microsoft.Win32.RegistryKey, ByVal cSKeyDest As Microsoft.Win32.RegistryKey)
        ' Get all the values
        Dim valueNames As String() = cSKeySource.GetValueNames()
        For Each valueName As String In valueNames
            ' GetValue expands environment variables in expandable strings, so the destination
            ' receives the expanded text stored under the ExpandString kind.
            Dim objValue As Object = cSKeySource.GetValue(valueName)
            Dim rvk As Microsoft.Win32.RegistryValueKind = cSKeySource.GetValueKind(valueName)
            cSKeyDest.SetValue(valueName, objValue, rvk)
        Next

        For Each SKeyName As String In cSKeySource.GetSubKeyNames
            Dim SKeySource As Microsoft.Win32.RegistryKey = cSKeySource.OpenSubKey(SKeyName)

            Dim SKeyDest As Microsoft.Win32.RegistryKey = cSKeyDest.CreateSubKey(SKeyName)

            ' Recursively call ourself to copy the key
            RecurseCopyKey(SKeySource, SKeyDest)
        Next
    End Sub

    ''' <summary>
    ''' Writes a per-user value made from a freshly generated GUID, encrypted by encryptyString, but
    ''' only when the CLSID key checked here does not exist in the machine hive.
    ''' </summary>
    Private Sub SetLockID()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Classes\CLSID\{FA8A4FC0-84BD-47F5-AF9F-6EFA6FED0DCF}\InprocServer32", True)
            If regKey Is Nothing Then
                Dim strKeyValue As String
                strKeyValue = encryptyString(System.Guid.NewGuid.ToString)
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Classes\", True)
                ' CreateSubKey builds the whole CLSID path under the user's Software\Classes key;
                ' the value names are written exactly as they appear here.
                regKey = regKey.CreateSubKey("CLSID\{FA8A4FC0-84BD-47F5-AF9F-6EFA6FED0DCF}\InprocServer32")
                regKey.SetValue("InprocServer32", strKeyValue)
                regKey.SetValue("TreadingModel", "Both")
                regKey.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pads the input on the left to 40 characters with spaces, encrypts it with Rijndael using the
    ''' module's key and IV, and returns the cipher bytes as decimal numbers each followed by a dot.
    ''' </summary>
    Private Function encryptyString(ByVal strString As String) As String

        ' Pad string
        strString = strString.PadLeft(40)

        Dim EncryptedBytes As Byte()

        Dim strStringEncrypt As String

        ' Object Keys and IVs must be of type Byte.
        '
        ' These resources assist you in generating
        ' keys and IVs of the correct length -
        '
        ' System.Security.Cryptography.RijndaelManaged.GenerateKey
        ' System.Security.Cryptography.RijndaelManaged.GenerateIV
        ' System.BitConverter class
        '
        ' Remember, the values of Key and IV have to match when
        ' encrypting and decrypting objects.
        Dim myRijndael As System.Security.Cryptography.RijndaelManaged = Nothing
        Dim msEncrypt As MemoryStream = Nothing
        ' ASCII encoding gives one byte per character, so the byte lengths equal the constant
        ' lengths.
        Dim key As Byte() = Encoding.ASCII.GetBytes(m_strKey)
        Dim IV As Byte() = Encoding.ASCII.GetBytes(m_strIV)

        Try
            ' The default RijndaelManaged settings are 128-bit blocks, CBC mode and PKCS7 padding;
            ' a 40-byte padded GUID string therefore encrypts to 48 bytes.
            myRijndael = New System.Security.Cryptography.RijndaelManaged()
            myRijndael.Key = key
            myRijndael.IV = IV

            Dim encryptor As System.Security.Cryptography.ICryptoTransform = myRijndael.CreateEncryptor(myRijndael.Key, myRijndael.IV)

            ' Create the streams used for encryption.
            msEncrypt = New MemoryStream()
            ' Closing the CryptoStream at the end of Using writes the final padded block; ToArray
            ' after the Using still works because MemoryStream keeps its buffer after it is
            ' closed.
            Using csEncrypt As System.Security.Cryptography.CryptoStream = New _
               System.Security.Cryptography.CryptoStream(msEncrypt, encryptor, _
               System.Security.Cryptography.CryptoStreamMode.Write)
                Using swEncrypt As New StreamWriter(csEncrypt)

                    'Write all data to the stream.
                    swEncrypt.Write(strString)
                End Using
            End Using
        Finally
            ' Clear the object.
            If myRijndael IsNot Nothing Then
                myRijndael.Clear()
            End If
        End Try

        ' Return the encrypted bytes from the memory stream.
        EncryptedBytes = msEncrypt.ToArray()
        strStringEncrypt = Nothing
        For i As Integer = 0 To EncryptedBytes.Length - 1
            ' Bytes 12 and 200, for example, become "12.200."; the result always ends with a dot.
            strStringEncrypt = strStringEncrypt & CStr(EncryptedBytes(i)) & "."
        Next

        Return strStringEncrypt
    End Function

    ''' <summary>
    ''' Adds an allow rule for full control by the world SID to a folder, inherited by its
    ''' subfolders and files, and writes the updated ACL back.
    ''' </summary>
    Private Sub GrantFullControlToEveryone(ByVal Folder As String)
        Dim dirSecurity As DirectorySecurity = Directory.GetAccessControl(Folder)
        ' The SID is turned into an account name before use, so the rule works whatever the
        ' localized name of that group is.
        Dim everyoneSid As SecurityIdentifier = New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
        Dim everyoneAccount As NTAccount = TryCast(everyoneSid.Translate(GetType(NTAccount)), NTAccount)
        Dim allowFullControlRule As FileSystemAccessRule = New FileSystemAccessRule(everyoneAccount, _
                    FileSystemRights.FullControl, _
                    InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, _
                    PropagationFlags.None, _
                    AccessControlType.Allow)
        dirSecurity.AddAccessRule(allowFullControlRule)
        Directory.SetAccessControl(Folder, dirSecurity)
    End Sub



    ''' <summary>
    ''' True when the machine product key's NameVersion ends with "ICM"; a missing key or value
    ''' gives False. The registry is read again on every call.
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Dim isIC As Boolean = False
        Dim regKey As Microsoft.Win32.RegistryKey
        Try


            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not regKey Is Nothing Then
                Dim strNameVersion As String
                strNameVersion = regKey.GetValue("NameVersion")
                ' A missing NameVersion leaves the string Nothing, EndsWith throws, and the Catch
                ' makes the result False.
                If strNameVersion.EndsWith("ICM") Then
                    isIC = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return isIC
    End Function

    ''' <summary>
    ''' Same check as IsICMechanical with the "PL" suffix; one NameVersion cannot end with both
    ''' suffixes.
    ''' </summary>
    Private Function IsICVellavik() As Boolean
        Dim isIC As Boolean = False
        Dim regKey As Microsoft.Win32.RegistryKey
        Try


            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not regKey Is Nothing Then
                Dim strNameVersion As String
                strNameVersion = regKey.GetValue("NameVersion")
                If strNameVersion.EndsWith("PL") Then
                    isIC = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return isIC
    End Function

    '=====================================
    '= IPROinstallation started by standard installer
    '=====================================
    Private Function IsStartedByInstaller() As Boolean
        ' True only when the machine product key has IPROInstallationMode exactly equal to
        ' "Silent"; any other value, a missing value or a missing key gives False.
        Dim Sorte As Boolean = False

        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            ' If IPRO is installed silently there is a registry key named IPROInstallationMode
            If Not regKey Is Nothing Then

                Dim StartedByInstaller As String = regKey.GetValue("IPROInstallationMode")

                If StartedByInstaller = "Silent" Then
                    Sorte = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return Sorte
    End Function

    ''' <summary>
    ''' Sets the mode marker back to "Normal" so the silent-install state lasts for one run; without
    ''' write access to the machine key the failure is swallowed and the marker stays as it is.
    ''' </summary>
    Private Sub ResetIsStartedByInstaller()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

            If Not regKey Is Nothing Then

                regKey.SetValue("IPROInstallationMode", "Normal")
                regKey.Close()

            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns a two-letter language code in capitalized form taken from the user's Language value,
    ''' compared case-insensitively; unknown or missing values give "En".
    ''' </summary>
    Private Function GetActiveLanguage() As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strReturn As String = ""
        Dim strLanguage As String = "En"
        Dim strCode As String
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not regKey Is Nothing Then
            strReturn = regKey.GetValue("Language")
        End If
        If strReturn <> "" Then
            strCode = strReturn.ToUpper
            Select Case strCode
                Case "EN"
                    strLanguage = "En"
                Case "IT"
                    strLanguage = "It"
                Case "DE"
                    strLanguage = "De"
                Case "PL"
                    strLanguage = "Pl"
                Case Else
                    strLanguage = "En"
            End Select
        End If
        GetActiveLanguage = strLanguage
    End Function

End Module
