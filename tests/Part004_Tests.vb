Imports Microsoft.Win32
Imports Xunit

''' <summary>004 ZendaZo: the settings exe (the user's registry settings, .ips files, the host's profile folders).</summary>
Public Class Part004_Tests
    Implements IDisposable

    Private Const Key As String = "Software\\Prirevo\\IronPROXT\\"   ' spelled as the dialog spells it
    ''' <summary>
    ''' Each test instance gets its own folder for the application directory, prefs, profile roots
    ''' and exported files.
    ''' </summary>
    Private ReadOnly m_Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "p004_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' These are the ten path text boxes. Snapshot and the .ips round trip use them, and the browse
    ''' test derives each box's button from its name.
    ''' </summary>
    Private Shared ReadOnly Fields As String() = {"txtApplication", "txtCatalogs", "txtLibrary", "txtMaterial", "txtNormative", "txtTemplate",
        "txtPreferences", "txtArch", "txtLiveUpdate", "txtFileNumbering"}

    ' The user's key as an earlier run left it; the host's roaming and local profile folders under m_Dir.
    Private Function Open(Optional newUser As Boolean = False) As Form
        IO.Directory.CreateDirectory(m_Dir & "/appl/Bin/it")
        If newUser Then
            Registry.CurrentUser.DeleteSubKeyTree(Key, False)
        Else
            Using k = Registry.CurrentUser.CreateSubKey(Key)
                k.SetValue("ApplDir", m_Dir & "/appl/") : k.SetValue("PrefsDir", m_Dir & "/prefs") : k.SetValue("Language", "it")
                k.SetValue("DontStartUpAddIn", 0) : k.SetValue("HideIPROAttachmentIcon", 0) : k.Flush()
            End Using
            Using k = Registry.CurrentUser.CreateSubKey(Key & "LiveUpdate")
                k.SetValue("EnableLiveUpdate", 0) : k.Flush()
            End Using
        End If
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_Dir & "/roaming")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", m_Dir & "/local")
        Dim dlg As New ZendaZo.dlgSettings()
        ' Show followed by DoEvents lets the form's Load handler fill the controls before the
        ' caller reads them.
        dlg.Show()
        Application.DoEvents()
        Return dlg
    End Function

    ' The profile folders' roots (XDG_*) as the run had them, put back after each test.
    Private Shared ReadOnly Xdg As String() = {Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), Environment.GetEnvironmentVariable("XDG_DATA_HOME")}
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Xdg(0))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Xdg(1))
    End Sub

    ' The dialog's controls and handlers are Friend/Private: reached as the form's own code reaches them.
    Private Shared Function Ctl(Of T)(dlg As Form, name As String) As T
        Return CType(dlg.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), T)
    End Function
    Private Shared Sub Press(dlg As Form, name As String)   ' raises Click, so the button must be joined to its handler
        ' OnClick is protected and is invoked by reflection to raise Click directly.
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl(Of Button)(dlg, name), {EventArgs.Empty})
    End Sub
    Private Shared Sub Run(dlg As Form, name As String, ParamArray args As Object())
        ' Runs a private method of the dialog by name, for example ExportFile or ImportFile with a
        ' path.
        dlg.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, args)
    End Sub

    <Fact>
    Public Sub LoadCopiesTheMachineSettingsToAUserWithoutThem()
        Using lm = Registry.LocalMachine.CreateSubKey(Key), lu = lm.CreateSubKey("LiveUpdate")
            ' Only the machine key holds ApplDir and EnableLiveUpdate = 1. The new user's dialog
            ' must show both and, after closing, leave ApplDir in the user key.
            lm.SetValue("ApplDir", m_Dir & "/appl/") : lu.SetValue("EnableLiveUpdate", 1) : lu.Flush() : lm.Flush()
        End Using
        Using c As New ModalCloser()
            Dim dlg = Open(newUser:=True)
            Assert.Equal(m_Dir & "/appl/", Ctl(Of TextBox)(dlg, "txtApplication").Text)
            Assert.True(Ctl(Of CheckBox)(dlg, "ToggleLiveUpdate").Checked)
            ' No message box appeared while the dialog loaded.
            Assert.Empty(c.Texts)
            dlg.Close()
        End Using
        Assert.Equal(m_Dir & "/appl/", Registry.CurrentUser.OpenSubKey(Key).GetValue("ApplDir"))
    End Sub

    <Fact>
    Public Sub ApplyWritesTheTypedValues()
        Using c As New ModalCloser()
            Dim dlg = Open()
            Assert.Equal(m_Dir & "/appl/", Ctl(Of TextBox)(dlg, "txtApplication").Text)
            ' The stored "it" is shown as "Italian". Choosing index 0 is saved as "en" on Apply.
            Assert.Equal("Italian", Ctl(Of ComboBox)(dlg, "ComboLanguage").Text)
            Ctl(Of ComboBox)(dlg, "ComboLanguage").SelectedIndex = 0
            Ctl(Of TextBox)(dlg, "txtNormative").Text = m_Dir & "/norme/"
            Ctl(Of CheckBox)(dlg, "ToggleLiveUpdate").Checked = True
            ' Separator index 2 shows "." in the label and is saved as "2" in the VB settings
            ' store.
            Ctl(Of ComboBox)(dlg, "ComboSep").SelectedIndex = 2
            Assert.Equal(".", Ctl(Of Label)(dlg, "lblSep1").Text)
            Ctl(Of CheckBox)(dlg, "ToggleMultiDialogs").Checked = True
            Press(dlg, "btnApply")
            ' Apply closes and disposes the dialog. Any message box texts are shown if it did not.
            Assert.True(dlg.IsDisposed, String.Join("|", c.Texts))
        End Using
        Dim k = Registry.CurrentUser.OpenSubKey(Key)
        Assert.Equal({"en", m_Dir & "/norme/"}, {k.GetValue("Language"), k.GetValue("NormeDir")})
        Assert.Equal(1, Registry.CurrentUser.OpenSubKey(Key & "LiveUpdate").GetValue("EnableLiveUpdate"))
        Assert.Equal("2", GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator"))
        Assert.True(IPROGetICOpenDialogs.IsMultiActionAllowed())
        ' The multi-dialog flag is reset here because it outlives this test.
        IPROGetICOpenDialogs.SetMultiActionAllowed(False)
    End Sub

    <Fact>
    Public Sub AnExportedIpsFileImportsBackIntoTheSameFields()
        Dim file = m_Dir & "/settings.ips", before As String
        Using c As New ModalCloser()
            Dim dlg = Open()
            For Each f In Fields
                Ctl(Of TextBox)(dlg, f).Text = m_Dir & "/" & f & "/"
            Next
            Ctl(Of ComboBox)(dlg, "ComboFaceToDXFFname3").SelectedIndex = 3
            Ctl(Of ComboBox)(dlg, "ComboSep").SelectedIndex = 4
            Ctl(Of CheckBox)(dlg, "ToggleLiveUpdate").Checked = True
            ' The snapshot is taken after the fields are edited but before Apply. The registry
            ' therefore keeps the earlier values, which is why the reopened dialog differs until
            ' the file is imported.
            before = Snapshot(dlg)
            Run(dlg, "ExportFile", file)   ' what Export does with the file the user picks
            dlg.Close()
            dlg = Open()
            Assert.NotEqual(before, Snapshot(dlg))
            Run(dlg, "ImportFile", file)
            Assert.Equal(before, Snapshot(dlg))
            dlg.Close()
            Assert.Empty(c.Texts)
        End Using
    End Sub

    Private Shared Function Snapshot(dlg As Form) As String
        ' Text fields, combo indexes and two check states are joined into one string, so a single
        ' equality compares the whole form.
        Return String.Join("|", Fields.Select(Function(f) Ctl(Of TextBox)(dlg, f).Text)) & "|" &
            String.Join("|", {"ComboLanguage", "ComboFaceToDXFFname1", "ComboFaceToDXFFname2", "ComboFaceToDXFFname3", "ComboSep"}.Select(Function(f) Ctl(Of ComboBox)(dlg, f).SelectedIndex)) &
            Ctl(Of CheckBox)(dlg, "ToggleLiveUpdate").Checked & Ctl(Of CheckBox)(dlg, "ToggleMaterialSM").Checked
    End Function

    <Fact>
    Public Sub BackupAndRestoreCopyTheProfileFolders()
        Dim roaming = m_Dir & "/roaming/IronCAD/IronCAD/2023", local = m_Dir & "/local/IronCAD/IronCAD/2023"
        IO.Directory.CreateDirectory(roaming & "/Settings")
        IO.Directory.CreateDirectory(local & "/Cache")
        IO.File.WriteAllText(roaming & "/Settings/a.cfg", "a")
        IO.File.WriteAllText(local & "/Cache/l.cfg", "l")
        Using c As New ModalCloser()
            Dim dlg = Open()
            Dim node = Ctl(Of Infragistics.Win.UltraWinTree.UltraTree)(dlg, "TreeProducts").Nodes(0).Nodes(0)
            node.Selected = True
            ' Selecting the first version node under the first product enables Backup. Restore
            ' stays off because no backup exists yet.
            Assert.Equal({True, False}, {Ctl(Of Button)(dlg, "btnBackupIC").Enabled, Ctl(Of Button)(dlg, "btnRestoreIC").Enabled})
            Press(dlg, "btnBackupIC")
            ' Backup copies the version folder of each profile root to Roaming and Local under
            ' PrefsDir/ICSettings.
            Assert.True(IO.File.Exists(m_Dir & "/prefs/ICSettings/IronCAD/2023/Roaming/Settings/a.cfg"), String.Join("|", c.Texts))
            Assert.True(IO.File.Exists(m_Dir & "/prefs/ICSettings/IronCAD/2023/Local/Cache/l.cfg"))

            IO.File.Delete(roaming & "/Settings/a.cfg")
            IO.File.WriteAllText(roaming & "/new.cfg", "n")
            IO.File.Delete(local & "/Cache/l.cfg")
            Press(dlg, "btnRestoreIC")
            Assert.Equal("a", IO.File.ReadAllText(roaming & "/Settings/a.cfg"))
            ' Restore replaces the roaming folder as a whole, so a file added after the backup is
            ' gone.
            Assert.False(IO.File.Exists(roaming & "/new.cfg"))
            Assert.Equal("l", IO.File.ReadAllText(local & "/Cache/l.cfg"))
            Assert.Contains("Settings restored.", String.Join("|", c.Texts))
            dlg.Close()
        End Using
    End Sub

    ' Answers Mono's file dialog with the name (its file-name box and accept button); closes the message boxes.
    Private Shared Function AnswerFileDialogs(fileName As String) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   Dim box = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(b) b.GetType() Is GetType(ComboBox) AndAlso b.DropDownStyle = ComboBoxStyle.DropDown)
                                   ' The file dialog is recognized by a plain ComboBox in DropDown
                                   ' style; subclasses are excluded by the exact type test. Any
                                   ' other modal form, such as a message box, is closed. In this
                                   ' single-line If, both statements after Else run only when the
                                   ' box is found.
                                   If box Is Nothing Then f.Close() Else box.Text = fileName : CType(f.AcceptButton, Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        ' The caller disposes the timer with Using, which stops it.
        Return t
    End Function
    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth-first, each control followed by all of its descendants.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(AllControls(k)))
    End Function

    <Fact>
    Public Sub AnExportedApsArchiveImportsBackIntoTheProfileFolders()
        Dim roaming = m_Dir & "/roaming/IronCAD/IronCAD/2023", local = m_Dir & "/local/IronCAD/IronCAD/2023", aps = m_Dir & "/profile.aps"
        IO.Directory.CreateDirectory(roaming & "/Settings")
        IO.Directory.CreateDirectory(local & "/Cache")
        IO.File.WriteAllText(roaming & "/Settings/a.cfg", "a")
        IO.File.WriteAllText(local & "/Cache/l.cfg", "l")
        Dim dlg = Open()
        Ctl(Of Infragistics.Win.UltraWinTree.UltraTree)(dlg, "TreeProducts").Nodes(0).Nodes(0).Selected = True
        Using AnswerFileDialogs(aps)
            Press(dlg, "btnExportIC")
            Assert.True(IO.File.Exists(aps))
            IO.File.Delete(roaming & "/Settings/a.cfg")
            IO.File.WriteAllText(roaming & "/new.cfg", "n")
            IO.File.Delete(local & "/Cache/l.cfg")
            ' A leftover folder under the temp restore path must not reach the profile through the
            ' import.
            Dim stale = IO.Path.Combine(IO.Path.GetTempPath(), "ICRestoreSettings", "Roaming")   ' left behind by an import that failed
            IO.Directory.CreateDirectory(stale) : IO.File.WriteAllText(IO.Path.Combine(stale, "stale.cfg"), "s")
            Press(dlg, "btnImportIC")
        End Using
        dlg.Close()
        Assert.Equal("a", IO.File.ReadAllText(roaming & "/Settings/a.cfg"))
        Assert.False(IO.File.Exists(roaming & "/new.cfg"))
        ' The stale file planted before the import is absent from the roaming folder afterwards.
        Assert.False(IO.File.Exists(roaming & "/stale.cfg"))
        Assert.Equal("l", IO.File.ReadAllText(local & "/Cache/l.cfg"))
    End Sub

    <Fact>
    Public Sub DefaultsCopyTheMachineSettingsIntoTheUsersKey()
        Using lm = Registry.LocalMachine.CreateSubKey(Key)
            ' Only the machine key holds TemplateDir.
            lm.SetValue("TemplateDir", m_Dir & "/templates/") : lm.Flush()
        End Using
        Using c As New ModalCloser()
            Dim dlg = Open()
            Ctl(Of ComboBox)(dlg, "ComboFaceToDXFFname1").SelectedIndex = 3
            Press(dlg, "btnDefault")
            Assert.Equal(m_Dir & "/templates/", Ctl(Of TextBox)(dlg, "txtTemplate").Text)
            ' Defaults also sets the face-to-DXF combo back to index 1, and it writes the machine
            ' values into the user key.
            Assert.Equal(1, Ctl(Of ComboBox)(dlg, "ComboFaceToDXFFname1").SelectedIndex)
            dlg.Close()
        End Using
        Assert.Equal(m_Dir & "/templates/", Registry.CurrentUser.OpenSubKey(Key).GetValue("TemplateDir"))
    End Sub

    ' A first start as a new user (own registry, no user key): the exe shows the dialog filled from
    ' the machine's key, which it copies to the user.
    <Fact>
    Public Sub TheExeStartsAndCopiesTheMachineSettingsToANewUser()
        ' The user key's files sit under home/.mono/registry, so the wait can watch for the copied
        ' LiveUpdate subkey.
        Dim machine = m_Dir & "/machine/LocalMachine/software/prirevo/ironproxt", user = m_Dir & "/home/.mono/registry/CurrentUser/software/prirevo/ironproxt"
        IO.Directory.CreateDirectory(machine & "/liveupdate")
        IO.Directory.CreateDirectory(m_Dir & "/appl/Bin")
        IO.File.WriteAllText(machine & "/values.xml", "<values><value name=""ApplDir"" type=""string"">" & m_Dir & "/appl/</value></values>")
        IO.File.WriteAllText(machine & "/liveupdate/values.xml", "<values><value name=""EnableLiveUpdate"" type=""int"">1</value></values>")
        Using p = StartAsNewUser("ZendaZo.exe", m_Dir, Function() IO.File.Exists(user & "/liveupdate/values.xml"))
            ' After the copy, the process must still be running two seconds later, which means it
            ' stayed up with its dialog.
            Threading.Thread.Sleep(2000)
            Assert.False(p.HasExited)   ' the dialog is up
            p.Kill()
        End Using
        Assert.Contains(m_Dir & "/appl/", IO.File.ReadAllText(user & "/values.xml"))
        Assert.Contains("EnableLiveUpdate", IO.File.ReadAllText(user & "/liveupdate/values.xml"))
    End Sub

    ' Presses the default button (OK, Yes) of the message boxes the job opens, as a user confirms.
    Private Shared Function Confirm() As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   ' Presses the accept button of every modal form open at each
                                   ' tick, every 100 ms, until the caller disposes the timer.
                                   CType(f.AcceptButton, Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub ResetRemovesTheSuitesSettings()
        ' SaveSetting stores under "VB and VBA Program Settings" in the user key. Reset must
        ' remove the whole section for this application name.
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator", "2")
        Dim dlg = Open()
        Using Confirm()
            Press(dlg, "btnResetSetting")
        End Using
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\IronPROXT-Settings"))
        dlg.Close()   ' which saves the dialog's place again
    End Sub

    <Fact>
    Public Sub DefaultProfileEmptiesTheVersionsFolders()
        Dim roaming = m_Dir & "/roaming/IronCAD/IronCAD/2023"
        IO.Directory.CreateDirectory(roaming & "/Settings")
        IO.File.WriteAllText(roaming & "/Settings/a.cfg", "a")
        IO.File.WriteAllText(roaming & "/top.cfg", "t")
        Dim dlg = Open()
        Ctl(Of Infragistics.Win.UltraWinTree.UltraTree)(dlg, "TreeProducts").Nodes(0).Nodes(0).Selected = True
        Using Confirm()
            Press(dlg, "btnDefaultIC")
        End Using
        dlg.Close()
        ' Default empties the version folder's subfolders but keeps the files at its top level.
        Assert.False(IO.Directory.Exists(roaming & "/Settings"))
        Assert.True(IO.File.Exists(roaming & "/top.cfg"))
    End Sub

    <Fact>
    Public Sub EachBrowseButtonSetsItsOwnField()
        IO.Directory.CreateDirectory(m_Dir & "/cat")
        Dim dlg = Open()
        ' Here Confirm answers each folder dialog by its accept button. The folder returned is
        ' therefore the one the text box held before the press.
        Using Confirm()
            For Each f In Fields   ' txtX is browsed by btnX; Mono's folder dialog hands back the folder it opens on
                Ctl(Of TextBox)(dlg, f).Text = m_Dir & "/cat/"
                Press(dlg, "btn" & f.Substring(3))
                Assert.Equal(m_Dir & "/cat", Ctl(Of TextBox)(dlg, f).Text.TrimEnd("\"c))
            Next
        End Using
        dlg.Close()
    End Sub
End Class
