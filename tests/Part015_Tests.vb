Imports Xunit
Imports IronCADStandIn
Imports IPROCaptureImage
Imports System.Reflection

''' <summary>015 IPROCaptureImage: the image manager exports the view, adjusts, crops, copies and saves the picture.</summary>
Public Class Part015_Tests

    ''' <summary>
    ''' These flags reach both private fields and the protected On handlers of controls.
    ''' </summary>
    Private Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>StartApplication's work behind its licence check: the fields it sets and the dialog it shows.</summary>
    Private Shared Function Open(app As StandInApp) As dlgImageMgr
        ' The capture object draws into the dialog's own PicBox. Both objects are linked before
        ' Show, the same way StartApplication links them.
        Dim cap As New IPROCaptureScene()
        Dim dlg As New dlgImageMgr With {.ICApplication = app, .ImageManager = cap}
        GetType(IPROCaptureScene).GetField("m_cIZBase", Flags).SetValue(cap, app)
        GetType(IPROCaptureScene).GetField("m_cPictureBox", Flags).SetValue(cap, Ctl(Of PictureBox)(dlg, "PicBox"))
        ' The dialog is shown modeless and owned by the host frame's window handle.
        dlg.Show(New IPROMain.Win32HWNDWrapper(CType(app.Frame.HWND, IntPtr)))
        Return dlg
    End Function

    Private Shared Function Ctl(Of T As Control)(dlg As Form, name As String) As T
        ' Find searches nested containers too. The first match is used, and a missing name throws
        ' IndexOutOfRangeException.
        Return CType(dlg.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(dlg As Form, name As String)
        Ctl(Of Button)(dlg, name).PerformClick()
    End Sub

    ''' <summary>The user drags a bar to value (the bar raises Scroll).</summary>
    Private Shared Sub Drag(dlg As Form, bar As String, value As Integer)
        Dim b = Ctl(Of ScrollBar)(dlg, bar)
        ' Setting Value does not raise Scroll, so OnScroll is called next with the thumb's new
        ' position.
        b.Value = value
        GetType(ScrollBar).GetMethod("OnScroll", Flags).Invoke(b, {New ScrollEventArgs(ScrollEventType.ThumbPosition, value)})
    End Sub

    ''' <summary>The user drags a rectangle on the picture with the left button.</summary>
    Private Shared Sub DragOnPicture(dlg As Form, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim pic = Ctl(Of PictureBox)(dlg, "PicBox")
        ' Press, move and release are all sent to the picture box. A drag from (300, 260) to (200,
        ' 200) runs up and to the left, yet the crop test below gets a 100 by 60 image, so the
        ' rectangle is normalised whatever the drag direction.
        For Each ev In {("OnMouseDown", x1, y1), ("OnMouseMove", x2, y2), ("OnMouseUp", x2, y2)}
            GetType(Control).GetMethod(ev.Item1, Flags).Invoke(pic, {New MouseEventArgs(MouseButtons.Left, 1, ev.Item2, ev.Item3, 0)})
        Next
    End Sub

    ''' <summary>Runs action; the save dialog it opens gets the name file typed in and Save pressed. Returns the name it proposed.</summary>
    Private Shared Function SaveAs(file As String, action As Action) As String
        ' A WinForms Timer ticks on the UI thread. The modal save dialog's message loop keeps
        ' pumping those ticks, so the handler runs while action is still blocked inside the
        ' dialog.
        Dim proposed As String = Nothing
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       ' Modal forms whose private owner field is not a FileDialog
                                       ' are skipped. The control names used next are private
                                       ' members of the FileDialog implementation in use.
                                       Dim fd = f.GetType().GetField("owner", Flags)?.GetValue(f)
                                       If TypeOf fd IsNot FileDialog Then Continue For
                                       ' The name the code proposed is read before the typed path
                                       ' replaces it. The result stays Nothing if no save dialog
                                       ' appeared.
                                       proposed = CType(fd, FileDialog).FileName
                                       GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(fd).Text = file
                                       GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(fd).PerformClick()
                                   Next
                               End Sub
            t.Start()
            ' Disposing the timer after action returns stops any further ticks.
            action()
        End Using
        Return proposed
    End Function

    Private Shared Function Pixel(dlg As Form, x As Integer, y As Integer) As Color
        Return CType(Ctl(Of PictureBox)(dlg, "PicBox").Image, Bitmap).GetPixel(x, y)
    End Function

    Private Shared Function DarkPixels(img As Image) As Integer
        Dim bmp = CType(img, Bitmap), n = 0
        For x = 0 To bmp.Width - 1 Step 2
            ' Every second column and row is sampled over at most the top 200 rows. For example, a
            ' 1920 by 1080 image gives 960 × 100 samples, and each one darker than brightness 0.5
            ' is counted.
            For y = 0 To Math.Min(bmp.Height, 200) - 1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub ExportedViewIsAdjustedCroppedSavedAndClosed()
        Dim app As New StandInApp()
        app.NewScene("Assy1.ics").AddPart("Part1")
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        ' An export fills the picture with an image the size of the primary screen's working area.
        Assert.Equal(Screen.PrimaryScreen.WorkingArea.Size, Ctl(Of PictureBox)(dlg, "PicBox").Image.Size)
        ' Exactly one file was written, and it is already gone by the time the picture is shown.
        Assert.False(IO.File.Exists(app.FilesWritten.Single()))     ' the temporary export is removed once shown
        ' The options toggle is switched on before the red bar is dragged. The text box then
        ' echoes the bar's value, 50.
        Ctl(Of CheckBox)(dlg, "ToggleOptions").Checked = True
        Drag(dlg, "HScrollBarR", 50)
        Assert.Equal("50", Ctl(Of TextBox)(dlg, "txtR").Text)
        Click(dlg, "btnMakeSelection")
        DragOnPicture(dlg, 300, 260, 200, 200)
        Click(dlg, "btnCrop")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "p015_crop.png")
        IO.File.Delete(file)
        SaveAs(file, Sub() Click(dlg, "btnSave"))
        Using saved As New Bitmap(file)
            ' The crop is |300 - 200| by |260 - 200| = 100 by 60, and the .png extension picks the
            ' format.
            Assert.Equal(New Size(100, 60), saved.Size)
            Dim px = saved.GetPixel(50, 30)
            Assert.InRange(CInt(px.R), 115, 140)
            ' Green and blue stay near full while red falls, so the red adjustment survives the
            ' crop and the save.
            Assert.InRange(CInt(px.G), 245, 255)
            Assert.InRange(CInt(px.B), 245, 255)
        End Using
        dlg.Close()
        ' Closing a modeless form disposes it.
        Assert.True(dlg.IsDisposed)
    End Sub

    <Fact>
    Public Sub AClickWithoutDragAfterASelectionLeavesNothingToCrop()
        Dim app As New StandInApp()
        app.NewScene()
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        Click(dlg, "btnMakeSelection")
        DragOnPicture(dlg, 300, 260, 200, 200)
        Assert.True(Ctl(Of Button)(dlg, "btnCrop").Enabled)
        ' A press and a release at one point, with no move between them, clear the earlier
        ' selection and turn off Crop.
        For Each ev In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(ev, Flags).Invoke(Ctl(Of PictureBox)(dlg, "PicBox"), {New MouseEventArgs(MouseButtons.Left, 1, 50, 50, 0)})
        Next
        Assert.False(Ctl(Of Button)(dlg, "btnCrop").Enabled)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub OpensWithNoDocumentActive()
        Dim app As New StandInApp()
        Dim dlg = Open(app)
        Assert.True(dlg.Visible)
        ' With no document, the dialog still opens, but selection export is off.
        Assert.False(Ctl(Of Button)(dlg, "btnExportSelected").Enabled)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub StartIsRefusedWithoutLicence()
        Dim app As New StandInApp()
        app.NewScene()
        Using c As New ModalCloser()
            Call New IPROCaptureScene().StartApplication(app)
            Call New IPROCaptureScene().OnDragDropCaptureScene(New DragDropHook(app, Nothing, 0))
            ' Both entry points, StartApplication and the drop, show one refusal message each, and
            ' no dialog stays open.
            Assert.Equal(2, c.Texts.Count)
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of dlgImageMgr))
    End Sub

    <Fact>
    Public Sub DrawingSheetIsExportedAndSelectionExportIsOff()
        Dim app As New StandInApp()
        Dim doc = app.NewScene("Sheet1.icd")
        doc.DocType = interop.ICApiIronCAD.eZDocType.Z_DRAWING
        doc.Sheets.Add(New TDSheet(doc, "Sheet1"))
        doc.AddElementToSelection(doc.AddPart("Part1"), True)
        Dim dlg = Open(app)
        ' On a drawing sheet, selection export stays off even though a part is selected.
        Assert.False(Ctl(Of Button)(dlg, "btnExportSelected").Enabled)
        Click(dlg, "btnExport")
        ' A sheet exports at a fixed 640 by 906, not at the screen size.
        Assert.Equal(New Size(640, 906), Ctl(Of PictureBox)(dlg, "PicBox").Image.Size)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub SelectionExportShowsOnlyTheSelectionAndUnhidesTheRest()
        Dim app As New StandInApp()
        Dim doc = app.NewScene()
        Dim parts = {"A", "B", "C"}.Select(Function(n) doc.AddPart(n)).ToList()
        Dim dlg = Open(app)
        ' With nothing selected, the button starts disabled. It is clicked only after part B is
        ' selected.
        Assert.False(Ctl(Of Button)(dlg, "btnExportSelected").Enabled)
        doc.AddElementToSelection(parts(1), True)
        Click(dlg, "btnExport")
        Dim all = DarkPixels(Ctl(Of PictureBox)(dlg, "PicBox").Image)
        Click(dlg, "btnExportSelected")
        Dim sel = DarkPixels(Ctl(Of PictureBox)(dlg, "PicBox").Image)
        ' The selected part alone must leave some dark pixels, but no more than three quarters of
        ' the full view's count (integer division).
        Assert.InRange(sel, 1, all * 3 \ 4)
        ' The export hides the other parts and shows them again afterwards, so none remain hidden.
        Assert.All(parts, Sub(p) Assert.False(p.IsHidden))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub ScreenCaptureTakesTheHostFrame()
        Dim app As New StandInApp()
        app.NewScene()
        Dim dlg = Open(app)
        Click(dlg, "btnCapture")
        Dim l, t, r, b As Integer
        app.Frame.GetWindowRect(l, t, r, b)
        ' The capture takes the host frame's window rectangle, so its size is right minus left by
        ' bottom minus top.
        Assert.Equal(New Size(r - l, b - t), Ctl(Of PictureBox)(dlg, "PicBox").Image.Size)
        Assert.True(dlg.Visible)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub GreySepiaBrightnessAndReset()
        Dim app As New StandInApp()
        app.NewScene()
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        Ctl(Of CheckBox)(dlg, "ToggleOptions").Checked = True
        Click(dlg, "btnSepia")
        Dim px = Pixel(dlg, 600, 300)
        ' After sepia, blue sits at least 40 below green at (600, 300), and the red bar is
        ' disabled.
        Assert.True(px.B < px.G - 40, px.ToString())
        Assert.False(Ctl(Of ScrollBar)(dlg, "HScrollBarR").Enabled)
        Click(dlg, "BtnGrayscale")
        Drag(dlg, "HScrollBarBr", 50)
        px = Pixel(dlg, 600, 300)
        Assert.InRange(CInt(px.R), 115, 140)
        ' After grayscale plus a brightness of 50, the three channels are equal and fall between
        ' 115 and 140.
        Assert.Equal(px.R, px.G) : Assert.Equal(px.G, px.B)
        Click(dlg, "btnReset")
        ' Reset restores the original colours and re-enables the red bar.
        Assert.InRange(CInt(Pixel(dlg, 600, 300).B), 245, 255)
        Assert.True(Ctl(Of ScrollBar)(dlg, "HScrollBarR").Enabled)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub CopyToClipboardPutsThePicture()
        Dim app As New StandInApp()
        app.NewScene()
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        ' The clipboard is emptied first, so a leftover image cannot make the check pass.
        Clipboard.Clear()
        Click(dlg, "btnCopyToClipboard")
        Assert.True(Clipboard.ContainsImage())      ' Mono's clipboard gives no image back (GetImage is Nothing)
        dlg.Close()
    End Sub

    <Fact>
    Public Sub SaveProposesTheDocumentNameAndTakesTheFormatFromTheExtension()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p015_save")).FullName
        Dim app As New StandInApp()
        app.NewScene(IO.Path.Combine(dir, "Assy1.ICS"))
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        For Each ext In {(".bmp", "BM"), (".gif", "GIF")}
            Dim file = IO.Path.Combine(dir, "out" & ext.Item1)
            IO.File.Delete(file)
            ' The proposed name is the document path without its extension, so Assy1.ICS becomes
            ' Assy1.
            Assert.Equal(IO.Path.Combine(dir, "Assy1"), SaveAs(file, Sub() Click(dlg, "btnSave")))
            ' The file's first bytes show which format was written: BMP files start with "BM" and
            ' GIF files with "GIF".
            Assert.StartsWith(ext.Item2, Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file), 0, 3))
        Next
        dlg.Close()
    End Sub

    <Fact>
    Public Sub StartPaintWithoutPaintLeavesTheJpgNamedAfterTheDocument()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p015_paint"))
        ' Files from earlier runs are removed, so the count below sees only this run's output.
        For Each f In dir.GetFiles()
            f.Delete()
        Next
        Dim app As New StandInApp()
        app.NewScene(IO.Path.Combine(dir.FullName, "Part7.ICS"))
        Dim dlg = Open(app)
        Click(dlg, "btnExport")
        Click(dlg, "btnStartPaint")
        ' Exactly one .jpg ending in Part7 is expected in the document's folder.
        Assert.Single(dir.GetFiles("*Part7.jpg"))
        dlg.Close()
    End Sub
End Class
