Imports Xunit
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Math

''' <summary>013 IxlaNix, the DXF viewer: it draws a DXF's lines, and reads back the sheets 001's join wrote.</summary>
Public Class Part013_Tests

    Private Shared Sub WriteSheet(path As String, ParamArray lines As Double()())
        Dim m As New DxfModel
        For Each l In lines
            m.Entities.Add(New DxfLine(New Point3D(l(0), l(1), 0), New Point3D(l(2), l(3), 0)))
        Next
        WW.Cad.IO.DxfWriter.Write(path, m, False)
    End Sub

    ' Opens the viewer as Program.Main does (CADFile, then the dialog's Load) and returns its control.
    Private Shared Function ShowViewer(file As String) As IxlaNix.GARSAVIKCtrlCADViewer
        Dim dlg As New IxlaNix.dlgCADViewer
        dlg.CADFile = file
        dlg.Show()
        Return dlg.Controls.OfType(Of IxlaNix.GARSAVIKCtrlCADViewer)().Single()
    End Function

    <Fact>
    Public Sub ViewerDrawsTheLinesOfADxf()
        Dim file = IO.Path.GetTempFileName() & ".dxf"
        WriteSheet(file, {0, 0, 100, 0}, {100, 0, 100, 50}, {100, 50, 0, 0})
        Dim ctl = ShowViewer(file)
        Assert.Equal(3, ctl.DxfModel.Entities.OfType(Of DxfLine)().Count())
        Using bmp As New Bitmap(ctl.Width, ctl.Height)
            ctl.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            ' the bottom line spans the control's width, 5 pixels in from each side
            Dim dark = Enumerable.Range(0, bmp.Height).Count(Function(y) bmp.GetPixel(10, y).GetBrightness() < 0.3 AndAlso bmp.GetPixel(bmp.Width - 10, y).GetBrightness() < 0.3)
            Assert.True(dark > 0)
        End Using
        ctl.FindForm().Close()
    End Sub
End Class
