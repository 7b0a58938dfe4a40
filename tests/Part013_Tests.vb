Imports Xunit
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math

''' <summary>013 IxlaNix, the DXF viewer exe: the file from the command line or the open dialog, drawn; a DWG refused.</summary>
Public Class Part013_Tests

    ''' <summary>
    ''' These flags reach the private fields of the open dialog and of FileDialog through
    ''' reflection.
    ''' </summary>
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Each line array is x1, y1, x2, y2, with every point at Z 0.
    ''' </summary>
    Private Shared Sub WriteSheet(path As String, ParamArray lines As Double()())
        Dim m As New DxfModel
        For Each l In lines
            m.Entities.Add(New DxfLine(New Point3D(l(0), l(1), 0), New Point3D(l(2), l(3), 0)))
        Next
        WW.Cad.IO.DxfWriter.Write(path, m, False)
    End Sub

    ''' <summary>Runs Program.Main(args): the open dialog gets pick typed in and Open pressed (pick Nothing: the dialog
    ''' is closed, as Cancel); the viewer it then shows is drawn into a bitmap and closed. Returns its model and picture.</summary>
    Private Shared Function RunMain(pick As String, ParamArray args As String()) As (Model As DxfModel, Picture As Bitmap)
        ' shown stays Nothing unless the viewer appears, and the assertion after Main then fails
        ' the test.
        Dim shown As (DxfModel, Bitmap) = Nothing
        ' Main blocks in modal dialogs on this thread. The timer ticks every 50 ms on the same
        ' message loop and handles whichever modal form is up.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       If TypeOf f Is IxlaNix.dlgCADViewer Then
                                           Dim ctl = f.Controls.OfType(Of IxlaNix.GARSAVIKCtrlCADViewer)().Single()
                                           Dim bmp As New Bitmap(ctl.Width, ctl.Height)
                                           ' The viewer control is drawn into the bitmap before
                                           ' its form is closed, because closing it disposes the
                                           ' control.
                                           ctl.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                                           shown = (ctl.DxfModel, bmp)
                                           f.Close()
                                       ElseIf pick Is Nothing Then
                                           f.Close()
                                       Else
                                           ' Any other modal form is taken as the open file
                                           ' dialog. Its private owner field gives the FileDialog,
                                           ' whose file-name box is filled and whose Open button
                                           ' is pressed.
                                           Dim fd = f.GetType().GetField("owner", Flags).GetValue(f)
                                           GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(fd).Text = pick
                                           GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(fd).PerformClick()
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' Program is reached by reflection, and args is passed as the single argument of Main.
            GetType(IxlaNix.dlgCADViewer).Assembly.GetType("IxlaNix.Program").GetMethod("Main").Invoke(Nothing, {args})
        End Using
        Assert.NotNull(shown.Item2)
        Return shown
    End Function

    <Fact>
    Public Sub ViewerDrawsTheLinesOfTheDxfGivenAsArgument()
        ' GetTempFileName creates an empty file. Appending .dxf gives a new path, which WriteSheet
        ' then writes.
        Dim file = IO.Path.GetTempFileName() & ".dxf"
        WriteSheet(file, {0, 0, 100, 0}, {100, 0, 100, 50}, {100, 50, 0, 0})
        Dim v = RunMain(Nothing, file)
        Assert.Equal(3, v.Model.Entities.OfType(Of DxfLine)().Count())
        Dim bmp = v.Picture
        ' the bottom line spans the control's width, 5 pixels in from each side
        Dim dark = Enumerable.Range(0, bmp.Height).Count(Function(y) bmp.GetPixel(10, y).GetBrightness() < 0.3 AndAlso bmp.GetPixel(bmp.Width - 10, y).GetBrightness() < 0.3)
        ' At least one row must be dark both 10 pixels from the left and 10 pixels from the right.
        Assert.True(dark > 0)
    End Sub

    <Fact>
    Public Sub WithoutArgumentTheFilePickedInTheOpenDialogIsShown()
        Dim file = IO.Path.GetTempFileName() & ".dxf"
        WriteSheet(file, {0, 0, 10, 10}, {10, 10, 20, 0})
        Assert.Equal(2, RunMain(file).Model.Entities.Count)
    End Sub

    <Fact>
    Public Sub CancelInTheOpenDialogOpensTheViewerEmpty()
        ' After Cancel the viewer still opens, but it has no model.
        Assert.Null(RunMain(Nothing).Model)
    End Sub

    <Fact>
    Public Sub ADwgIsRefusedWithTheStandInsMessage()
        ' CADFile is set before Show, so loading and the refusal message happen inside the
        ' ModalCloser block.
        Dim dlg As New IxlaNix.dlgCADViewer With {.CADFile = IO.Path.GetTempFileName() & ".DWG"}
        Using c As New ModalCloser()
            dlg.Show()
            Assert.Contains("DWG is not supported", c.Texts.Single())
        End Using
        ' The refused file leaves the viewer without a model.
        Assert.Null(dlg.Controls.OfType(Of IxlaNix.GARSAVIKCtrlCADViewer)().Single().DxfModel)
        dlg.Close()
    End Sub
End Class
