' Builds a print queue of drawing files and prints them on a chosen printer, either through a CAD
' application driven in batches or file by file. Load fills the printer and application combos and
' reloads the queue from PrintList.log in the temp folder. btnPrint_Click splits the queue into
' two passes that share m_strFiles. In the first pass, .icd files go into IPROBatchCommand.dat,
' the CAD executable is launched once per group, and each group's IPROBatchReport.dat is copied
' into the log box. In the second pass, .dxf and .dwg files go straight to IPROPrintDWG. The
' DontStartUpAddIn registry flag is set to 1 around the batch pass and back to 0 after it and when
' the dialog closes.
Imports IPROMain
Imports IPROPrintMgr
Imports System.Drawing.Printing
Imports IPROBatchAddIn
Imports System.IO


Public Class dlgPrintMgr
    ''' <summary>
    ''' True only while Load fills the combos, so ComboPrinters_SelectedIndexChanged skips its
    ''' status refresh when the default printer is selected in code.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Zero-based position in ComboPrinters; the sheet printer control receives it plus one, while
    ''' the batch command file receives it unchanged.
    ''' </summary>
    Private m_iPrinter As Integer 'Store value useful for .NET PrintDocument function
    Private m_PrinterName As String 'Store value useful for SDK PrintDocument function
    ''' <summary>
    ''' 3 when Fast is checked, 2 for Normal, 1 otherwise.
    ''' </summary>
    Private m_iPrintMode As Integer 'Store value useful for SDK PrintDocument function
    ''' <summary>
    ''' 2 when raster printing is checked, otherwise 1.
    ''' </summary>
    Private m_iPrintMethod As Integer 'Store value useful for SDK PrintDocument function
    Private m_iCopies As Integer 'Store value useful for SDK PrintDocument function
    Private m_bScaleToFitPage As Boolean 'Store value useful for SDK PrintDocument function
    Private m_bExportToPDF As Boolean 'Store value useful for SDK PrintDocument function and to create IPROBatchCommand.dat file
    Private m_bUseZeroWidhtLine As Boolean 'Store value useful for SDK PrintDocument function
    Private m_objICApp As Object
    ''' <summary>
    ''' Set by Cancel while m_bOnPrint is True; the batch loop reads it only at the start of each
    ''' group of files.
    ''' </summary>
    Private m_bStopPrint As Boolean
    Private m_bOnPrint As Boolean
    Private m_cBackgroundPrinter As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Reused by btnPrint_Click: it first holds the .icd paths for the batch pass, then is emptied
    ''' and refilled with the .dxf and .dwg paths for the direct pass.
    ''' </summary>
    Private m_strFiles() As String
    ''' <summary>
    ''' The batch loop runs its sub-counter from 0 to this value inclusive, so each launched session
    ''' receives up to six files.
    ''' </summary>
    Private Const NUMFILES_FOR_EACH_SESSION As Integer = 5 'Used for IPROBatchAddIn.DLL usage

    'Windows API calls
    Private Declare Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterA" (ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByRef pDefault As PRINTER_DEFAULTS) As Integer
    Private Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Integer
    Declare Function PrinterProperties Lib "winspool.drv" Alias "PrinterProperties" (ByVal hwnd As IntPtr, ByVal hPrinter As IntPtr) As Integer
    'Structure used by Win API
    Private Structure PRINTER_DEFAULTS
        ''' <summary>
        ''' Passed ByRef to OpenPrinter; only pDesiredAccess is set, so the data type string and
        ''' device mode pointer stay empty.
        ''' </summary>
        Dim pDatatype As String
        Dim pDevMode As IntPtr
        Dim pDesiredAccess As Integer
    End Structure

    ''' <summary>
    ''' Writes 0 on every close, which also covers a print run that left the flag at 1 after being
    ''' stopped; registry errors are swallowed.
    ''' </summary>
    Private Sub dlgPrintMgr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SetOkToStopIPROAddin(0)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()
        ' The culture is set before InitializeComponent so that the localized resources loaded by
        ' the designer code use the chosen UI language.
        setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ToggleClearAtStartup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleClearAtStartup.CheckedChanged
        ' Read back in Load through CBool(Val(...)); when it is checked, Load leaves the queue
        ' empty instead of reloading PrintList.log.
        SaveSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", Val(ToggleClearAtStartup.Checked))
    End Sub

    Private Sub dlgPrintMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lic As IPROMain.IPROLic
        Dim regKey As Long, regValue As Long
        Dim licStatus As Boolean
        Dim cPrintDocument As PrintDocument
        licStatus = True
        lic = New IPROMain.IPROLic

        ' verifyLicense returns a key and writes a second value through its ByRef argument; both
        ' start at zero for the comparison below.
        regKey = 0 : regValue = 0

        ImageList.Images.Clear()
        ImageList.Images.Add("0", My.Resources.ICD)
        ImageList.Images.Add("1", My.Resources.dxf)
        ImageList.Images.Add("2", My.Resources.dwg)

        ToggleClearAtStartup.Checked = CBool(Val(GetSetting("IronPROXT-IPROPRint", "Dialog", "ToggleClearAfterPrint", 0)))

        ' The add-in build skips the file check entirely; otherwise the license file in the
        ' application folder is verified, and the key minus the returned value must equal a fixed
        ' constant.
        If Not lic.IsIronCADAddinVersion Then
            lic.SilentMode = False
            regKey = lic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", regValue)
            If (regKey - regValue <> 15061985) Then
                licStatus = False
            Else
                licStatus = True
            End If
        Else
            licStatus = True
        End If

        lic = Nothing

        ' Without a valid license, the Cancel, Print and Select buttons are all disabled.
        If Not licStatus Then
            Me.btnCancel.Enabled = False
            Me.btnPrint.Enabled = False
            Me.btnSelectDrawings.Enabled = False
        Else
            Me.btnCancel.Enabled = True
            Me.btnPrint.Enabled = True
            Me.btnSelectDrawings.Enabled = True
        End If

        m_bOnInit = True

        'Try to set default printer
        cPrintDocument = New PrintDocument
        Try
            Dim i As Integer
            ' A new PrintDocument starts on the system default printer, so the matching installed
            ' printer becomes the initial selection; if none matches, SelectedIndex stays -1 and a
            ' failing status lookup below is ignored.
            For i = 0 To PrinterSettings.InstalledPrinters.Count - 1
                ComboPrinters.Items.Add(PrinterSettings.InstalledPrinters.Item(i))
                If (cPrintDocument.PrinterSettings.PrinterName = PrinterSettings.InstalledPrinters.Item(i)) Then
                    ComboPrinters.SelectedIndex = i
                End If
            Next
        Catch ex As Exception
        End Try
        cPrintDocument.Dispose()
        cPrintDocument = Nothing
        Try
            lblStatus.Text = Printers.GetPrinterStatus(ComboPrinters.SelectedItem).ToString
        Catch ex As Exception
        End Try

        'Load the installed ironCAD into the appropriate combo
        populateComboApplication()
        If ComboApplications.Items.Count > 0 Then
            Dim iIndex As Integer
            iIndex = GetSelectedApplication()
            ' No saved choice (-1), or one past the list after a version was uninstalled, selects
            ' the last listed version. Setting SelectedIndex raises SelectedIndexChanged, which
            ' saves the index, so later runs no longer fall back to the last entry.
            If iIndex < 0 Or iIndex >= ComboApplications.Items.Count Then
                ComboApplications.SelectedIndex = ComboApplications.Items.Count - 1
            Else
                ComboApplications.SelectedIndex = iIndex
            End If
        End If

        ' The Path column is rebuilt first so that queued items land in a single full-width
        ' column.
        initListToPrint(Me.LvFilesToPrint)
        If Not ToggleClearAtStartup.Checked Then populateLViewFilesToPrint()

        m_bOnInit = False

    End Sub

    Public Sub backgroundPrinter_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'Do the print process
        PrintICDFIles(sender, e)
        ' Result is set even when PrintICDFIles flagged the run as cancelled; RunWorkerCompleted
        ' tests Cancelled before anything else.
        e.Result = True
    End Sub

    Public Sub backgroundPrinter_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim strInfo As String
        Dim arrData As String()
        ' Each report advances the bar by one and wraps it back to 1 once it reaches Maximum; the
        ' state string has the form "path;sheet;status" as built in PrintICDFIles and is split
        ' into those three fields.
        If (tsProgressBar.Value < tsProgressBar.Maximum) Then
            tsProgressBar.Value += 1
        Else
            tsProgressBar.Value = 1
        End If

        If (Not e.UserState Is Nothing) Then
            strInfo = e.UserState.ToString
            Debug.Print(strInfo)
            arrData = strInfo.Split(";")
        End If

    End Sub

    Public Sub backgroundPrinter_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        If (e.Cancelled) Then
            tlblStatus.Text = My.Resources.SN_PRINTINTERRUPT
        ElseIf (Not e.Error Is Nothing) Then
            MessageBox.Show(e.Error.Message)
        Else
            tlblStatus.Text = My.Resources.SN_PRINTCOMPLETE
        End If
        ' The CAD session in m_objICApp is quit on every outcome, including cancel and error,
        ' before Print is re-enabled.
        m_objICApp.quit()
        m_objICApp = Nothing
        Me.btnPrint.Enabled = True
        tsProgressBar.Visible = False

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim iElement As Integer

        ' Printing runs on the UI thread; the button stays disabled until both passes return.
        Me.btnPrint.Enabled = False

        m_bStopPrint = False
        m_bOnPrint = True
        Me.txtLog.Text = ""
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor

        'first step get the ICD files list
        Array.Resize(m_strFiles, 0)

        For iElement = 0 To LvFilesToPrint.Items.Count - 1
            ' The extension test is case-sensitive, so a queued "PART.ICD" is picked up by neither
            ' pass.
            If (LvFilesToPrint.Items.Item(iElement).Text.EndsWith(".icd")) Then
                Array.Resize(m_strFiles, m_strFiles.Length + 1)
                m_strFiles(m_strFiles.Length - 1) = LvFilesToPrint.Items.Item(iElement).Text
            End If
        Next

        m_PrinterName = ComboPrinters.SelectedItem
        m_iPrinter = ComboPrinters.SelectedIndex

        If PrintMethodRaster.Checked Then
            m_iPrintMethod = 2
        Else
            m_iPrintMethod = 1
        End If

        If OptQualityFast.Checked Then
            m_iPrintMode = 3
        ElseIf OptQualityNormal.Checked Then
            m_iPrintMode = 2
        Else
            m_iPrintMode = 1
        End If

        m_bScaleToFitPage = ToggleFitToPage.Checked
        m_bExportToPDF = ToggleExportPDF.Checked
        m_iCopies = NumCopies.Value
        m_bUseZeroWidhtLine = ToggleUseZeroWidhtLine.Checked
        tsProgressBar.Visible = True
        ' Maximum is the number of .icd files; PrintICDFIles sets Value to the running count of
        ' files sent after each group.
        tsProgressBar.Maximum = m_strFiles.Length

        ' With no .icd files the CAD executable is never launched and the add-in flag is not
        ' touched.
        If m_strFiles.Length > 0 Then PrintICDFIles()

        'Second step get the DWG & DXF files list and print directly 
        Array.Resize(m_strFiles, 0)

        For iElement = 0 To LvFilesToPrint.Items.Count - 1
            If (LvFilesToPrint.Items.Item(iElement).Text.EndsWith(".dxf") Or LvFilesToPrint.Items.Item(iElement).Text.EndsWith(".dwg")) Then
                Array.Resize(m_strFiles, m_strFiles.Length + 1)
                m_strFiles(m_strFiles.Length - 1) = LvFilesToPrint.Items.Item(iElement).Text
            End If
        Next

        ' Value is reset before Maximum changes, so the second pass counts from zero up to the
        ' number of .dxf and .dwg files.
        tsProgressBar.Value = 0
        tsProgressBar.Maximum = m_strFiles.Length
        If m_strFiles.Length > 0 Then PrintDWGFiles()

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me.Cursor = Cursors.Default
        tsProgressBar.Visible = False
        m_bOnPrint = False
        Me.btnPrint.Enabled = True

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' During printing this click is only processed when the batch loop calls
        ' Application.DoEvents; the flag then stops PrintICDFIles before its next group instead of
        ' closing the form.
        If m_bOnPrint Then m_bStopPrint = True : Exit Sub
        Me.Close()

    End Sub

    Private Sub ComboPrinters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPrinters.SelectedIndexChanged
        Dim cDoc As PrintDocument

        ' Programmatic selections made during Load are ignored; only user changes refresh the
        ' status label.
        If m_bOnInit Then Exit Sub

        cDoc = New PrintDocument
        cDoc.PrinterSettings.PrinterName = ComboPrinters.SelectedItem
        Try
            lblStatus.Text = Printers.GetPrinterStatus(ComboPrinters.SelectedItem).ToString
        Catch ex As Exception

        End Try
        cDoc.Dispose()
        cDoc = Nothing
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cInfo As IPROMain.IPROLic

        cInfo = New IPROMain.IPROLic
        With cInfo
            .showInformations(GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        End With

        cInfo = Nothing
    End Sub

    Private Sub btnSelectDrawings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDrawings.Click
        Dim cAddMultipleFiles As IPROPrintMgr.IPROPrintMgr

        cAddMultipleFiles = New IPROPrintMgr.IPROPrintMgr

        cAddMultipleFiles.StartPrintManager(Nothing)
        populateLViewFilesToPrint()
    End Sub

    Private Sub btnPrinterProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrinterProp.Click
        ' The window handle is narrowed to Int32 here and rebuilt into an IntPtr inside
        ' ShowPrinterProperties.
        ShowPrinterProperties(ComboPrinters.SelectedItem, Me.Handle.ToInt32)
    End Sub

    'used on the printer properties button click
    Private Function ShowPrinterProperties(ByVal DeviceName As String, ByVal ParentHWnd As Long) As Long
        ' Opens the named printer with the access mask in Defaults, shows the driver's properties
        ' dialog owned by the form, and closes the handle. It returns the dialog's result, or 0
        ' when OpenPrinter fails or an exception is raised.
        Dim PrinterHandle As IntPtr
        Dim Defaults As PRINTER_DEFAULTS
        Dim w As Long

        Defaults = New PRINTER_DEFAULTS
        Try
            Defaults.pDesiredAccess = &HF000C

            If OpenPrinter(DeviceName, PrinterHandle, Defaults) <> 0 Then
                w = PrinterProperties(New IntPtr(ParentHWnd), PrinterHandle)
                ClosePrinter(PrinterHandle)
            End If
        Catch ex As Exception

        End Try
        Return w
    End Function

    Private Sub initListToPrint(ByVal cLview As System.Windows.Forms.ListView)
        Dim lLVwidth As Long
        cLview.Columns.Clear()
        'Add a single column to a listview for Explorer style listview!
        cLview.Columns.Add(My.Resources.SN_PATH)
        'Get the Width of the listview
        lLVwidth = cLview.Width - 10
        'Set the width of the first Column
        cLview.Columns(0).Width = lLVwidth
    End Sub

    Private Sub initListPrinted(ByVal cLview As System.Windows.Forms.ListView)
        Dim lLVwidth As Long
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        cLview.Columns.Add(My.Resources.SN_SHEET)
        cLview.Columns.Add(My.Resources.SN_STATUS)
        'Get the Width of the listview
        lLVwidth = ((cLview.Width / 10) - 10)
        'Set the width of the Columns
        cLview.Columns(0).Width = lLVwidth * 6
        cLview.Columns(1).Width = lLVwidth * 4
        cLview.Columns(2).Width = lLVwidth * 2
    End Sub

    ''' <summary>
    ''' Rebuilds the queue from PrintList.log in the temp folder, one path per line. Each item's key
    ''' and text are both the full path, and the extension chooses image 0, 1 or 2, matching the
    ''' keys added to ImageList in Load.
    ''' </summary>
    Private Sub populateLViewFilesToPrint()
        Dim strSavefile As String
        Dim strLogFile As String
        Dim objReader As StreamReader
        Dim strRead As String
        Dim strICPFilePath As String
        Dim licItem As ListViewItem

        LvFilesToPrint.Items.Clear()

        strSavefile = Environ("TEMP")
        strLogFile = strSavefile + "\PrintList.log"

        If (System.IO.File.Exists(strLogFile)) Then
            Try
                ' Encoding.Default reads the log in the system ANSI code page.
                objReader = New StreamReader(strLogFile, System.Text.Encoding.Default)
                Do
                    strRead = objReader.ReadLine
                    If (Not strRead Is Nothing) Then
                        ' Lines starting with "#" are skipped; trimmed paths that no longer exist
                        ' or that end in another extension are dropped without notice.
                        If (Not strRead.StartsWith("#")) Then
                            strICPFilePath = strRead.Trim()
                            If (System.IO.File.Exists(strICPFilePath)) Then
                                If (strICPFilePath.EndsWith(".icd")) Then
                                    licItem = LvFilesToPrint.Items.Add(strICPFilePath, strICPFilePath, 0)
                                ElseIf (strICPFilePath.EndsWith(".dxf")) Then
                                    licItem = LvFilesToPrint.Items.Add(strICPFilePath, strICPFilePath, 1)
                                ElseIf (strICPFilePath.EndsWith(".dwg")) Then
                                    licItem = LvFilesToPrint.Items.Add(strICPFilePath, strICPFilePath, 2)
                                End If
                            End If
                        End If
                    End If
                Loop Until strRead Is Nothing
                objReader.Close()
            Catch ex As Exception
                ' A read error is shown to the user, and the items added before it stay in the
                ' list.
                MessageBox.Show(ex.ToString, "IPROPrint - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Walks HKCU\Software down to the product key and returns its ApplDir value.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim strResult As String = Nothing

        objRegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")

        If Not objRegKey Is Nothing Then
            objRegKey = objRegKey.OpenSubKey("Prirevo")
            If Not objRegKey Is Nothing Then
                objRegKey = objRegKey.OpenSubKey("IronPROXT")
                If Not objRegKey Is Nothing Then
                    strResult = objRegKey.GetValue("ApplDir")
                End If
            End If
        End If

        ' In VB, comparing Nothing with "" is True, so a missing key or value also falls back to
        ' the default folder.
        If strResult = "" Then strResult = "C:\IronPROXT\"

        Return strResult

    End Function
    ''' <summary>
    ''' Returns the TemplateDir value with any %APPDATA% token replaced by the roaming application
    ''' data folder, or "" on any error.
    ''' </summary>
    Public Function GetTemplateFolder() As String
        Dim sDir As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strFolder As String

        sDir = "" : strFolder = ""

        Try
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If Not regKey Is Nothing Then
                sDir = regKey.GetValue("TemplateDir")
                ' When TemplateDir is absent, GetValue returns Nothing and Contains throws, so the
                ' Catch returns "".
                If sDir.Contains("%APPDATA%") Then
                    strFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    sDir = sDir.Replace("%APPDATA%", strFolder)
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return sDir

    End Function
    ''' <summary>
    ''' Stores iValue as DontStartUpAddIn under the product key in HKCU; the batch pass writes 1
    ''' before launching the CAD executable and 0 after it.
    ''' </summary>
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim regsubKey As Microsoft.Win32.RegistryKey

        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

        If Not regKey Is Nothing Then
            regKey.SetValue("DontStartUpAddIn", iValue)
        Else
            ' When the product key does not exist yet, it is created below Software before the
            ' value is written.
            regsubKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            regsubKey = regsubKey.CreateSubKey("Prirevo\IronPROXT")
            regsubKey.SetValue("DontStartUpAddIn", iValue)
        End If
    End Sub

    ''' <summary>
    ''' Late-bound path for a worker thread: it opens each queued file in m_objICApp, then for every
    ''' sheet sets up the PDF printer's output name, prints with the dialog's settings, optionally
    ''' exports a PDF, and reports "path;sheet;status" through ReportProgress.
    ''' </summary>
    Private Function PrintICDFIles(ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Integer
        Dim objIron As interop.ICApiIronCAD.IZBaseApp
        Dim iIndex As Integer 'loop variable on file to print
        Dim iReport As Integer 'loop variable on report
        Dim objDoc As Object
        Dim strFilePath As String
        Dim strInfo As String
        Dim iSheet As Integer
        Dim objSheet As Object
        Dim objPrinterControl As Object
        Dim strSheetName As String
        Dim objDrawingDoc As interop.ICApiIronCAD.IZDrawingDoc


        ' Cancellation is checked before the loop, before each file, and again after each file
        ' opens, but not between sheets.
        If (worker.CancellationPending) Then
            e.Cancel = True
            Return 0
        End If
        objIron = Nothing

        iReport = 1

        'Loop to open all files with icd extension
        For iIndex = 0 To m_strFiles.Length - 1
            If (worker.CancellationPending) Then
                e.Cancel = True
                Exit For
            End If
            objDoc = Nothing
            strFilePath = m_strFiles(iIndex)

            ' Empty entries jump to the next_file label at the foot of the outer loop.
            If (strFilePath = "") Then GoTo next_file
            'Open the ironCAD draw
            Try
                ' Errors from opening are swallowed, so a failed open is recognised only by objDoc
                ' still being Nothing and is reported as "Error Opening" with a blank sheet field.
                objDoc = m_objICApp.ModelBooks().Add(strFilePath, False)
                objIron = objDoc.application.ZIronCADApp
            Catch ex As Exception
            End Try
            If (objDoc Is Nothing) Then
                strInfo = strFilePath + "; ;Error Opening"
                worker.ReportProgress(iReport, strInfo)
                iReport += 1
                GoTo next_file
            End If

            If (worker.CancellationPending) Then
                e.Cancel = True
                Exit For
            End If
            ' Sheets are indexed from 1 through Count inclusive.
            For iSheet = 1 To objDoc.Sheets.Count
                objSheet = objDoc.Sheets(iSheet)
                If (Not objSheet Is Nothing) Then
                    strSheetName = objDoc.Sheets(iSheet).Name
                    ' The zero-width setting is applied through the application's active document
                    ' and its active sheet, not through objSheet.
                    If (Not objIron Is Nothing) Then
                        objDrawingDoc = objIron.ActiveDoc()
                        objDrawingDoc.ActiveSheet().ZeroWidthLines = m_bUseZeroWidhtLine
                    End If
                    objPrinterControl = objSheet.PrinterControl
                    If (Not objPrinterControl Is Nothing) Then
                        Dim strPDFOutputFlag As String
                        Dim strPDFOutput As String 'Initial file name saved by BullZip
                        Dim pdfSetting As Object
                        strPDFOutputFlag = ""
                        strPDFOutput = ""
                        ' The PDF name is the drawing path with ".icd" removed, then "_" and the
                        ' sheet name; for example, C:\a\part.icd with sheet Sheet1 gives
                        ' C:\a\part_Sheet1.pdf. Any failure here leaves strPDFOutput empty.
                        Try
                            'Set the pdf output file name for the current sheet
                            pdfSetting = CreateObject("Bullzip.PDFPrinterSettings")
                            strPDFOutput = pdfSetting.GetSettingsFileName(True)
                            strPDFOutputFlag = Replace(strFilePath, ".icd", "")
                            strPDFOutputFlag = strPDFOutputFlag & "_" & objDoc.Sheets(iSheet).Name & ".pdf"
                            pdfSetting.setvalue("output", strPDFOutputFlag)
                            'Do not show settings or the generated pdf
                            pdfSetting.setvalue("showsettings", "never")
                            pdfSetting.setvalue("ShowPDF", "no")
                            pdfSetting.WriteSettings(True)
                            pdfSetting = Nothing
                        Catch ex As Exception
                        End Try

                        ' The printer control counts printers from 1, while the combo index counts
                        ' from 0.
                        objPrinterControl.Printer = m_iPrinter + 1
                        objPrinterControl.Copies = m_iCopies
                        objPrinterControl.PrintMethod = m_iPrintMethod
                        objPrinterControl.PrintMode = m_iPrintMode
                        objPrinterControl.FittedPagePrint = m_bScaleToFitPage
                        objPrinterControl.PrintDocument()

                        strInfo = strFilePath + ";" + strSheetName + ";OK"
                        worker.ReportProgress(iReport, strInfo)
                        iReport += 1

                        'Wait while the PDF printer settings file still exists
                        Dim objStopwatch As New Stopwatch
                        ' Blocks while the settings file named earlier still exists; when the
                        ' settings object could not be created, strPDFOutput is "" and File.Exists
                        ' returns False, so there is no wait.
                        While System.IO.File.Exists(strPDFOutput)
                            objStopwatch.Start()
                            Do While objStopwatch.ElapsedMilliseconds <= 200
                            Loop
                            objStopwatch.Stop()
                        End While
                    End If
                    ' The export uses the same directory, name and sheet suffix as the printer
                    ' output; errors are swallowed and no progress is reported for them.
                    If (m_bExportToPDF) Then
                        Try
                            Dim obj As Object 'IZExportDrawingControl
                            Dim strPath As String
                            Dim strFileName As String
                            strPath = System.IO.Path.GetDirectoryName(strFilePath)
                            strFileName = System.IO.Path.GetFileNameWithoutExtension(strFilePath)
                            obj = objSheet.ExportDrawingControl()
                            obj.CurveRepresentation = 1
                            obj.DPI = 80 'okay if goes lower wrt default
                            obj.Export(strPath & "\" & strFileName & "_" & objDoc.Sheets(iSheet).Name & ".pdf", 19)
                            strInfo = strFilePath + ";" + strSheetName + ";Exported"
                            worker.ReportProgress(iReport, strInfo)
                            iReport += 1
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next

next_file:
        Next

        Return 0

    End Function
    ''' <summary>
    ''' Sends each .dxf or .dwg path to a new IPROPrintDWG with the selected printer name, appends
    ''' its Status to the log box, and sets the bar to the number of files done.
    ''' </summary>
    Private Sub PrintDWGFiles()
        Dim iElement As Integer
        Dim objIPROPrintDWG As IPROPrintDWG

        For iElement = 0 To m_strFiles.Length - 1
            objIPROPrintDWG = New IPROPrintDWG(m_strFiles(iElement), ComboPrinters.SelectedItem)
            txtLog.AppendText(objIPROPrintDWG.Status & ControlChars.NewLine)
            tsProgressBar.Value = iElement + 1
        Next

    End Sub
    ''' <summary>
    ''' UI-thread batch pass: it picks the CAD executable, then repeatedly writes a command file
    ''' with the next group of paths, launches the executable with the blank drawing template, waits
    ''' for it to exit, and copies its report into the log box.
    ''' </summary>
    Private Function PrintICDFIles() As Integer
        Dim iIndex As Integer
        Dim strAppName As String
        Dim strPathExeFile As String
        Dim iCommand As Integer
        Dim strFileName As String
        Dim objBatchWriter As StreamWriter
        Dim iCountFiles As Integer
        Dim iSubCounter As Integer
        Dim strFileToOpen As String
        Dim objBatchReader As StreamReader
        Dim strReport As String

        If (m_bStopPrint) Then Exit Function
        SetOkToStopIPROAddin(1)
        strAppName = ""
        strPathExeFile = ""

        ' A stored index of -1 means no saved choice, so the highest installed version is used;
        ' any other value is looked up by its position in the filtered registry list.
        iIndex = GetSelectedApplication()
        If (iIndex < 0) Then
            getLatestIronCADInstalled(strAppName, strPathExeFile)
        Else
            getRequestedIronCADInstalled(iIndex, strAppName, strPathExeFile)
        End If

        ' If no executable is found, nothing is printed and DontStartUpAddIn remains 1 until the
        ' dialog closes.
        If (strAppName <> "" And strPathExeFile <> "") Then
            strFileName = strPathExeFile

            Dim procCreate As New Process()
            procCreate.StartInfo.UseShellExecute = True
            procCreate.StartInfo.LoadUserProfile = True
            procCreate.StartInfo.CreateNoWindow = True
            procCreate.StartInfo.FileName = strFileName
            ' When GetTemplateFolder returns "", the argument becomes "\Drawing\Blank.ics".
            procCreate.StartInfo.Arguments = GetTemplateFolder() & "\Drawing\Blank.ics"
            procCreate.StartInfo.WindowStyle = ProcessWindowStyle.Hidden

            Dim iBatchMgr As IPROBatchMgr
            iBatchMgr = New IPROBatchMgr

            ' Groups # file
            iCommand = 0
            ' iCommand counts files already sent; for example, 13 files go out in groups of 6, 6
            ' and 1.
            Do While (iCommand < m_strFiles.Length)
                ' # by #
                If (m_bStopPrint) Then
                    ' On stop, a still-running instance is killed and the add-in is disabled; the
                    ' function returns without writing 0 to DontStartUpAddIn, which FormClosed
                    ' does later.
                    If procCreate.HasExited = False Then

                        procCreate.Kill()
                    End If

                    iBatchMgr.DisableAddin(strAppName)

                    Exit Function
                End If

                'Allow to unfreeze the interface of main dialog
                Application.DoEvents()

                ' The add-in is enabled again before every launch and disabled only after the loop
                ' or on stop.
                iBatchMgr.EnableAddin(strAppName)

                'Create the batch command file
                objBatchWriter = CreatePrintBatchCommand()
                ' CreatePrintBatchCommand overwrites the file with the settings header, and this
                ' loop appends the group's paths after it.
                iCountFiles = 0
                For iSubCounter = 0 To NUMFILES_FOR_EACH_SESSION
                    If ((iCommand + iSubCounter) < m_strFiles.Length) Then
                        strFileToOpen = m_strFiles(iCommand + iSubCounter)
                        iCountFiles += 1
                        objBatchWriter.WriteLine(strFileToOpen)
                    End If
                Next

                ' The counter advances by the number of paths actually written, so the last group
                ' can be shorter.
                iCommand += iCountFiles

                objBatchWriter.Flush()
                ' The file is closed before Start so that the launched process finds the complete
                ' file.
                objBatchWriter.Close()

                Try
                    ' The same StartInfo launches a fresh instance each time, and WaitForExit
                    ' keeps the UI thread blocked until that instance ends.
                    procCreate.Start()
                    procCreate.WaitForExit()
                    Application.DoEvents()

                    ' When the report file is missing, GetBatchReport returns Nothing and ReadLine
                    ' throws; the Catch then skips the bar update for that group.
                    objBatchReader = GetBatchReport()
                    Do
                        strReport = objBatchReader.ReadLine
                        If (Not strReport Is Nothing) Then
                            txtLog.AppendText(strReport & ControlChars.NewLine)
                        End If
                    Loop While strReport IsNot Nothing
                    objBatchReader.Close()

                    tsProgressBar.Value = iCommand
                    Me.Refresh()
                    Me.Update()

                Catch ex As Exception
                End Try

            Loop

            ' Reached only when the loop finishes without a stop request.
            SetOkToStopIPROAddin(0)
            iBatchMgr.DisableAddin(strAppName)
            iBatchMgr = Nothing

        End If

    End Function
    ''' <summary>
    ''' Scans the version subkeys under HKLM New User Settings and keeps the highest numbered one
    ''' whose per-user Install folder contains the executable. Results come back through the ByRef
    ''' arguments, with True when one was found.
    ''' </summary>
    Private Function getLatestIronCADInstalled(ByRef strAppName As String, ByRef strPathExeFile As String) As Boolean
        Dim bReturn As Boolean
        Dim iIronVersions As Integer
        Dim iMajorIronCAD As Integer
        Dim cReg As Microsoft.Win32.RegistryKey
        Dim astrIronCADKeyName() As String
        Dim i As Integer
        Dim iIndexLast As Integer
        Dim strTmp As String
        Dim cRegUser As Microsoft.Win32.RegistryKey
        Dim strUserValue As String
        Dim strAppNameFullPath As String

        bReturn = False
        iIronVersions = 0
        iIndexLast = -1

        Try

            'We need to exclude IRONCAD COMPOSE from filter
            cReg = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            astrIronCADKeyName = cReg.GetSubKeyNames

            'Now detect the latest
            'First choice to the version which has a greater value
            For i = 0 To astrIronCADKeyName.Length - 1
                ' This filter excludes only COMPOSE names, unlike the lists used for the combo.
                If (astrIronCADKeyName(i).ToUpper.StartsWith("IRONCAD") And (Not astrIronCADKeyName(i).ToUpper.StartsWith("IRONCAD COMPOSE"))) Then
                    strTmp = astrIronCADKeyName(i).ToUpper.Replace("IRONCAD", "")
                    ' The prefix is removed and Val reads the leading number; for example,
                    ' "IRONCAD 19.0" becomes " 19.0", which gives 19.
                    iMajorIronCAD = Val(strTmp)
                    ' iIronVersions rises even when the executable is missing, so the outputs keep
                    ' the last version that did have one; for example, 18.0 with an executable and
                    ' 19.0 without returns the 18.0 path.
                    If (iMajorIronCAD > iIronVersions) Then
                        iIronVersions = iMajorIronCAD
                        iIndexLast = i
                        Try
                            If (iIndexLast >= 0) Then
                                strAppNameFullPath = astrIronCADKeyName(iIndexLast)
                                cRegUser = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & strAppNameFullPath & "\\Directories")
                                If Not cRegUser Is Nothing Then
                                    ' The Install value is joined to "Bin\IronCAD.exe" with no
                                    ' separator added.
                                    strUserValue = cRegUser.GetValue("Install") & "Bin\IronCAD.exe"
                                    If (My.Computer.FileSystem.FileExists(strUserValue)) Then
                                        strAppName = strAppNameFullPath
                                        strPathExeFile = strUserValue
                                        bReturn = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                End If
            Next
        Catch ex As Exception

        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Opens IPROBatchReport.dat from the temp folder in ANSI encoding, or returns Nothing when the
    ''' file does not exist; the caller must close the reader.
    ''' </summary>
    Private Function GetBatchReport() As StreamReader
        Dim sReturn As StreamReader
        Dim strFileName As String

        sReturn = Nothing

        strFileName = My.Computer.FileSystem.SpecialDirectories.Temp + "\" + "IPROBatchReport.dat"

        If (My.Computer.FileSystem.FileExists(strFileName)) Then
            sReturn = New StreamReader(strFileName, System.Text.Encoding.Default)
        End If

        Return sReturn

    End Function
    ''' <summary>
    ''' Overwrites IPROBatchCommand.dat in the temp folder with the "PRINT" header and one line per
    ''' setting, and returns the writer still open so that the caller can append file paths.
    ''' </summary>
    Private Function CreatePrintBatchCommand() As StreamWriter
        Dim sWriter As StreamWriter
        Dim strFileName As String

        sWriter = Nothing
        strFileName = My.Computer.FileSystem.SpecialDirectories.Temp + "\" + "IPROBatchCommand.dat"
        sWriter = New StreamWriter(strFileName, False, System.Text.Encoding.Default)

        sWriter.WriteLine("PRINT")
        ' Line order is fixed: printer index, printer name, mode, method, copies, then the three
        ' flags, which are written as True or False.
        sWriter.WriteLine(m_iPrinter) 'index selection 
        sWriter.WriteLine(m_PrinterName) 'name
        sWriter.WriteLine(m_iPrintMode)
        sWriter.WriteLine(m_iPrintMethod)
        sWriter.WriteLine(m_iCopies)
        sWriter.WriteLine(m_bScaleToFitPage)
        sWriter.WriteLine(m_bExportToPDF)
        sWriter.WriteLine(m_bUseZeroWidhtLine)

        Return sWriter

    End Function

    ''' <summary>
    ''' Deletes the command file to the Recycle Bin, showing only error dialogs, and ignores any
    ''' exception.
    ''' </summary>
    Private Sub DeletePrintBatchCMDFile()
        Try
            Dim sFileName As String
            sFileName = My.Computer.FileSystem.SpecialDirectories.Temp + "\" + "IPROBatchCommand.dat"
            If (My.Computer.FileSystem.FileExists(sFileName)) Then
                My.Computer.FileSystem.DeleteFile(sFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The list and the log file are cleared together only when the log exists; otherwise the list
    ''' is left as it is.
    ''' </summary>
    Private Sub btnClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearList.Click
        Dim strSavefile As String
        Dim strLogFile As String
        Try
            strSavefile = Environ("TEMP")
            strLogFile = strSavefile + "\PrintList.log"

            If (System.IO.File.Exists(strLogFile)) Then
                LvFilesToPrint.Items.Clear()
                System.IO.File.Delete(strLogFile)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies the Language value from the product key as the UI culture; a missing or invalid code
    ''' keeps the thread's default culture because the error is swallowed.
    ''' </summary>
    Private Sub setActiveLanguage()
        Dim sActiveLanguageCode As String
        Dim cKey As Microsoft.Win32.RegistryKey

        sActiveLanguageCode = ""
        'Default value of current thread object

        Try
            cKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not cKey Is Nothing Then
                sActiveLanguageCode = cKey.GetValue("Language")
            End If

            If (sActiveLanguageCode <> "") Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(sActiveLanguageCode)
            End If


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Adds one entry per installed version, in the same order getIronCADInstalled returns, so a
    ''' combo index matches the position used by getRequestedIronCADInstalled. Known version names
    ''' get a display label, and other names are shown unchanged.
    ''' </summary>
    Private Sub populateComboApplication()
        Dim astrIronCAD() As String
        Dim i As Integer
        Dim strItem As String
        astrIronCAD = getIronCADInstalled()

        If (Not astrIronCAD Is Nothing) Then
            For i = 0 To astrIronCAD.Length - 1
                strItem = astrIronCAD(i)
                If (astrIronCAD(i) = "IRONCAD 12.0") Then
                    strItem = "IRONCAD 2009 (v12.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 13.0") Then
                    strItem = "IRONCAD 2011 (v13.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 14.0") Then
                    strItem = "IRONCAD 2012 (v14.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 15.0") Then
                    strItem = "IRONCAD 2013 (v15.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 16.0") Then
                    strItem = "IRONCAD 2014 (v16.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 17.0") Then
                    strItem = "IRONCAD 2015 (v17.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 18.0") Then
                    strItem = "IRONCAD 2016 (v18.0)"
                ElseIf (astrIronCAD(i) = "IRONCAD 19.0") Then
                    strItem = "IRONCAD 2017 (v19.0)"
                End If
                ComboApplications.Items.Add(strItem)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns the version subkey names that start with IRONCAD, excluding COMPOSE and DRAFT names,
    ''' in registry order; it returns Nothing when none match or the key cannot be read.
    ''' </summary>
    Private Function getIronCADInstalled() As String()
        Dim astrIronCAD() As String
        Dim cKeyNames() As String
        Dim cReg As Microsoft.Win32.RegistryKey
        Dim iIndex As Integer
        Dim i As Integer

        astrIronCAD = Nothing
        cKeyNames = Nothing

        Try
            'We need to exclude IRONCAD COMPOSE from filter
            cReg = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            cKeyNames = cReg.GetSubKeyNames

            iIndex = 0
            For i = 0 To cKeyNames.Length - 1
                If (cKeyNames(i).ToUpper.StartsWith("IRONCAD") And _
                    Not cKeyNames(i).ToUpper.StartsWith("IRONCAD COMPOSE") And _
                    Not cKeyNames(i).ToUpper.StartsWith("IRONCAD DRAFT")) Then
                    ' The array grows by one slot per match, keeping its earlier entries.
                    ReDim Preserve astrIronCAD(iIndex)
                    astrIronCAD(iIndex) = cKeyNames(i)
                    iIndex += 1
                End If
            Next

        Catch ex As Exception
        End Try

        Return astrIronCAD
    End Function
    ''' <summary>
    ''' Reads the saved combo index from VB's per-user application settings, or -1 when none has
    ''' been saved.
    ''' </summary>
    Private Function GetSelectedApplication() As Integer
        Return Val(GetSetting("IronPROXT", "ProductToRun", "SelectedVersion", -1))

    End Function
    Private Sub SetSelectedApplication(ByVal iIndex As Integer)
        SaveSetting("IronPROXT", "ProductToRun", "SelectedVersion", iIndex)
    End Sub
    ''' <summary>
    ''' This handler has no m_bOnInit guard, so the selection made in Load is saved as well.
    ''' </summary>
    Private Sub ComboApplications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboApplications.SelectedIndexChanged
        SetSelectedApplication(ComboApplications.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Counts matching subkeys with the same filter as getIronCADInstalled and, at position iIndex,
    ''' returns the name and executable path if the executable exists. It returns False when the
    ''' index is out of range or the file is absent.
    ''' </summary>
    Private Function getRequestedIronCADInstalled(ByVal iIndex As Integer, ByRef strAppName As String, ByRef strPathExeFile As String) As Boolean
        Dim bReturn As Boolean
        Dim cReg As Microsoft.Win32.RegistryKey
        Dim astrIronCADKeyName() As String
        Dim i As Integer
        Dim iIndexScan As Integer
        Dim cRegUser As Microsoft.Win32.RegistryKey
        Dim strAppNameFullPath As String
        Dim strUserValue As String

        bReturn = False

        Try
            'We need to exclude IRONCAD COMPOSE from filter
            cReg = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\IronCAD\\New User Settings")
            astrIronCADKeyName = cReg.GetSubKeyNames

            iIndexScan = 0
            For i = 0 To astrIronCADKeyName.Length - 1
                If (astrIronCADKeyName(i).ToUpper.StartsWith("IRONCAD") And _
                   Not astrIronCADKeyName(i).ToUpper.StartsWith("IRONCAD COMPOSE") And _
                   Not astrIronCADKeyName(i).ToUpper.StartsWith("IRONCAD DRAFT")) Then

                    Dim strTmp As String
                    strTmp = astrIronCADKeyName(i).ToUpper.Replace("IRONCAD", "")
                    If (iIndexScan = iIndex) Then
                        Try
                            strAppNameFullPath = astrIronCADKeyName(i)
                            cRegUser = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\" & strAppNameFullPath & "\\Directories")

                            If Not cRegUser Is Nothing Then
                                strUserValue = cRegUser.GetValue("Install")
                                ' Here the Install value is joined with "\Bin\IronCAD.exe",
                                ' including a leading separator.
                                If (My.Computer.FileSystem.FileExists(strUserValue & "\Bin\IronCAD.exe")) Then
                                    strAppName = strAppNameFullPath
                                    strPathExeFile = strUserValue & "\Bin\IronCAD.exe"
                                    bReturn = True
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    iIndexScan += 1
                End If
            Next
        Catch ex As Exception

        End Try

        Return bReturn
    End Function
End Class
