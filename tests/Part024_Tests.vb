Imports Xunit
Imports Microsoft.Win32

''' <summary>024 IPROPrintExe: prints drawings through 001 in the started host, DXF/DWG files directly.</summary>
Public Class Part024_Tests

    Private Const App As String = "IRONCAD 22.0"
    ' Where the print queue "PDF" (cups-pdf, set up by .ci/run) writes its pages: Out in /etc/cups/cups-pdf.conf.
    Private Const PdfOut As String = "/tmp/cups-pdf"

    ' The installed host as the registry names it: <Install>\Bin\IronCAD.exe is the stand-in's start. <Install> sits in
    ' the build folder, which the started program takes as its own folder (its path holds "\"), so it finds its assemblies.
    Private Shared Sub InstallHost()
        Dim bin = AppDomain.CurrentDomain.BaseDirectory, install = IO.Path.Combine(bin, "IronCAD")
        IO.Directory.CreateDirectory(IO.Path.Combine(install, "Bin"))
        IO.File.Copy(IO.Path.Combine(bin, "IronCADHost.exe"), IO.Path.Combine(install, "Bin", "IronCAD.exe"), True)
        Registry.LocalMachine.CreateSubKey("Software\IronCAD\New User Settings\" & App).Close()
        Using k = Registry.CurrentUser.CreateSubKey("Software\IronCAD\" & App & "\Directories")
            k.SetValue("Install", install)
            k.Flush()
        End Using
        Registry.CurrentUser.CreateSubKey("Software\IronCAD\" & App & "\Applications\IronPROXT_BAM").Close()
        Interaction.SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", "-1")
    End Sub

    ' The dialog's controls and handlers are Friend/Private: reached as the form's own code reaches them.
    Private Shared Function Ctl(dlg As Form, name As String) As Object
        Return dlg.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
    End Function
    Private Shared Sub Click(dlg As Form, name As String)
        dlg.GetType().GetMethod(name & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {Ctl(dlg, name), EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub PrintSendsTheDrawingThroughTheBatchHostAndTheDxfToThePrinter()
        InstallHost()
        Environment.SetEnvironmentVariable("TEMP", IO.Path.GetTempPath().TrimEnd("/"c))
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "p024_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim icd = IO.Path.Combine(dir, "Frame.icd"), dxf = IO.Path.Combine(dir, "Plate.dxf")
        IO.File.WriteAllLines(icd, {"Sheet=S1;420;297"})
        Dim m As New WW.Cad.Model.DxfModel
        m.Entities.Add(New WW.Cad.Model.Entities.DxfLine(New WW.Math.Point3D(0, 0, 0), New WW.Math.Point3D(200, 100, 0)))
        m.Entities.Add(New WW.Cad.Model.Entities.DxfCircle(New WW.Math.Point3D(100, 50, 0), 50))
        m.Entities.Add(New WW.Cad.Model.Entities.DxfCircle(New WW.Math.Point3D(10, 90, 0), 10))
        WW.Cad.IO.DxfWriter.Write(dxf, m, False)
        IO.File.WriteAllLines(IO.Path.Combine(IO.Path.GetTempPath(), "PrintList.log"), {"# list", icd, dxf})

        Dim dlg As New IPROPrintExe.dlgPrintMgr, started = Date.Now
        Using c As New ModalCloser()
            dlg.Show()
            Application.DoEvents()
            Assert.False(CType(Ctl(dlg, "btnPrint"), Button).Enabled)            ' no licence: Print stays disabled
            Assert.Equal(2, CType(Ctl(dlg, "LvFilesToPrint"), ListView).Items.Count)
            Dim apps = CType(Ctl(dlg, "ComboApplications"), ComboBox)                ' the user picks the installed host
            apps.SelectedIndex = apps.Items.Cast(Of String).ToList().FindIndex(Function(a) a.ToUpper() = App)
            Click(dlg, "btnPrint")
        End Using
        Dim log = CType(Ctl(dlg, "txtLog"), TextBox).Text, printer = CStr(CType(Ctl(dlg, "ComboPrinters"), ComboBox).SelectedItem)
        dlg.Close()
        ' the drawing went through 001 in the started host, which ran the PRINT command and exited
        Assert.Contains("Closing   of " & icd, log)
        Assert.Equal(0, CInt(Registry.CurrentUser.OpenSubKey("Software\IronCAD\" & App & "\Applications\IronPROXT_BAM").GetValue("LoadOnStartup")))
        ' the DXF is printed directly: on a machine without printers the print system's refusal is reported
        Assert.Contains(If(System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0, "Print Completed   of :", "Error during elaboration of :") & dxf, log)
        If printer <> "PDF" Then Return
        ' the PDF queue wrote the DXF's page (read back as a 20 dpi grey image by poppler's pdftoppm, which CUPS brings)
        Dim pdf As IO.FileInfo = Nothing, pgm = IO.Path.Combine(dir, "page"), w = 0, dark As New List(Of Integer)
        For i = 1 To 60     ' the newest page, read again until the queue has written it whole
            pdf = IO.Directory.CreateDirectory(PdfOut).GetFiles("*.pdf").Where(Function(f) f.LastWriteTime >= started.AddSeconds(-1)).OrderBy(Function(f) f.LastWriteTime).LastOrDefault()
            If pdf IsNot Nothing AndAlso Process.Start("pdftoppm", "-r 20 -gray -singlefile """ & pdf.FullName & """ " & pgm).WaitForExit(10000) AndAlso IO.File.Exists(pgm & ".pgm") Then
                Dim px = IO.File.ReadAllBytes(pgm & ".pgm"), size = Text.Encoding.ASCII.GetString(px, 0, 20).Split(ChrW(10))(1).Split(" "c)
                Dim head = px.Length - CInt(size(0)) * CInt(size(1))
                w = CInt(size(0))
                dark = Enumerable.Range(0, px.Length - head).Where(Function(k) px(head + k) < 200).ToList()
                If dark.Count > 0 Then Exit For
            End If
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(pdf)
        ' the page shows the whole drawing: its dark pixels span the drawing's 2:1 box, not cut by the margins
        Assert.NotEmpty(dark)
        Assert.InRange((dark.Max(Function(i) i Mod w) - dark.Min(Function(i) i Mod w)) / (dark.Last() \ w - dark.First() \ w), 1.9, 2.1)
    End Sub

    <Fact>
    Public Sub SelectDrawingsAddsThePickedFilesAndClearListEmptiesTheList()
        Dim list = IO.Path.Combine(IO.Path.GetTempPath(), "PrintList.log")
        Environment.SetEnvironmentVariable("TEMP", IO.Path.GetTempPath().TrimEnd("/"c))
        IO.File.Delete(list)
        Dim dxf = IO.Path.GetTempFileName() & ".dxf"
        IO.File.WriteAllText(dxf, "")
        Dim dlg As New IPROPrintExe.dlgPrintMgr
        Using New ModalCloser()
            dlg.Show()
            Application.DoEvents()
        End Using
        Dim files = CType(Ctl(dlg, "LvFilesToPrint"), ListView)
        Assert.Equal(0, files.Items.Count)
        IPROUserInput.UserInput.ChosenFiles = {dxf}                                  ' the user picks one drawing
        Click(dlg, "btnSelectDrawings")
        Assert.Equal(dxf, files.Items(0).Text)
        Click(dlg, "btnClearList")
        Assert.Equal(0, files.Items.Count)
        Assert.False(IO.File.Exists(list))
        dlg.Close()
    End Sub

    <Fact>
    Public Sub ASavedVersionPastTheInstalledListFallsBackToTheLastOne()
        InstallHost()
        Environment.SetEnvironmentVariable("TEMP", IO.Path.GetTempPath().TrimEnd("/"c))
        Dim dxf = IO.Path.GetTempFileName() & ".dxf"
        IO.File.WriteAllText(dxf, "")
        IO.File.WriteAllLines(IO.Path.Combine(IO.Path.GetTempPath(), "PrintList.log"), {"# list", dxf})
        Interaction.SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", "7")   ' picked before a version was uninstalled
        Dim dlg As New IPROPrintExe.dlgPrintMgr
        Using New ModalCloser()
            dlg.Show()
            Application.DoEvents()
        End Using
        Dim apps = CType(Ctl(dlg, "ComboApplications"), ComboBox)
        Assert.Equal(apps.Items.Count - 1, apps.SelectedIndex)
        Assert.Equal(dxf, CType(Ctl(dlg, "LvFilesToPrint"), ListView).Items(0).Text)   ' the saved list is loaded
        dlg.Close()
    End Sub

End Class
