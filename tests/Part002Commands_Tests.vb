Imports Xunit
Imports IronCADStandIn
Imports interop.ICApiIronCAD
Imports Microsoft.Win32

''' <summary>002's command buttons (and 024's "select drawings") and the classes they start: each on the user's input, result read back.</summary>
Public Class Part002Commands_Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so App, Doc and Dir are fresh each time, and
    ''' Dispose runs after every test.
    ''' </summary>
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()
    ''' <summary>
    ''' CreateDirectory returns the folder's info, and FullName gives Dir as an absolute path.
    ''' </summary>
    Private ReadOnly Dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p002c_" & Guid.NewGuid().ToString("N"))).FullName

    Private Function WriteFile(name As String, ParamArray lines As String()) As String
        ' The parent folders are created first, so names such as "Catalogs/A.icc" work. With no
        ' lines, an empty file is written.
        Dim f = IO.Path.Combine(Dir, name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(f))
        IO.File.WriteAllLines(f, lines)
        Return f
    End Function

    ''' <summary>
    ''' One entry per SetSetting call, in call order: the subkey, the value name, and the value
    ''' before the change (Nothing if it was absent).
    ''' </summary>
    Private ReadOnly m_OldSettings As New List(Of Tuple(Of String, String, Object))

    ''' <summary>Sets an HKCU suite setting for this test; Dispose puts the old value back.</summary>
    Private Sub SetSetting(name As String, value As String, Optional subKey As String = "")
        ' CreateSubKey opens the key, creating it if needed. The old value is read before SetValue
        ' overwrites it, so Dispose can put it back.
        Using k = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT" & subKey)
            m_OldSettings.Add(Tuple.Create(subKey, name, k.GetValue(name)))
            k.SetValue(name, value)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In m_OldSettings
            Using k = Registry.CurrentUser.CreateSubKey("Software\Prirevo\IronPROXT" & t.Item1)
                ' A value that was absent before is deleted; the False argument means a missing
                ' value does not throw.
                If t.Item3 Is Nothing Then k.DeleteValue(t.Item2, False) Else k.SetValue(t.Item2, t.Item3)
            End Using
        Next
        ' The recursive delete removes every file the test wrote under Dir.
        IO.Directory.Delete(Dir, True)
    End Sub

    ''' <summary>When the dialog titled title opens: fill does what the user does in it, then OK is pressed.</summary>
    Private Shared Function Answer(title As String, fill As Action(Of Form)) As Timer
        ' A Forms timer ticks on the UI thread's message loop, and that loop keeps running while
        ' the command's modal dialog is shown. Every 50 ms the timer looks for an open form whose
        ' title equals title exactly.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Text = title)
                                 If f Is Nothing Then Return
                                 ' The timer stops before fill runs, so the dialog is answered
                                 ' only once, even if fill or the click pumps messages.
                                 tmr.Stop()
                                 fill(f)
                                 ' Clicking the form's AcceptButton is how OK gets pressed. The
                                 ' callers wrap the timer in Using, so it is disposed once the
                                 ' command returns.
                                 CType(f.AcceptButton, IButtonControl).PerformClick()
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    Private Shared Function Tick(ParamArray startsWith As String()) As Action(Of Form)
        Return Sub(f)
                   ' Only the first CheckedListBox placed directly on the form is set. Items whose
                   ' text starts with a given prefix are ticked and all others are cleared; for
                   ' example, Tick("B.icc") with A.icc and B.icc listed leaves only B.icc ticked.
                   Dim lst = f.Controls.OfType(Of CheckedListBox).First()
                   For i = 0 To lst.Items.Count - 1
                       lst.SetItemChecked(i, startsWith.Any(Function(s) CStr(lst.Items(i)).StartsWith(s)))
                   Next
               End Sub
    End Function

    Private Shared Function SetCell(row As Integer, col As Integer, value As String) As Action(Of Form)
        ' Writes into the first DataGridView on the form. Row and column are zero-based.
        Return Sub(f) f.Controls.OfType(Of DataGridView).First().Rows(row).Cells(col).Value = value
    End Function

    Private m_Site As AddinSite

    ''' <summary>Presses the command button 002 (loaded by the host at start) created under that name.</summary>
    Private Sub Press(name As String)
        Cmd(name).Click()
    End Sub

    Private Function Cmd(name As String) As CommandHandler
        ' The add-in is loaded only at the first lookup, so a test can set registry values or
        ' build its scene first; later lookups reuse the same site. Single throws unless exactly
        ' one command has that name.
        If m_Site Is Nothing Then m_Site = HostDrops.LoadAddin(App, "TalroFen.IPROStartup")
        Return m_Site.Commands.Single(Function(c) c.Name = name)
    End Function

    <Fact>
    Public Sub ExplorerOpensInsertsAndSaves()
        ' Before each press, ChosenFiles holds the file names the user is taken to pick for that
        ' command.
        IPROUserInput.ChosenFiles = {"/w/Pump.ics"}
        Press("IPROExplorer")
        Assert.Equal("/w/Pump.ics", App.ActiveScene.FullPath)
        IPROUserInput.ChosenFiles = {"/w/Shaft.ics"}
        Press("IPROInsert")
        Assert.Equal("/w/Shaft.ics", App.ActiveScene.Root.Children.Single().ExternalLink)
        IPROUserInput.ChosenFiles = {"/w/Pump2.ics"}
        Press("IPROSaveAs")
        Assert.Equal("/w/Pump2.ics", App.FilesWritten.Last())
    End Sub

    <Fact>
    Public Sub ImportOpensANewSceneWhenNoneIsOpen()
        ' Exit leaves no scene open, so the import must open one itself. The imported element
        ' takes the file's base name.
        App.Exit()
        IPROUserInput.ChosenFiles = {"/w/Flange.stp"}
        Press("IPROImport")
        Assert.Equal("Flange", App.ActiveScene.Root.Children.Single().Name)
    End Sub

    <Fact>
    Public Sub ExportWritesTheTopElementInThePickedFormat()
        Doc.Name = "Pump"
        ' Two names are picked, and only the STL one is expected in FilesWritten.
        IPROUserInput.ChosenFiles = {"/w/Pump.stl", "/w/Pump.txt"}
        Press("IPRO3DExport")
        Assert.Equal({"/w/Pump.stl"}, App.FilesWritten)
    End Sub

    <Fact>
    Public Sub CatalogSetHoldsTheTickedCatalogues()
        WriteFile("Catalogs/A.icc") : WriteFile("Catalogs/B.icc")
        SetSetting("ApplDir", Dir & "\")
        ' The language key is created empty beforehand, so it exists when the command writes the
        ' catalogue set beneath it.
        Registry.CurrentUser.CreateSubKey("Software\IronCAD\IronCAD 22.0\LangDependent\ENU").Close()
        Using Answer("IronPRO catalogue set", Tick("B.icc"))
            Press("PROCatalogSet")
        End Using
        Using k = Registry.CurrentUser.OpenSubKey("Software\IronCAD\IronCAD 22.0\LangDependent\ENU\CatalogSets\IronPRO")
            ' Only B was ticked, so the set holds a single entry with its full path under ApplDir.
            Assert.Equal(Dir & "\Catalogs\B.icc", k.GetValue("Cat0001"))
            Assert.Equal(1, k.GetValue("Count"))
        End Using
    End Sub

    <Fact>
    Public Sub SetMaterialGivesThePartsOfTheAssemblyNameAndDensity()
        ' Densities are written with a decimal comma. "Alu|2,7" becomes 2700 on the part, a factor
        ' of 1000, and its list item reads "Metals: Alu", the file's base name then the material
        ' name.
        WriteFile("Mat/Metals.dat", "# name|density|texture", "Steel|7,85|steel.bmp", "Alu|2,7|alu.bmp")
        SetSetting("MaterialDir", IO.Path.Combine(Dir, "Mat"))
        Dim part = Doc.AddPart("P", Doc.AddAssembly("G"))
        Using Answer("Material", Tick("Metals: Alu"))
            ' The assembly is selected rather than the part, and the part inside it is expected to
            ' get the material.
            Doc.AddElementToSelection(part.ParentElement, True) : Press("PROSetDensity")
        End Using
        Assert.Equal(2700, part.MassDensity, 6)
        Assert.Equal("Alu", part.MaterialName)
    End Sub

    <Fact>
    Public Sub PrintManagerAddsThePickedDrawingsToThePrintList()
        ' Pointing TEMP at Dir makes the command's PrintList.log land where the test reads it;
        ' Environ reads the same variable.
        System.Environment.SetEnvironmentVariable("TEMP", Dir)
        IPROUserInput.ChosenFiles = {"/w/a.icd", "/w/b.dxf"}
        Call New IPROPrintMgr.IPROPrintMgr().StartPrintManager(Nothing)
        Assert.Equal({"/w/a.icd", "/w/b.dxf"}, IO.File.ReadAllLines(Environ("TEMP") & "\PrintList.log"))
    End Sub

    <Fact>
    Public Sub TitleBlockEditorWritesTheDrawingsFields()
        ' The drawing opened here is the document EditTitleBlock works on. SetCell(0, 1) edits the
        ' second column of the Title row.
        Dim drawing = CType(App.OpenNewDoc(eZDocType.Z_DRAWING, False, True, ""), SceneDoc)
        drawing.Root.CustomProps.AddCustomProp("Title", "Old", True)
        Using Answer("Title block", SetCell(0, 1, "Shaft"))
            Press("EditTitleBlock")
        End Using
        Assert.Equal("Shaft", drawing.Root.CustomProps.GetValueByName("Title"))
    End Sub

    <Fact>
    Public Sub Create2DSavesTheDrawingBesideTheScene()
        ' Doc.Name is a real file path, so the drawing goes into the same folder with the .icd
        ' extension.
        Doc.Name = WriteFile("Pump.ics")
        Press("Create2D")
        Assert.Equal(IO.Path.Combine(Dir, "Pump.icd"), App.FilesWritten.Single())
        Assert.Equal(eZDocType.Z_DRAWING, App.ActiveScene.DocType)
    End Sub

    <Fact>
    Public Sub ActiveManagerAppliesThePickedRow()
        Dim part = Doc.AddPart("Pin")
        part.Parameters.Add(New Parameter("W", eZParamType.Z_PARAMETER_TYPE_LENGTH, 10))
        Dim atSet = part.CreateAttributeSet("IPROActivePart")
        atSet.Add("IColumns", Nothing, True) : atSet.Add("IRows", Nothing, True)
        ' Each column entry is "name;reference;kind;" and entries are separated by "|". Each row
        ' is its values in column order, separated by "|". Ticking "Pin - Row1" should therefore
        ' set W to 30 and the custom property Mat to Alu.
        atSet.ByName("IColumns").AttributeSet.Add("ColData", "W;\W\;Parameter;|Mat;\_CUSTOM_Mat\;Custom;|", False)
        atSet.ByName("IRows").AttributeSet.Add("Row0", "20|Steel|", False)
        atSet.ByName("IRows").AttributeSet.Add("Row1", "@30|Alu|", False)
        Using Answer("PROActive parts", Tick("Pin - Row1"))
            Press("IPROActiveManager")
        End Using
        Assert.Equal(30, part.Parameters(0).Value)
        Assert.Equal("Alu", part.CustomProps.GetValueByName("Mat"))
    End Sub

    <Fact>
    Public Sub CodeGenNumbersTheSelectionFromTheTemplate()
        Dim part = Doc.AddPart("Screw")
        part.Parameters.Add(New Parameter("D", eZParamType.Z_PARAMETER_TYPE_LENGTH, 8))
        Doc.AddElementToSelection(part, True)
        ' Braces in the template are filled per part: {D} takes parameter D (8) and {Name} the
        ' part's name, which gives "SCR-8-Screw".
        Using Answer("Code template", SetCell(0, 0, "SCR-{D}-{Name}"))
            Press("IPROCodeGen")
        End Using
        Assert.Equal("SCR-8-Screw", part.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub KernelManagerSetsTheTickedPartsToParasolidAndTheOthersToACIS()
        Dim a = Doc.AddPart("A"), b = Doc.AddPart("B")
        b.KernelType = 2
        ' The list items begin with the part name followed by " [", which is what the prefix
        ' matches.
        Using Answer("Parasolid kernel (not ticked: ACIS)", Tick("B ["))
            Press("IPROKernelMgr")
        End Using
        Assert.Equal({2, 1}, {a.KernelType, b.KernelType})
    End Sub

    <Fact>
    Public Sub SheetMetalTableEditsAreWrittenBack()
        ' The "#" header line is not a grid row, so cell (1, 1) is the second data row's Radius.
        ' "2|2" becomes "2|3", and the header is written back unchanged.
        Dim f = WriteFile("Norme/SheetMetal/SheetMet01.dat", "# Thickness|Radius", "1|1", "2|2")
        SetSetting("NormeDir", Dir)
        Using Answer("Sheet-metal table", SetCell(1, 1, "3"))
            Press("IPROEditSMTable")
        End Using
        Assert.Equal({"# Thickness|Radius", "1|1", "2|3"}, IO.File.ReadAllLines(f))
    End Sub

    <Fact>
    Public Sub ReplaceElementPutsTheFileInItsPlace()
        Dim old = Doc.AddPart("Old", Doc.AddAssembly("G"))
        ' A shift of 50 along x appears in M(12) of the transform, and the replacement must keep
        ' it.
        old.Shift(50, 0, 0)
        IPROUserInput.ChosenFiles = {"/w/New.ics"}
        Doc.AddElementToSelection(old, True) : Press("IPROReplaceElms")
        Dim replaced = old.ParentElement.Children.Single()
        Assert.Equal("/w/New.ics", replaced.ExternalLink)
        Assert.Equal(50, replaced.Transform.M(12))
    End Sub

    <Fact>
    Public Sub AttachmentIsAddedOnceAndReported()
        Dim part = Doc.AddPart("P")
        Doc.AddElementToSelection(part, True)
        ' Refresh reports whether the command is on. Adding the same file twice must leave one
        ' attribute entry, and must turn the open command on.
        Assert.False(Cmd("IPROOpenAttachment").Refresh())
        For i = 1 To 2
            IPROUserInput.ChosenFiles = {"/w/spec.pdf"}
            Press("IPROAddAttachment")
        Next
        Assert.True(Cmd("IPROOpenAttachment").Refresh())
        Assert.Equal(1, part.GetAttributeSet("IPROAttachment").Count)
    End Sub

    <Fact>
    Public Sub LiveUpdateInstallsTheDownloadedFilesWhen002Closes()
        WriteFile("dl/Norme/new.dat", "x")
        SetSetting("LiveUpdateDownloadFolder", IO.Path.Combine(Dir, "dl"), "\LiveUpdate")
        SetSetting("ApplDir", IO.Path.Combine(Dir, "appl"))
        ' VB strings have no escapes, so this key path keeps its doubled backslashes and differs
        ' from the path SetSetting uses.
        Using k = Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\LiveUpdate") ' the spelling 002 reads
            k.SetValue("EnableLiveUpdate", "True") : k.Flush()
        End Using
        m_Site = HostDrops.LoadAddin(App, "TalroFen.IPROStartup")
        ' DeInitSelf is what closes 002. The downloaded Norme file must then be found under
        ' ApplDir; Trim drops the line end that WriteAllLines adds.
        CType(m_Site.Server, IZAddinServer).DeInitSelf()
        Assert.Equal("x", IO.File.ReadAllText(IO.Path.Combine(Dir, "appl", "Norme", "new.dat")).Trim())
    End Sub

    <Fact>
    Public Sub SaveWritesASceneFileInPlaceAndANewSceneUnderThePickedName()
        Doc.Name = WriteFile("Pump.ics")
        ' One pick serves both saves. The first scene's name is an existing file, so it is saved
        ' in place; "Scene2" is not a path, so the second save uses the picked name.
        IPROUserInput.ChosenFiles = {"/w/New.ics"}
        Press("IPROSave")
        Doc.Name = "Scene2"
        Press("IPROSave")
        Assert.Equal({IO.Path.Combine(Dir, "Pump.ics"), "/w/New.ics"}, App.FilesWritten)
    End Sub

    <Fact>
    Public Sub ExternalLinkManagerRelinksTheTickedElement()
        Doc.Root.AddChildFromExternalFile("/w/Old.ics", True)
        IPROUserInput.ChosenFiles = {"/w/New.ics"}
        Using Answer("External links", Tick("Old ["))
            Press("IPROExtLinkMgr")
        End Using
        Assert.Equal("/w/New.ics", Doc.Root.Children.Single().ExternalLink)
    End Sub

    <Fact>
    Public Sub SaveLinksIsOnWithLinksAndSavesTheSceneAndItsFilesIntoOneFolder()
        Assert.False(Cmd("IPROSaveExtLinks").Refresh())
        Doc.Root.AddChildFromExternalFile("/w/Shaft.ics", True)
        Assert.True(Cmd("IPROSaveExtLinks").Refresh())
        IPROUserInput.ChosenFiles = {"/pkg/Pump.ics"}
        Press("IPROSaveExtLinks")
        ' The linked file is copied into the picked folder before the scene is saved, and the link
        ' now points at the copy.
        Assert.Equal({"/pkg\Shaft.ics", "/pkg/Pump.ics"}, App.FilesWritten)
        Assert.Equal("/pkg\Shaft.ics", Doc.Root.Children.Single().ExternalLink)
    End Sub

    <Fact>
    Public Sub NumberingIsOnlyOnWithAPartSelected()
        Assert.False(Cmd("TalreNia").Refresh())
        Doc.AddElementToSelection(Doc.AddPart("P"), True)
        ' The command is only on once a part is selected.
        Assert.True(Cmd("TalreNia").Refresh())
    End Sub

End Class
