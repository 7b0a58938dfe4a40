Imports Xunit
Imports IronCADStandIn
Imports Microsoft.Win32

''' <summary>003 IPROGetCoordinates: drops on shapes list their points in the coordinates dialog, which shows an
''' arrow, deletes rows, hides the column groups and exports the points to Excel and DXF.</summary>
Public Class Part003_Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own host, scene and command object, because xUnit creates the class anew
    ''' for every test.
    ''' </summary>
    Private ReadOnly App As New StandInApp()
    Private ReadOnly Doc As SceneDoc = App.NewScene()
    Private ReadOnly Cmd As New IPROGetCoordinates.IPROGetCoordinates()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a copy first, because closing a form changes OpenForms during the loop.
        ' Closing every dialog lets the next test's Pick find exactly one.
        For Each f In Application.OpenForms.OfType(Of IPROGetCoordinates.dlgCoords)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>The drop behind its licence check; returns the shared coordinates dialog.</summary>
    Private Function Pick(hook As DragDropHook) As IPROGetCoordinates.dlgCoords
        ' AddPickedPoint is private and is reached by reflection, which passes over the public
        ' drop handler that DropIsRefusedWithoutLicence exercises.
        GetType(IPROGetCoordinates.IPROGetCoordinates).GetMethod("AddPickedPoint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Cmd, {hook, App})
        ' Single holds because later drops add rows to the dialog that is already open rather than
        ' opening another.
        Return Application.OpenForms.OfType(Of IPROGetCoordinates.dlgCoords)().Single()
    End Function

    ''' <summary>A control of the dialog (the designer's Friend members) by name.</summary>
    Private Shared Function Ctl(dlg As Form, name As String) As Object
        ' Designer controls declared Friend WithEvents are exposed as non-public instance
        ' properties, so GetProperty finds them. A name that is not such a property makes
        ' GetProperty return Nothing, and GetValue then fails.
        Return dlg.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
    End Function

    Private Shared Function Grid(dlg As Form) As Infragistics.Win.UltraWinGrid.UltraGrid
        Return Ctl(dlg, "GridCoords")
    End Function

    Private Shared Function Row(dlg As Form, i As Integer) As Object()
        ' The columns are read in a fixed order: global X, Y, Z, then local X, Y, Z, then the
        ' element's path.
        Return {"GX", "GY", "GZ", "LX", "LY", "LZ", "ELM"}.Select(Function(c) Grid(dlg).Rows(i).Cells(c).Value).ToArray()
    End Function

    ''' <summary>Answers the next save dialog with file, as a user types the name and presses Save.</summary>
    Private Shared Sub SaveAs(file As String, click As Action)
        ' The timer ticks on the UI thread. Because click opens a modal save dialog that pumps
        ' messages, Tick still runs while click is blocked.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If f Is Nothing Then Return
                               ' Stopping at the first modal form found makes the timer answer
                               ' exactly one dialog.
                               t.Stop()
                               ' The FileDialog is found as the one private field of the modal
                               ' form whose value is a FileDialog.
                               Dim dlg = f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                   Select(Function(x) x.GetValue(f)).OfType(Of FileDialog)().Single()
                               Dim field = Function(n As String) GetType(FileDialog).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
                               ' Typing into the dialog's private file-name box and clicking its
                               ' save button runs the same path as a user saving, including the
                               ' file name the export code receives.
                               CType(field("fileNameComboBox"), ComboBox).Text = file
                               CType(field("openSaveButton"), Button).PerformClick()
                           End Sub
        t.Start()
        click()
        ' The timer is disposed once click returns, so a dialog that never appeared leaves no
        ' timer running.
        t.Dispose()
    End Sub

    ''' <summary>TemplateDir under both spellings of the key (Mono keeps one copy per spelling; the code reads the doubled one).</summary>
    Private Sub SetTemplateDir(dir As String)
        For Each path In {"Software\Prirevo\IronPROXT", "Software\\Prirevo\\IronPROXT\\"}
            Using k = Registry.CurrentUser.CreateSubKey(path)
                k.SetValue("TemplateDir", dir) : k.Flush()
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TwoDropsOnFacesListTwoRowsAndBothExportsReadBack()
        ' The block is 100 by 50 by 20 at the origin, so its top-face centre is (50, 25, 20) both
        ' globally and locally.
        Dim blk = HostDrops.AddBlock(Doc, "Block", 100, 50, 20)
        Dim dlg = Pick(HostDrops.BlockTopFace(blk))
        Dim cyl = HostDrops.AddCylinder(Doc, "Cyl", 10, 30)
        ' The cylinder is 30 high and shifted by (200, -120, 60). Its top centre is therefore
        ' (200, -120, 60 + 30 = 90) in the scene and (0, 0, 30) in its own frame.
        cyl.Shift(200, -120, 60)
        Pick(HostDrops.BlockTopFace(cyl))   ' its top face; local: in the cylinder's frame
        Assert.Equal(2, Grid(dlg).Rows.Count)
        Assert.Equal(New Object() {50.0, 25.0, 20.0, 50.0, 25.0, 20.0, "Scene1\Block"}, Row(dlg, 0))
        Assert.Equal(New Object() {200.0, -120.0, 90.0, 0.0, 0.0, 30.0, "Scene1\Cyl"}, Row(dlg, 1))

        Dim xls = IO.Path.Combine(IO.Path.GetTempPath(), "p003_" & Guid.NewGuid().ToString("N") & ".xls")
        SaveAs(xls, Sub() Ctl(dlg, "tsExportTOExcel").PerformClick())
        Using fs = IO.File.OpenRead(xls)
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(fs).GetSheetAt(0)
            ' Every cell of every row is flattened to text, so the checks find values wherever the
            ' export placed them.
            Dim cells = Enumerable.Range(0, sheet.LastRowNum + 1).SelectMany(Function(r) sheet.GetRow(r).Cells.Select(Function(c) c.ToString())).ToList()
            Assert.Contains("200", cells)
            Assert.Contains("Scene1\Cyl", cells)
        End Using

        ' TemplateDir points at the data/Templates folder beside the test assembly's folder. DXF
        ' export needs a template there, as DxfExportWritesNothingWithoutTemplate shows.
        SetTemplateDir(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Part003_Tests).Assembly.Location), "..", "data", "Templates"))
        Dim dxf = IO.Path.ChangeExtension(xls, ".dxf")
        SaveAs(dxf, Sub() Ctl(dlg, "tsExportTODXF").PerformClick())
        Dim pts = WW.Cad.IO.DxfReader.Read(dxf).Entities.OfType(Of WW.Cad.Model.Entities.DxfPoint)().ToList()
        ' The DXF points carry the global coordinates of both rows, in row order.
        Assert.Equal({New WW.Math.Point3D(50, 25, 20), New WW.Math.Point3D(200, -120, 90)}, pts.Select(Function(p) p.Position))
        Assert.Equal("INTERSECTION", pts(0).Layer.Name)
    End Sub

    ''' <summary>The top face's centre (left button) or the part's centre of gravity (right) of a turned block or one in
    ''' a moved, turned assembly: global in the scene, where the arrow goes; local in the block's own frame.</summary>
    <Theory>
    <InlineData(1, True, 240.0, -90.0, 110.0, 50.0, 30.0, 10.0)>
    <InlineData(2, False, -220.0, 120.0, 90.0, 50.0, 30.0, 20.0)>
    <InlineData(2, True, -220.0, 130.0, 90.0, 50.0, 30.0, 10.0)>
    Public Sub PickListsThePointInTheSceneAndInThePart(where As Integer, right As Boolean, gx As Double, gy As Double, gz As Double, lx As Double, ly As Double, lz As Double)
        ' The where argument picks a target block through ShaftTargets. The right button lists the
        ' part's centre of gravity instead of the top-face centre.
        Dim hook = HostDrops.BlockTopFace(ShaftTargets.Block(App, where))
        hook.RightButtonDown = right
        ' The arrow is switched on before the drop, so the pick itself places it.
        Cmd.DisplayArrow = True
        Dim dlg = Pick(hook)
        ' Rows two and three pick the same block. The local z goes from 20 at the top face to 10
        ' at the centre of gravity, while the global y goes from 120 to 130. So the block's local
        ' +z points along the scene's -y.
        Assert.Equal(New Object() {gx, gy, gz, lx, ly, lz}, Row(dlg, 0).Take(6).ToArray())
        ' The arrow is found by its name, and its position is read from the variables the test
        ' treats as x, y and z.
        Dim pos = Doc.Root.Children.Single(Function(c) c.Name = "TMPShapeArrow").Components(4).Item(1)
        Assert.Equal({gx, gy, gz}, {pos.Variable(1).Value, pos.Variable(2).Value, pos.Variable(3).Value})
    End Sub

    <Fact>
    Public Sub SphereFaceListsItsCentre()
        Dim sph = HostDrops.AddSphere(Doc, "Ball", 25)
        ' The sphere has radius 25 and is shifted by (100, -50, 40). Although it is picked on its
        ' top, the listed point is its centre: (100, -50, 40) globally and (0, 0, 0) locally.
        sph.Shift(100, -50, 40)
        Dim dlg = Pick(HostDrops.SphereFace(sph))   ' picked on its top
        Assert.Equal(New Object() {100.0, -50.0, 40.0, 0.0, 0.0, 0.0}, Row(dlg, 0).Take(6).ToArray())
    End Sub

    <Fact>
    Public Sub ArrowShowsMovesWithTheActiveRowHidesAndGoesOnClose()
        Dim blk = HostDrops.AddBlock(Doc, "Block", 100, 50, 20)
        Dim dlg = Pick(HostDrops.BlockTopFace(blk))
        ' The empty-space drop becomes row 1 and the active row, so switching the arrow on places
        ' it at (5, 6, 7).
        Pick(HostDrops.EmptySpace(App, 5, 6, 7))
        Ctl(dlg, "tsDisplayArrow").PerformClick()
        Dim arrow = Doc.Root.Children.Single(Function(c) c.Name = "TMPShapeArrow")
        Dim pos = arrow.Components(4).Item(1)
        Assert.Equal({5.0, 6.0, 7.0}, {pos.Variable(1).Value, pos.Variable(2).Value, pos.Variable(3).Value})
        Grid(dlg).Rows(0).Activated = True
        ' DoEvents lets the grid's row-activation handling run before the position is read.
        Application.DoEvents()
        Assert.Equal({50.0, 25.0, 20.0}, {pos.Variable(1).Value, pos.Variable(2).Value, pos.Variable(3).Value})
        Ctl(dlg, "tsDisplayArrow").PerformClick()
        ' A second click only suppresses the arrow. Closing the dialog then removes it from the
        ' scene.
        Assert.True(arrow.Suppressed)
        dlg.Width = 480
        dlg.Close()
        Assert.DoesNotContain(arrow, Doc.Root.Children)
        ' The width set before closing is saved through the VB settings store, under the section
        ' and key read here.
        Assert.Equal("480", GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Width"))
    End Sub

    <Fact>
    Public Sub DeleteRowsAndHideGroups()
        Dim dlg = Pick(HostDrops.EmptySpace(App, 1, 2, 3))
        Pick(HostDrops.EmptySpace(App, 4, 5, 6))
        Ctl(dlg, "tsBtnShowGlobal").PerformClick()
        ' Hiding the global group leaves the local one visible.
        Assert.True(Grid(dlg).DisplayLayout.Bands(0).Groups("Global").Hidden)
        Assert.False(Grid(dlg).DisplayLayout.Bands(0).Groups("Local").Hidden)
        ' The third pick is made while the global group is hidden.
        Pick(HostDrops.EmptySpace(App, 7, 8, 9))
        Grid(dlg).Selected.Rows.Clear()
        Grid(dlg).Selected.Rows.Add(Grid(dlg).Rows(0))
        Grid(dlg).Selected.Rows.Add(Grid(dlg).Rows(1))
        Ctl(dlg, "tsBtnDeleteRows").PerformClick()
        Assert.Equal(1, Grid(dlg).Rows.Count)
        ' Deleting the selected rows 0 and 1 leaves only the third pick, (7, 8, 9). Its global
        ' cells still hold values even though their group is hidden.
        Assert.Equal(New Object() {7.0, 8.0, 9.0}, Row(dlg, 0).Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub DxfExportWritesNothingWithoutTemplate()
        Dim dlg = Pick(HostDrops.EmptySpace(App, 1, 2, 3))
        ' TemplateDir now points at the temp folder, where the template is expected to be absent,
        ' so the export is expected to write no file.
        SetTemplateDir(IO.Path.GetTempPath())
        Dim dxf = IO.Path.Combine(IO.Path.GetTempPath(), "p003_" & Guid.NewGuid().ToString("N") & ".dxf")
        SaveAs(dxf, Sub() Ctl(dlg, "tsExportTODXF").PerformClick())
        Assert.False(IO.File.Exists(dxf))
    End Sub

    <Fact>
    Public Sub DropIsRefusedWithoutLicence()
        Using New ModalCloser()
            ' The public handler is the entry that runs the licence check, unlike Pick. No
            ' coordinates dialog may open from it.
            Cmd.OnDragDropGetCoordinates(HostDrops.EmptySpace(App, 1, 2, 3))
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of IPROGetCoordinates.dlgCoords)())
    End Sub
End Class
