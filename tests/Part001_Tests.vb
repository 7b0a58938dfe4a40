Imports Xunit
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports IronCADStandIn

''' <summary>001 IPROBatchAddIn: the batch add-in runs the command file when the host opens its first document.</summary>
Public Class Part001_Tests

    ''' <summary>
    ''' The command file and the report have fixed names in the system temp folder, so every batch
    ''' run shares them, while each test's own drawings and scenes go into a separate folder from
    ''' NewDir.
    ''' </summary>
    Private Shared ReadOnly Tmp As String = IO.Path.GetTempPath()

    ' Writes the command file, loads the add-in into a stand-in host and opens the start document, as the host does.
    Private Shared Function RunBatch(ByRef report As String, ParamArray lines As String()) As StandInApp
        ' The command file must exist before the start document opens, because that event starts
        ' the run; its first line names the command and the lines after it are that command's
        ' answers, in order.
        IO.File.WriteAllLines(IO.Path.Combine(Tmp, "IPROBatchCommand.dat"), lines)
        Dim app As New StandInApp()
        HostDrops.LoadAddin(app, "IPROBatchAddIn.IPROBatchMgr")
        Try
            ' Raising the document-opened event on a fresh scene starts the batch. The Finally
            ' removes the command file even when the run throws.
            app.RaiseDocumentWithFrameOpened(app.NewScene())
        Finally
            IO.File.Delete(IO.Path.Combine(Tmp, "IPROBatchCommand.dat"))
        End Try
        ' The report is read only after the run has returned; if the run wrote none, ReadAllText
        ' throws and the test fails there.
        report = IO.File.ReadAllText(IO.Path.Combine(Tmp, "IPROBatchReport.dat"))
        Return app
    End Function

    Private Shared Function NewDir() As String
        ' A GUID in "N" form (32 hex digits, no dashes) gives each test a folder of its own, so no
        ' test sees another's files; the folders are left in place.
        Dim d = IO.Path.Combine(Tmp, "p001_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ' A drawing file as the stand-in reads it: its sheets and linked scenes.
    Private Shared Function Drawing(dir As String, name As String, ParamArray lines As String()) As String
        ' Each line is one record: "Sheet=name;width;height" for a sheet, or "Scene=path" for a
        ' linked scene.
        Dim f = IO.Path.Combine(dir, name)
        IO.File.WriteAllLines(f, lines)
        Return f
    End Function

    <Fact>
    Public Sub PrintPrintsEverySheetAndExportsItsPdf()
        Dim dir = NewDir(), report As String = Nothing
        Dim icd = Drawing(dir, "Frame.icd", "Sheet=S1;420;297", "Sheet=S2;297;210")
        Dim app = RunBatch(report, "PRINT", "0", "Printer", "1", "2", "1", "True", "True", "False", icd)
        Assert.Equal(2, app.FilesWritten.Where(Function(f) f.StartsWith("print:")).Count())
        ' Both sides have slashes turned into backslashes, so the check holds whichever separator
        ' the add-in and Path.Combine use.
        Assert.Contains(IO.Path.Combine(dir, "Frame_S2.pdf").Replace("/", "\"), app.FilesWritten.Select(Function(f) f.Replace("/", "\")))
        Assert.Contains("Closing   of " & icd, report)
    End Sub

    <Fact>
    Public Sub Export2DWritesEachSheetAndTheJoinedDxf()
        Dim dir = NewDir(), report As String = Nothing
        Dim icd = Drawing(dir, "Frame.icd", "Sheet=S1;420;297", "Sheet=S2;297;210")
        ' one DXF type: all sheets, joined into one row of two, the sheet files kept
        Dim dxf = {"2", "True", "1", "0", "96", "True", "False", "False", "True", "False", "DXF", "", "False", "1", "2", "True", "0", "False", "", "", "False", "False", ""}
        ' The arguments are EXPORT2D, then "1" for the single DXF type, then that type's 23
        ' positional answers, then the drawing.
        RunBatch(report, {"EXPORT2D", "1"}.Concat(dxf).Concat({icd}).ToArray())
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "Frame_S1_(2).DXF")))
        ' one insert per sheet, side by side with a 100 gap, each block holding its sheet's outline
        Dim ins = WW.Cad.IO.DxfReader.Read(IO.Path.Combine(dir, "Frame(2).DXF")).Entities.OfType(Of DxfInsert)().OrderBy(Function(i) i.InsertionPoint.X).ToList()
        Assert.Equal(2, ins.Count)
        ' The inserts sit side by side with a 100 gap, so the second X is the first sheet's width
        ' plus 100. If S1 (420 wide) comes first, that is 520; if S2 (297) does, it is 397.
        Assert.Equal(If(ins(0).Block.Name.Contains("S1"), 520.0, 397.0), ins(1).InsertionPoint.X)
        ' Four lines per block are the four sides of the sheet's rectangular outline.
        Assert.All(ins, Sub(i) Assert.Equal(4, i.Block.Entities.OfType(Of DxfLine)().Count()))
        Assert.Contains("Sheet: S2 Type: 2", report)
    End Sub

    <Fact>
    Public Sub Export2DOfOneSheetKeepsItWhenOnlyTheJoinedFileIsWanted()
        Dim dir = NewDir(), report As String = Nothing
        Dim icd = Drawing(dir, "Frame.icd", "Sheet=S1;420;297")
        ' These answers differ from the two-sheet test only in the tenth ("True" instead of
        ' "False"), which asks for the joined file alone. Even with a single sheet, Frame(2).DXF
        ' must still be written.
        Dim dxf = {"2", "True", "1", "0", "96", "True", "False", "False", "True", "True", "DXF", "", "False", "1", "2", "True", "0", "False", "", "", "False", "False", ""}
        RunBatch(report, {"EXPORT2D", "1"}.Concat(dxf).Concat({icd}).ToArray())
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "Frame(2).DXF")))
    End Sub

    <Fact>
    Public Sub Export3DNeverOverwritesAndGivesIgesItsOwnExtension()
        Dim dir = NewDir(), report As String = Nothing
        Dim scene = IO.Path.Combine(dir, "Pump.ics")
        ' An empty Pump.igs is created first so the export finds its name taken. The test then
        ' expects a "Pump_1" file rather than an overwrite, and the report to name the .igs
        ' extension.
        IO.File.WriteAllText(IO.Path.Combine(dir, "Pump.igs"), "")
        Dim h As New List(Of String) From {"EXPORT3D"}
        ' The answers are positional per format, in the order the trailing comments give. Only
        ' IGES is switched on, with dir as its output folder, and the scene path is the last line.
        h.AddRange({"False", "", "False", "0", "False", "", "False", "0", "False", "", "False", "0", "False", "0"}) ' ACIS, Parasolid, STEP
        h.AddRange({"True", dir, "False", "0", "False", "True", "False", "False"})                                ' IGES
        h.AddRange(Enumerable.Repeat("False", 18)) : h.AddRange({"0", "0", "0", "0"})                            ' VRML
        h.AddRange(Enumerable.Repeat("False", 7)) : h.AddRange(Enumerable.Repeat("False", 11)) : h.Add("0")      ' STL, OBJ
        h.AddRange(Enumerable.Repeat("False", 6)) : h.Add(scene)                                                  ' 3D PDF, CATIA
        Dim app = RunBatch(report, h.ToArray())
        Assert.Contains(IO.Path.Combine(dir, "Pump_1").Replace("/", "\"), app.FilesWritten.Select(Function(f) f.Replace("/", "\")))
        Assert.Contains(scene & " exported as .igs", report)
    End Sub

    <Fact>
    Public Sub Import3DSavesOneSceneForEachFile()
        Dim dir = NewDir(), report As String = Nothing
        ' Each listed file is expected to be saved as a scene with the same base name in dir,
        ' whatever its STEP extension.
        Dim app = RunBatch(report, "IMPORT3D", "False", dir, "False", IO.Path.Combine(dir, "A.step"), IO.Path.Combine(dir, "B.stp"))
        Dim written = app.FilesWritten.Select(Function(f) f.Replace("/", "\")).ToList()
        Assert.Contains((dir & "\A.ics").Replace("/", "\"), written)
        Assert.Contains((dir & "\B.ics").Replace("/", "\"), written)
    End Sub

    <Fact>
    Public Sub ChangeSourceRelinksTheSceneToTheNewFolderAndSaves()
        Dim dir = NewDir(), report As String = Nothing
        ' The drawing links Frame.ics in an "old" subfolder. CHANGE_SOURCE should relink it to the
        ' same file name in the given folder and save the drawing.
        Dim icd = Drawing(dir, "Frame.icd", "Sheet=S1;420;297", "Scene=" & IO.Path.Combine(dir, "old", "Frame.ics"))
        Dim app = RunBatch(report, "CHANGE_SOURCE", IO.Path.Combine(dir, "new"), icd)
        Assert.Contains("replaced by " & IO.Path.Combine(dir, "new") & "\Frame.ics", report)
        Assert.Contains(icd, app.FilesWritten)
    End Sub

    <Fact>
    Public Sub UpdateSourceReplacesTheLinkedScene()
        Dim dir = NewDir(), report As String = Nothing
        Dim icd = Drawing(dir, "Frame.icd", "Sheet=S1;420;297", "Scene=" & IO.Path.Combine(dir, "A.ics"))
        ' UPDATE_SOURCE takes a single line "drawing;old scene;new scene".
        Dim app = RunBatch(report, "UPDATE_SOURCE", icd & ";" & IO.Path.Combine(dir, "A.ics") & ";" & IO.Path.Combine(dir, "B.ics"))
        Assert.Contains(" Replaced with " & IO.Path.Combine(dir, "B.ics"), report)
        Assert.Contains(icd, app.FilesWritten)
    End Sub

End Class
