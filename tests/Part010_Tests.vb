Imports Xunit
Imports IronCADStandIn
Imports System.Reflection

''' <summary>010 NorveNix: PROActive parts driven by the size table kept in their attributes.</summary>
Public Class Part010_Tests

    ''' <summary>
    ''' Reaches private instance fields and methods; Ctl adds Public so that it also finds public
    ''' properties.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>A part P (the dropped part, or one in a new scene) with parameters W (the key) and H and a table
    ''' W|H|PartNumber|Description of two rows.</summary>
    Private Class Scene
        ''' <summary>
        ''' Doc and App are taken from P, so a part dropped in another host is driven through that
        ''' host and not a new one.
        ''' </summary>
        Public ReadOnly App As StandInApp, Doc As SceneDoc, P As Element
        Public Sub New(keyW As Double, Optional dropped As Element = Nothing)
            ' With no dropped part, the Scene makes a part named "P" in a new host.
            P = If(dropped, New StandInApp().NewScene().AddPart("P"))
            Doc = P.Doc : App = Doc.App
            P.Type = 3 : P.Components(73).Add()
            ' W carries the note "Key", so it is the value looked up against the table's first
            ' column.
            P.Parameters.Add(New Parameter("W", interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_LENGTH, keyW) With {.Notes = "Key"})
            P.Parameters.Add(New Parameter("H", interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_LENGTH, 0))
            Dim root = P.AttributeMgr.CreateAttributeSet("IPROActivePart")
            root.Add("IColumns", Nothing, True)
            ' Each ColData entry is name;\name\;kind and entries are separated by |. W and H drive
            ' parameters, PN the part number and Descr the description.
            root.ByName("IColumns").AttributeSet.Add("ColData", "W;\W\;Parameter|H;\H\;Parameter|PN;\PN\;PartNumber|Descr;\Descr\;Description|", False)
            root.ByName("IColumns").AttributeSet.Add("ColPosition", "0|1|2|3|", False)
            root.Add("IRows", Nothing, True)
            ' A row's fields follow ColPosition order with a trailing |. W = 20 selects Row1,
            ' which gives H 2, PN20 and Large.
            root.ByName("IRows").AttributeSet.Add("Row0", "10|1|PN10|Small|", False)
            root.ByName("IRows").AttributeSet.Add("Row1", "20|2|PN20|Large|", False)
        End Sub
        Public Function H() As Double
            ' Single throws if the part has no H parameter or has more than one.
            Return P.Parameters.Single(Function(x) x.Name = "H").Value
        End Function
    End Class

    Public Sub New()
        ' Saved before every test, so a drop applies its row without a dialog and names the part
        ' from the part number.
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "2")
        SaveSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", "0")
    End Sub

    Private Shared Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, Flags).SetValue(o, value)
    End Sub

    <Theory>
    <InlineData(False, 596.0, 96.0, -38.0, 604.0, 104.0, 0.0)>
    <InlineData(True, -274.0, 180.0, 56.0, -266.0, 218.0, 64.0)>
    Public Sub DropTakesTheRowItsKeySelects(inAssembly As Boolean, ParamArray extents As Double())
        ' The start's "Add block" as a plate at (600,100,40) (or ShaftTargets' block in its turned, moved assembly) whose
        ' origin lies 40 above its top face; P, a washer with a 38 deep drill, dropped on that face (the catalogue's drop
        ' adds it beside the plate, at the drop point)
        Dim app As New StandInApp()
        ' NewScene makes the scene active, which is the scene AddBlock receives through
        ' app.ActiveScene.
        app.NewScene()
        Dim plate = If(inAssembly, ShaftTargets.Block(app, 2), HostDrops.AddBlock(app.ActiveScene, "Plate", 100, 60, 20))
        ' The plate body runs from Z -60 to -40 in the plate's frame, 20 thick.
        plate.Children(0).Box = {-50, -30, -60, 50, 30, -40}
        ' Only the free-standing plate is moved; ShaftTargets already places the block in the
        ' assembly case.
        If Not inAssembly Then plate.Shift(600, 100, 40)
        Dim s As New Scene(20, HostDrops.DroppedShape(app, "NorveNix.IPROActivePart", HostDrops.BlockTopFace(plate)))
        ' The drill, 8 wide and running from 0 down to -38, is added as a child of P.
        s.Doc.AddShape(s.P, 6, "DRILL1").Box = {-4, -4, -38, 4, 4, 0}
        Dim part As New NorveNix.IPROActivePart()
        ' Behind DropHook's licence check: the fields it sets, then its timer tick.
        SetField(part, "m_objShape", s.P)
        SetField(part, "m_cIZBaseApp", s.App)
        Dim t As New Windows.Forms.Timer()
        ' The sender is a new timer that is never started; the tick does the table lookup for W =
        ' 20.
        part.GetType().GetMethod("OnTimedEvent", Flags).Invoke(part, {t, EventArgs.Empty})
        Assert.Equal(2.0, s.H())
        Assert.Equal("PN20", s.P.BOMPartNumber)
        Assert.Equal("Large", s.P.BOMDescription)
        Assert.Equal("PN20", s.P.Name)
        Assert.True(s.P.Extensions.ContainsKey("IPROActivePart.EDOMoveCopy"))
        Dim hole = plate.Children.Single(Function(c) c.Name = "Hole")                 ' the plate is drilled where the drill is
        ' The hole's translation is (0,0,-40), the plate's top face in its own frame.
        Assert.Equal({0.0, 0.0, -40.0}, hole.Transform.M.Skip(12).Take(3).Select(Function(v) Math.Round(v, 6)))
        ' In the first case the plate origin is at Z 40 and its top face at world Z 0. The 8-wide
        ' drill then spans 596 to 604, 96 to 104 and -38 to 0.
        Assert.Equal(extents, hole.Extents().Select(Function(v) Math.Round(v, 6)))
    End Sub

    <Fact>
    Public Sub DropAsksForTheRowWhenTheSettingSaysSo()
        ' With 0 the tick opens dlgSelectData instead of applying the row.
        SaveSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0")
        Dim s As New Scene(20)
        Dim part As New NorveNix.IPROActivePart()
        SetField(part, "m_objShape", s.P)
        SetField(part, "m_cIZBaseApp", s.App)
        part.GetType().GetMethod("OnTimedEvent", Flags).Invoke(part, {New Windows.Forms.Timer(), EventArgs.Empty})
        Dim dlg = Windows.Forms.Application.OpenForms.OfType(Of NorveNix.dlgSelectData).Single()   ' shown, its TriBall started
        Assert.True(dlg.Visible)
        ' Index 1 picks the row that gives H 1 and PN10.
        Ctl(dlg, "ComboCode").SelectedIndex = 1
        CType(Ctl(dlg, "btnOK"), Windows.Forms.Button).PerformClick()
        Assert.Equal({"1", "PN10"}, {CStr(s.H()), s.P.BOMPartNumber})
    End Sub

    <Fact>
    Public Sub ReapplyByKeyLeavesThePartWhenNoRowMatches()
        Dim s As New Scene(15)
        ' W = 15 matches neither row, so H stays 0 and the name stays "P". Once W is set to 10,
        ' Row0 applies.
        Call New NorveNix.IPROActivePart().UpdateParamsUsingKey(s.P)
        Assert.Equal(0.0, s.H())
        Assert.Equal("P", s.P.Name)
        s.P.Parameters(0).Value = 10
        Call New NorveNix.IPROActivePart().UpdateParamsUsingKey(s.P)
        Assert.Equal(1.0, s.H())
        Assert.Equal("PN10", s.P.Name)
    End Sub

    <Fact>
    Public Sub DropWithoutLicenceLeavesThePartAsItIs()
        Dim s As New Scene(20)
        Using c As New ModalCloser()
            ' A hook with no hit element. The timer-driven work would run later, so DoEvents lets
            ' queued messages through before the test checks that nothing changed.
            Call New NorveNix.IPROActivePart().DropHook(s.P, New DragDropHook(s.App, Nothing, 0))
        End Using
        Windows.Forms.Application.DoEvents()
        Assert.Equal(0.0, s.H())
        Assert.Equal("P", s.P.Name)
    End Sub

    <Fact>
    Public Sub ExcelLinkRefreshWritesTheCellIntoThePart()
        Dim s As New Scene(20)
        ' A unique folder per run, so workbooks from earlier runs are never read.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "p010_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim wb As New Infragistics.Documents.Excel.Workbook()
        wb.Worksheets.Add("Sizes").GetCell("B2").Value = 10
        wb.Save(IO.Path.Combine(dir, "sizes.xls"))
        Dim links = s.P.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")
        ' A link reads parameter|kind|folder|file|sheet|cell.
        links.Add("Field1", "W|Parameter|" & dir & "|sizes.xls|Sizes|B2", False)
        Dim msg As String = ""
        ' Returns 0 with an empty message on success; AreThereExcelFilesDefined is then expected
        ' to be true because a link names a file.
        Dim row = New NorveNix.IPROActivePart().UpdateParametersDrivedByExcel(s.P, msg)
        Assert.Equal("", msg)
        Assert.Equal(0, row)
        Assert.Equal(0.01, s.P.Parameters(0).Value, 6)   ' 10 page units (mm) in metres
        Assert.Equal(0.001, s.H(), 9)                     ' and the row it now selects (1 mm in metres)
        Assert.True(NorveNix.IPROActivePart.AreThereExcelFilesDefined(s.P))
    End Sub

    <Fact>
    Public Sub ExcelLinkSetInTheDialogIsRefreshedIntoThePart()
        Dim s As New Scene(20)
        ' CreateDirectory returns the DirectoryInfo whose FullName becomes the link folder.
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p010_" & Guid.NewGuid().ToString("N"))).FullName
        Dim wb As New Infragistics.Documents.Excel.Workbook()
        wb.Worksheets.Add("Sizes").GetCell("A1").Value = "PN-X"
        wb.Worksheets("Sizes").GetCell("B2").Value = 5
        wb.Save(IO.Path.Combine(dir, "sizes.xls"))
        ' OnDragDropSetExcelDrivedParameters' work behind its licence check; row 0 is the part number, then the parameters
        Dim dlg As New NorveNix.dlgSetExcelParams With {.IZElement = s.P}
        dlg.Show()
        Dim rows = CType(Ctl(dlg, "GridExcelFields"), Windows.Forms.DataGridView).Rows
        ' Row 0 holds the part number, so the table's parameters start at row 2, with W there and
        ' H in row 3.
        Assert.Equal({"W", "H"}, {rows(2).Cells(0).Value, rows(3).Cells(0).Value})
        Dim link = Sub(row As Integer, cell As String)
                       Dim c = rows(row).Cells
                       ' Columns 1 to 4 take the folder, file, sheet and cell, the same order as
                       ' in a stored link.
                       c(1).Value = dir : c(2).Value = "sizes.xls" : c(3).Value = "Sizes" : c(4).Value = cell
                   End Sub
        link(0, "A1") : link(3, "B2")                               ' the part number and H
        CType(Ctl(dlg, "btnOk"), Windows.Forms.Button).PerformClick()
        ' The workbook is saved again so that the refresh reads 7 rather than the 5 present when
        ' OK was pressed.
        wb.Worksheets("Sizes").GetCell("B2").Value = 7           ' the cell changes in the workbook
        wb.Save(IO.Path.Combine(dir, "sizes.xls"))
        Dim msg As String = ""
        Call New NorveNix.IPROActivePart().UpdateParametersDrivedByExcel(s.P, msg)
        Assert.Equal("", msg)
        Assert.Equal(0.007, s.H(), 9)                              ' H takes the cell's new value (7 mm)
        Assert.Equal("PN-X", s.P.BOMPartNumber)
    End Sub

    <Fact>
    Public Sub ExcelFilesAreListedPastALinkThatDoesNotRead()
        Dim s As New Scene(20)
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p010_" & Guid.NewGuid().ToString("N"))).FullName
        ' The file is empty; listing names the files and does not read their contents.
        IO.File.WriteAllText(IO.Path.Combine(dir, "sizes.xls"), "")
        Dim links = s.P.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")
        links.Add("Field1", "W|Parameter", False)                                  ' a link of too few parts
        links.Add("Field2", "H|Parameter|" & dir & "|sizes.xls|Sizes|B2", False)
        ' Field1's link has too few parts and is skipped; Field2's folder and file are joined with
        ' a backslash.
        Assert.Equal({dir & "\sizes.xls"}, NorveNix.IPROActivePart.GetDefinedExcelFiles(s.P))
    End Sub

    <Fact>
    Public Sub ExcelLinkToAMissingFileIsReported()
        Dim s As New Scene(20)
        s.P.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields").Add("Field1", "W|Parameter|/nowhere|none.xls|Sizes|B2", False)
        Dim msg As String = ""
        ' -1 marks the failure; the message names the missing file and W stays at 20.
        Assert.Equal(-1, New NorveNix.IPROActivePart().UpdateParametersDrivedByExcel(s.P, msg))
        Assert.Contains("File not found", msg)
        Assert.Equal(20.0, s.P.Parameters(0).Value)
    End Sub

    Private Shared Function Ctl(o As Object, name As String) As Object
        Return o.GetType().GetProperty(name, Flags Or BindingFlags.Public).GetValue(o)
    End Function

    Private Shared Function Rows(dlg As NorveNix.dlgSetData) As List(Of String)
        Dim ds = CType(Ctl(dlg, "ultraGridData").DataSource, Infragistics.Win.UltraWinDataSource.UltraDataSource)
        ' Columns are found by the \W\ and \PN\ keys from ColData, and each row is returned as
        ' "W/PN".
        Dim w = ds.Band.Columns.IndexOf("\W\"), pn = ds.Band.Columns.IndexOf("\PN\")
        Return Enumerable.Range(0, ds.Rows.Count).Select(Function(i) CStr(ds.Rows(i).GetCellValue(w)) & "/" & CStr(ds.Rows(i).GetCellValue(pn))).ToList()
    End Function

    <Fact>
    Public Sub ReopenedSizingDialogAppliesTheChosenRowAndMaterial()
        Dim s As New Scene(20)
        MaterialFolder()
        ' DblClick's work behind its licence check
        Dim dlg As New NorveNix.dlgSelectData With {.Shape = s.P, .OnEdit = True}
        RowTwoInAluminiumOk(dlg)
        ' The assertion expects 2700 from the file's 2,7.
        Assert.Equal({"1", "PN10", "Small", "Aluminium", "2700"}, {CStr(s.H()), s.P.BOMPartNumber, s.P.BOMDescription, s.P.MaterialName, CStr(s.P.MassDensity)})
        Assert.Same(s.P, s.Doc.Root.Children.Single())
    End Sub

    ''' <summary>Shows the sizing dialog, picks its second row and aluminium, and presses OK.</summary>
    Private Shared Sub RowTwoInAluminiumOk(dlg As NorveNix.dlgSelectData)
        dlg.Show()
        Ctl(dlg, "ComboCode").SelectedIndex = 1
        Ctl(dlg, "txtMaterial").ButtonsRight(0).DropDown()
        ' The first node's second child is Aluminium, the second line of Metals.dat.
        CType(Ctl(dlg, "TreeMaterial"), Infragistics.Win.UltraWinTree.UltraTree).Nodes(0).Nodes(1).Selected = True
        CType(Ctl(dlg, "btnOK"), Windows.Forms.Button).PerformClick()
    End Sub

    ''' <summary>A material folder of steel (7,85) and aluminium (2,7) g/cm3.</summary>
    Private Shared Sub MaterialFolder()
        Dim mat = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p010_" & Guid.NewGuid().ToString("N"))).FullName
        ' Each line reads name|density|bitmap, with a comma as the decimal sign.
        IO.File.WriteAllText(IO.Path.Combine(mat, "Metals.dat"), "Steel|7,85|steel.bmp" & vbLf & "Aluminium|2,7|alu.bmp" & vbLf)
        ' The doubled backslashes match the key spelling used in Part005_Tests.
        Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            k.SetValue("MaterialDir", mat) : k.Flush()
        End Using
    End Sub

    ''' <summary>A table-driven assembly A whose first child is a sub-assembly holding C, a sized part at the sizes of the row PN20.</summary>
    Private Shared Function AssemblyWithSubAssembly(ByRef c As Element) As Scene
        Dim doc = New StandInApp().NewScene()
        ' A is the assembly sized by the table, S is a sub-assembly inside A, and C is a part in S
        ' with its own table.
        Dim a As New Scene(20, doc.AddAssembly("A"))
        c = New Scene(20, doc.AddPart("C", doc.AddAssembly("S", a.P))).P
        ' H = 2 puts C at Row1 (PN20) before A is resized.
        c.Parameters(1).Value = 2                                                   ' H: the row PN20
        Return a
    End Function

    <Fact>
    Public Sub AssemblySizedInTheDialogGivesItsMaterialAndRowsToTheSubAssemblyParts()
        MaterialFolder()
        Dim c As Element = Nothing, s = AssemblyWithSubAssembly(c)
        Dim dlg As New NorveNix.dlgSelectData With {.Shape = s.P, .OnEdit = True}
        RowTwoInAluminiumOk(dlg)
        ' A takes PN10, while C keeps PN20 but takes A's material density of 2700.
        Assert.Equal({"PN10", "2700", "PN20"}, {s.P.BOMPartNumber, CStr(c.MassDensity), c.BOMPartNumber})
    End Sub

    <Fact>
    Public Sub TableEditorGivesAnAssemblysMaterialToItsParts()
        MaterialFolder()
        Dim c As Element = Nothing, s = AssemblyWithSubAssembly(c)
        Dim dlg As New NorveNix.dlgSetData With {.Shape = s.P}
        dlg.Show()
        Ctl(dlg, "txtMaterial").ButtonsRight(0).DropDown()
        CType(Ctl(dlg, "TreeMaterial"), Infragistics.Win.UltraWinTree.UltraTree).Nodes(0).Nodes(1).Selected = True
        ' The density reaches C as soon as the tree node is selected, without OK; the dialog is
        ' then closed unsaved.
        Assert.Equal(2700.0, c.MassDensity)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub TableEditSavedAndReopenedShowsTheSameRows()
        Dim s As New Scene(20)
        Dim dlg As New NorveNix.dlgSetData With {.Shape = s.P}
        dlg.Show()
        Assert.Equal({"10/PN10", "20/PN20"}, Rows(dlg))
        Dim ds = CType(Ctl(dlg, "ultraGridData").DataSource, Infragistics.Win.UltraWinDataSource.UltraDataSource)
        Dim r = ds.Rows.Add()
        ' Cells are set by the column keys from ColData; Apply stores the new row so that a new
        ' dialog on P shows three rows.
        r.SetCellValue("\W\", "30") : r.SetCellValue("\PN\", "PN30")
        CType(Ctl(dlg, "btnApply"), Windows.Forms.Button).PerformClick()
        dlg.Close()
        Dim again As New NorveNix.dlgSetData With {.Shape = s.P}
        again.Show()
        Assert.Equal({"10/PN10", "20/PN20", "30/PN30"}, Rows(again))
        again.Close()
    End Sub

    ''' <summary>Also with the one sheet joined and only the joined file kept ("1").</summary>
    <Theory>
    <InlineData("0")>
    <InlineData("1")>
    Public Sub Export2DWritesOneFileARowInTheTickedFormat(joinOnly As String)
        Dim s As New Scene(20)
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "p010_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim icd = IO.Path.Combine(dir, "part.icd")
        ' The drawing file holds one sheet line, A with 420 and 297.
        IO.File.WriteAllText(icd, "Sheet=A;420;297")
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport", "Type5", "True")          ' DXF R2000 ticked
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "OutputDir", dir)
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ToggleJoin", joinOnly)
        ' joinOnly drives both ToggleJoin and ExportOnlyJoined, and both theory cases expect the
        ' same per-row files.
        SaveSetting("IronPROXT-IPROExport2D", "DlgExport5", "ExportOnlyJoined", joinOnly)
        Dim data As New NorveNix.dlgSetData With {.Shape = s.P}
        data.Show()
        ' The export takes its rows from the table dialog's grid, which is why that dialog stays
        ' open until the export is done.
        Dim dlg As New NorveNix.dlgExport2D With {.ParamGrid = CType(Ctl(data, "ultraGridData"), Infragistics.Win.UltraWinGrid.UltraGrid), .ParametricShape = s.P, .ParametricIZElement = s.P}
        dlg.Show()
        CType(Ctl(dlg, "txtICDFile"), Windows.Forms.TextBox).Text = icd
        CType(Ctl(dlg, "ListFormat"), Windows.Forms.CheckedListBox).SelectedIndex = 5   ' enables Export
        Using c As New ModalCloser()
            CType(Ctl(dlg, "btnExport"), Windows.Forms.Button).PerformClick()
            ' No modal text may appear during the export.
            Assert.Empty(c.Texts)
        End Using
        data.Close()
        ' One file per table row, named by its part number with (R2000).DXF: PN10 and PN20.
        Assert.Equal({"PN10(R2000).DXF", "PN20(R2000).DXF"}, IO.Directory.GetFiles(dir, "*.DXF").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Contains("LINE", IO.File.ReadAllText(IO.Path.Combine(dir, "PN10(R2000).DXF")))
    End Sub
End Class
