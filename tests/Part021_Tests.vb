Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Runs this collection's tests one after another, since they all write the same registry keys and
''' ApplDir values, and the install test finds the installer's dialog through the process-wide open
''' forms.
''' </summary>
<CollectionDefinition("Part021", DisableParallelization:=True)>
Public Class Part021Collection
End Class

''' <summary>The jobs of the installer exe (021): install on the chosen host version, uninstall, clear settings.</summary>
<Collection("Part021")>
Public Class Part021_Tests
    Implements IDisposable

    Private Const NUS As String = "Software\IronCAD\New User Settings\"
    Private Const CLSID As String = "CLSID\{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}"
    ''' <summary>
    ''' Two host version names with a random six-character upper-case suffix, so each test instance
    ''' gets keys that no real install or other run uses. Upper case matters because the install
    ''' test compares the list entries, upper-cased, against these names.
    ''' </summary>
    Private ReadOnly m_Versions As String() = {"IRONCAD T21A" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper, "IRONCAD T21B" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper}
    ''' <summary>
    ''' The installer's module is loaded by assembly name and reached by reflection, so its main
    ''' entry and its non-public AddCatalogSet can be called the way the exe runs them.
    ''' </summary>
    Private Shared ReadOnly m_Module As Type = Reflection.Assembly.Load("IPROInstallation").GetType("IPROInstallation.IPROInstallation")

    Public Sub New()
        ' A host version as its setup leaves it: machine defaults, user keys, and the add-in's COM class
        For Each v In m_Versions
            Registry.LocalMachine.CreateSubKey(NUS & v & "\Applications").Close()
            Registry.CurrentUser.CreateSubKey("Software\IronCAD\" & v & "\Applications").Close()
            Registry.CurrentUser.CreateSubKey("Software\IronCAD\" & v & "\LangDependent\En\CatalogSets").Close()
        Next
        Registry.ClassesRoot.CreateSubKey(CLSID & "\Implemented Categories").Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each v In m_Versions
            ' Passing False makes DeleteSubKeyTree skip keys that are already gone, so tests that
            ' removed entries themselves still dispose without an error.
            Registry.LocalMachine.DeleteSubKeyTree(NUS & v, False)
            Registry.CurrentUser.DeleteSubKeyTree("Software\IronCAD\" & v, False)
        Next
    End Sub

    Private Shared Function RunMain(ParamArray args As String()) As Integer
        ' main takes the argument array as its single parameter, hence the args wrapped in an
        ' object array. Each test expects the returned exit code to be 0.
        Return CInt(m_Module.GetMethod("main").Invoke(Nothing, New Object() {args}))
    End Function

    ' Mono's registry writes a changed key to disk 3 s after the change: wait once, then read back what is on disk.
    Private Shared Function ReadKey(hive As RegistryKey, path As String, name As String, Optional wait As Integer = 0) As Object
        ' With the default wait of 0 the read is immediate. Callers pass 3500 ms, the 3 s flush
        ' plus a margin, on the first read after the installer ran.
        Threading.Thread.Sleep(wait)
        Using k = hive.OpenSubKey(path)
            ' A missing key reads as Nothing, so Assert.Null can check that no entry was written.
            Return If(k Is Nothing, Nothing, k.GetValue(name))
        End Using
    End Function

    <Fact>
    Public Sub InstallRegistersTheAddInForTheChosenVersionOnly()
        Dim chosen = m_Versions(1)
        ' The selection dialog is modal inside main, so a 50 ms WinForms timer ticking in that
        ' dialog's message loop finds it. The timer stops itself so it acts only once, then ticks
        ' the chosen version and presses the accept button.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Application.OpenForms.OfType(Of IPROInstallation.dlgICSelection).FirstOrDefault()
                                 If dlg Is Nothing Then Return
                                 tmr.Stop()
                                 Dim lst = dlg.Controls.OfType(Of CheckedListBox).First()
                                 For i = 0 To lst.Items.Count - 1
                                     ' Every item is set, not only the match: the chosen name is
                                     ' checked and each other version is unchecked.
                                     lst.SetItemChecked(i, lst.Items(i).ToString().ToUpper() = chosen)
                                 Next
                                 CType(dlg.AcceptButton, IButtonControl).PerformClick()
                             End Sub
        tmr.Start()
        Assert.Equal(0, RunMain())
        tmr.Dispose()
        ' The chosen version's machine key must get the add-in's class id as its default value,
        ' and its user key must get LoadOnStartup 1. The other version must get no machine entry.
        Assert.Equal("{407D716D-C16F-4FA7-8C5B-3AA8F26D9397}", ReadKey(Registry.LocalMachine, NUS & chosen & "\Applications\IronPROXT", "", 3500))
        Assert.Equal(1, ReadKey(Registry.CurrentUser, "Software\IronCAD\" & chosen & "\Applications\IronPROXT", "LoadOnStartup"))
        Assert.Null(ReadKey(Registry.LocalMachine, NUS & m_Versions(0) & "\Applications\IronPROXT", ""))
    End Sub

    <Fact>
    Public Sub UninstallRemovesTheAddIn()
        For Each v In m_Versions
            ' Both entries an install leaves are created for every version, so the checks below
            ' prove uninstall removes them from each version, not just one.
            Registry.LocalMachine.CreateSubKey(NUS & v & "\Applications\IronPROXT").Close()
            Registry.CurrentUser.CreateSubKey("Software\IronCAD\" & v & "\Applications\IronPROXT").Close()   ' the user's start entry install writes
        Next
        Assert.Equal(0, RunMain("Uninstall"))
        For Each v In m_Versions
            Assert.Null(Registry.LocalMachine.OpenSubKey(NUS & v & "\Applications\IronPROXT"))
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\IronCAD\" & v & "\Applications\IronPROXT"))
        Next
    End Sub

    <Fact>
    Public Sub ClearSettingsClearsTheVBSettings()
        ' SaveSetting writes under the VB and VBA Program Settings key; after ClearSettings,
        ' GetSetting falls back to the given empty default.
        SaveSetting("IronPROT21", "Section", "Key", "Value")
        Assert.Equal(0, RunMain("ClearSettings"))
        Assert.Equal("", GetSetting("IronPROT21", "Section", "Key", ""))
    End Sub

    ''' <summary>AddCatalogSet for m_Versions(0) on an application folder whose Catalogs hold the given .icc names; returns the folder.</summary>
    Private Function AddCatalogSet(names As String()) As String
        ' A fresh temporary application folder ending in a slash, because Catalogs and the file
        ' names are appended to it directly.
        Dim appl = IO.Path.Combine(IO.Path.GetTempPath(), "p021_" & Guid.NewGuid().ToString("N")) & "/"
        IO.Directory.CreateDirectory(appl & "Catalogs")
        For Each name In names
            IO.File.WriteAllText(appl & "Catalogs/" & name & ".icc", "")
        Next
        Using k = Registry.LocalMachine.CreateSubKey("Software\Prirevo\IronPROXT")
            ' The old ApplDir is kept so the Finally can restore it, or delete the value if there
            ' was none, even when AddCatalogSet throws.
            Dim oldAppl = k.GetValue("ApplDir")
            k.SetValue("ApplDir", appl)
            Try
                ' AddCatalogSet is private and shared, hence the NonPublic and Static flags; it
                ' gets the first test version and 0.
                m_Module.GetMethod("AddCatalogSet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, New Object() {m_Versions(0), 0})
            Finally
                If oldAppl Is Nothing Then k.DeleteValue("ApplDir") Else k.SetValue("ApplDir", oldAppl)
            End Try
        End Using
        Return appl
    End Function

    <Fact>
    Public Sub CatalogSetKeepsTheFourthCatalogAndAddsTheNextAfterIt()
        Dim appl = AddCatalogSet({"IronPRO_XT Mech", "IronPRO_XT Tools", "IronPRO_XT Utils", "IronPRO_XT Arch", "IronPRO_XT Extra"})
        Dim setKey = "Software\IronCAD\" & m_Versions(0) & "\LangDependent\En\CatalogSets\IronPRO"
        ' Of the five catalogues, the fourth, Arch, must be stored as Cat0004 and the fifth,
        ' Extra, as Cat0005 of the IronPRO set.
        Assert.EndsWith("IronPRO_XT Arch.icc", CStr(ReadKey(Registry.CurrentUser, setKey, "Cat0004", 3500)))
        Assert.EndsWith("IronPRO_XT Extra.icc", CStr(ReadKey(Registry.CurrentUser, setKey, "Cat0005")))
        IO.Directory.Delete(appl, True)
    End Sub

    <Fact>
    Public Sub CatalogSetOfTheICMechVersionIsItsOwnOnly()
        Const KeyNV As String = "Software\\Prirevo\\IronPROXT\\"   ' spelled as IsICMechanical reads it
        ' With this NameVersion the set is expected under IC-Mechanical. The value is removed in
        ' the Finally so later tests read the IronPRO case.
        Registry.LocalMachine.CreateSubKey(KeyNV).SetValue("NameVersion", "IronPRO XT ICM")
        Dim appl As String
        Try
            appl = AddCatalogSet({"ICMech Mech", "ICMech Tools", "ICMech Utils", "ICMech Arch"})
        Finally
            Registry.LocalMachine.CreateSubKey(KeyNV).DeleteValue("NameVersion", False)
        End Try
        Dim sets = "Software\IronCAD\" & m_Versions(0) & "\LangDependent\En\CatalogSets\"
        Assert.EndsWith("ICMech Arch.icc", CStr(ReadKey(Registry.CurrentUser, sets & "IC-Mechanical", "Cat0004", 3500)))
        Assert.Null(Registry.CurrentUser.OpenSubKey(sets & "IronPRO"))   ' no set of the IronPRO catalogues, which this version has not
        IO.Directory.Delete(appl, True)
    End Sub

    <Fact>
    Public Sub InstallFromAPathCopiesTheLicenceAndEndsWithTheUserCopy()
        ' src holds the licence file, and its subfolder appl is the application folder the licence
        ' must be copied into.
        Dim src = IO.Path.Combine(IO.Path.GetTempPath(), "p021_" & Guid.NewGuid().ToString("N")) & "/", appl = src & "appl/"
        IO.Directory.CreateDirectory(appl)
        IO.File.WriteAllText(src & "IronPROXT.lic", "licence")
        Dim bMadeLicDir = Not IO.Directory.Exists("/usr/share/Prirevo")   ' the code's CommonApplicationData copy (Mono: /usr/share)
        Dim keys = {"Software\Prirevo\IronPROXT", "Software\\Prirevo\\IronPROXT\\"}   ' both spellings the code reads
        For Each k In keys
            Registry.LocalMachine.CreateSubKey(k).SetValue("ApplDir", appl)
        Next
        ' The user's key is removed first, so the HKCU values read below can only come from this
        ' install run.
        Registry.CurrentUser.DeleteSubKeyTree(keys(1), False)   ' a new user
        Try
            Assert.Equal(0, RunMain(src))   ' a path given: the silent install on every version found
        Finally
            For Each k In keys
                Registry.LocalMachine.CreateSubKey(k).DeleteValue("ApplDir", False)
            Next
        End Try
        Assert.Equal("licence", IO.File.ReadAllText(appl & "IronPROXT.lic"))
        Assert.Equal(appl, ReadKey(Registry.CurrentUser, keys(0), "ApplDir", 3500))   ' HKLM's key copied to HKCU
        Assert.Equal(0, ReadKey(Registry.CurrentUser, keys(0), "DontStartUpAddIn"))   ' beside the add-in's start flag
        IO.Directory.Delete(src, True)
        ' The shared folder is removed only when this test created it, so a folder that was
        ' already there is left alone.
        If bMadeLicDir Then IO.Directory.Delete("/usr/share/Prirevo", True)
    End Sub
End Class
