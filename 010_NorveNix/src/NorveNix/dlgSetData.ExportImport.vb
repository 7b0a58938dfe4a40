' Exports an Infragistics grid to Word, PDF, XPS or CSV files, and loads rows into the form's data
' grid from an Excel workbook or a CSV file. It also lays out a separate DataGridView that lists
' Excel field links. Each export takes a target path; if none is given, it asks the user through a
' save dialog that suggests m_cIZElement.Name plus the file extension. A cancelled dialog returns
' "" and no file is written. Excel import rebuilds the grid's data source from the header row of
' the first worksheet. CSV import keeps the existing columns and replaces only the rows, so the
' order of fields in the file must match the grid's column order.
Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinGrid.WordWriter
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDataSource
Imports System.Drawing.Text

Imports Infragistics.Documents.Excel

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the grid through the form's UltraGridWordWriter. Returns True once Export has run,
    ''' even if opening the document afterwards fails. Returns False, with no message, when the user
    ''' cancels the dialog or Export throws.
    ''' </summary>
    Public Function ExportToWord(ByVal cGrid As UltraGrid, Optional ByVal strWordFile As String = "") As Boolean
        Dim bResult As Boolean = False
        ' An empty path means the user chooses the file. If they cancel, the selector returns ""
        ' again and the If below skips the export.
        If strWordFile = "" Then
            strWordFile = SelectFileWordToSave(Me.m_cIZElement.Name & ".docx")
        End If
        Try
            If strWordFile <> "" Then
                Me.UltraGridWordWriter.Export(cGrid, strWordFile)
                Me.tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                bResult = True
                'Load doc
                Try
                    ' Process.Start on a document path opens it in the application the shell
                    ' associates with that extension. A failure here is ignored, so the export
                    ' still counts as done.
                    Process.Start(strWordFile)
                Catch ex As Exception

                End Try


            End If
        Catch ex As Exception

        End Try

        Return bResult
    End Function
    ''' <summary>
    ''' Returns the path the user picked, or "" on cancel. Every export caller treats "" as "write
    ''' nothing".
    ''' </summary>
    Private Function SelectFileWordToSave(ByVal strSuggestedFile As String) As String

        Dim openDlg As New System.Windows.Forms.SaveFileDialog()
        openDlg.FileName = strSuggestedFile
        ' The callers pass a bare file name, so Path.GetDirectoryName gives no folder. The initial
        ' folder is then left to the dialog's own default.
        If (strSuggestedFile <> "") Then
            openDlg.RestoreDirectory = False
            openDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile)
        Else
            openDlg.RestoreDirectory = True
        End If
        openDlg.Title = "NorveNix - Select MSWord file to save"
        openDlg.Filter = "MSWord files (*.docx)|*.docx"

        If openDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return openDlg.FileName
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Follows the same flow as ExportToWord, but uses the shared UltraGridDocumentExporter with
    ''' the PDF format.
    ''' </summary>
    Public Function ExportToPDF(ByVal cGrid As UltraGrid, Optional ByVal strPDFFile As String = "") As Boolean
        Dim bResult As Boolean = False
        If strPDFFile = "" Then
            strPDFFile = SelectFilePDFToSave(Me.m_cIZElement.Name & ".pdf")
        End If
        Try
            If strPDFFile <> "" Then
                ' The exporter is shared with ExportToXPS, so each call sets portrait A4 itself
                ' right before exporting. Neither method depends on what the other left behind.
                Me.UltraGridDocumentExporter.TargetPaperOrientation = Infragistics.Documents.Reports.Report.PageOrientation.Portrait
                Me.UltraGridDocumentExporter.TargetPaperSize = Infragistics.Documents.Reports.Report.PageSizes.A4
                Me.UltraGridDocumentExporter.Export(cGrid, strPDFFile, GridExportFileFormat.PDF)
                Me.tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                bResult = True

                'Load doc
                Try
                    Process.Start(strPDFFile)
                Catch ex As Exception

                End Try


            End If
        Catch ex As Exception

        End Try

        Return bResult
    End Function
    ''' <summary>
    ''' Works like the Word selector, but shows a PDF title and filter.
    ''' </summary>
    Private Function SelectFilePDFToSave(ByVal strSuggestedFile As String) As String

        Dim openDlg As New System.Windows.Forms.SaveFileDialog()
        openDlg.FileName = strSuggestedFile
        If (strSuggestedFile <> "") Then
            openDlg.RestoreDirectory = False
            openDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile)
        Else
            openDlg.RestoreDirectory = True
        End If
        openDlg.Title = "NorveNix - Select PDF file to save"
        openDlg.Filter = "PDF files (*.pdf)|*.pdf"

        If openDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return openDlg.FileName
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Follows the same flow as ExportToPDF, but passes GridExportFileFormat.XPS to the shared
    ''' exporter.
    ''' </summary>
    Public Function ExportToXPS(ByVal cGrid As UltraGrid, Optional ByVal strXPSFile As String = "") As Boolean
        Dim bResult As Boolean = False
        If strXPSFile = "" Then
            strXPSFile = SelectFileXPSToSave(Me.m_cIZElement.Name & ".xps")
        End If
        Try
            If strXPSFile <> "" Then
                ' Sets the page layout again here, for the same reason as in ExportToPDF.
                Me.UltraGridDocumentExporter.TargetPaperOrientation = Infragistics.Documents.Reports.Report.PageOrientation.Portrait
                Me.UltraGridDocumentExporter.TargetPaperSize = Infragistics.Documents.Reports.Report.PageSizes.A4
                Me.UltraGridDocumentExporter.Export(cGrid, strXPSFile, GridExportFileFormat.XPS)
                Me.tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                bResult = True

                'Load doc
                Try
                    Process.Start(strXPSFile)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Return bResult
    End Function
    ''' <summary>
    ''' Works like the Word selector, but shows an XPS title and filter.
    ''' </summary>
    Private Function SelectFileXPSToSave(ByVal strSuggestedFile As String) As String

        Dim openDlg As New System.Windows.Forms.SaveFileDialog()
        openDlg.FileName = strSuggestedFile
        If (strSuggestedFile <> "") Then
            openDlg.RestoreDirectory = False
            openDlg.InitialDirectory = Path.GetDirectoryName(strSuggestedFile)
        Else
            openDlg.RestoreDirectory = True
        End If
        openDlg.Title = "NorveNix - Select XPS file to save"
        openDlg.Filter = "XPS files (*.xps)|*.xps"

        If openDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return openDlg.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Writes only band 0: one line of column captions, then one line per top-level row of cell
    ''' display text, separated by commas with no quoting. Commas inside captions and values become
    ''' periods, so a cell "1,5" is written as "1.5" and every line keeps exactly Columns.Count
    ''' fields. Unlike the other exports, it does not open the file afterwards. A write error
    ''' returns False without a message.
    ''' </summary>
    Public Function ExportToCSV(ByVal cGrid As UltraGrid, Optional ByVal strCSVFile As String = "") As Boolean
        Dim bResult As Boolean = False
        Dim delimiter As String
        If strCSVFile = "" Then
            strCSVFile = SelectFileCSVToSave(Me.m_cIZElement.Name & ".csv")
        End If
        If strCSVFile <> "" Then

            'Export grid from scratch
            delimiter = ","
            Try
                Dim sw As StreamWriter = Nothing
                ' False overwrites any existing file. Encoding.Default is the system code page,
                ' which is also what ImportFromCSV reads with.
                sw = New StreamWriter(strCSVFile, False, System.Text.Encoding.Default)
                Dim col As Integer
                Dim str As String
                ' Loops over the columns in collection index order. This includes hidden columns,
                ' and the order is not the one shown on screen.
                For col = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                    str = cGrid.DisplayLayout.Bands(0).Columns(col).Header.Caption.Replace(",", ".")
                    sw.Write(str)
                    ' Writes the delimiter only between fields, so no line ends with a trailing
                    ' comma.
                    If col < cGrid.DisplayLayout.Bands(0).Columns.Count - 1 Then
                        sw.Write(delimiter)
                    End If
                Next col
                sw.WriteLine()
                'Cell content
                Dim row As Integer
                Dim strCellText As String
                ' cGrid.Rows holds only the top-level rows, so rows in child bands are not
                ' written.
                For row = 0 To cGrid.Rows.Count - 1
                    For col = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1
                        ' Text is the formatted display text, not the underlying Value. For
                        ' example, a date cell is written as it appears in the grid.
                        strCellText = cGrid.Rows(row).Cells(col).Text
                        'To avoid MS Excel warning when opening a CSV file that comma is our delimiter
                        strCellText = strCellText.Replace(",", ".")
                        sw.Write(strCellText)
                        If col < cGrid.DisplayLayout.Bands(0).Columns.Count - 1 Then
                            sw.Write(delimiter)
                        End If
                    Next col
                    sw.WriteLine()
                Next row
                sw.Flush()
                sw.Close()
                ' The status text and the True result are set only after the writer has been
                ' flushed and closed without error.
                Me.tsLabelStatus.Text = My.Resources.SN_DATAEXPORTED
                bResult = True
            Catch ex As Exception
                bResult = False
            End Try
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Unlike the other selectors, it always restores the directory and never sets an initial
    ''' folder.
    ''' </summary>
    Private Function SelectFileCSVToSave(ByVal strSuggestedFile As String) As String
        Dim openDlg As New System.Windows.Forms.SaveFileDialog()
        openDlg.FileName = strSuggestedFile
        openDlg.RestoreDirectory = True
        openDlg.Title = "NorveNix - Select CSV file to save"
        openDlg.Filter = "CSV files (*.csv)|*.csv"
        If openDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return openDlg.FileName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Both menu handlers work on the form's main grid, ultraGridData. The Excel import's header
    ''' styling depends on that.
    ''' </summary>
    Private Sub ImportFromMSExcelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFromMSExcelToolStripMenuItem.Click
        Me.ImportFromExcel(Me.ultraGridData)
    End Sub


    Private Sub ImportFromCSVFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportFromCSVFileToolStripMenuItem.Click
        Me.ImportFromCSV(Me.ultraGridData)
    End Sub

    ''' <summary>
    ''' Replaces the grid's data source with a new UltraDataSource built from the first worksheet.
    ''' Row 0 gives the column names, and each later row becomes a data row. Header cells are read
    ''' left to right until the first empty one. A name matching the part number or description
    ''' resource, ignoring case, becomes a column pinned to visible position 0 or 1. A name that
    ''' Utils.ParameterExist finds on m_objShape becomes a "Parameter" column. Any other name
    ''' becomes a "Custom" column keyed "\_CUSTOM_name\". Errors are shown in a message box.
    ''' </summary>
    Public Function ImportFromExcel(ByVal cGrid As UltraGrid) As Boolean
        Dim bResult As Boolean = False
        Dim strPath As String = Utils.SelectFileExcelToImport()
        Dim bFindPartNumber As Boolean = False
        Dim bFindDescription As Boolean = False
        Try
            If strPath <> "" Then
                'Read fields
                Dim input As UltraDataSource = cGrid.DataSource
                input.Dispose()
                input = New UltraDataSource()

                cGrid.DataSource = input
                ' Only Worksheets(0) is read; any other sheets are ignored.
                Dim packagedWorkbook As Infragistics.Documents.Excel.Workbook = Infragistics.Documents.Excel.Workbook.Load(strPath)
                Dim sheet As Worksheet = packagedWorkbook.Worksheets(0)
                Dim sRow As Integer = 0
                Dim sCol As Integer = 0
                bFindPartNumber = False
                bFindDescription = False
                'Gest column names
                For Each row As WorksheetRow In sheet.Rows
                    ' The first row the worksheet enumerates is treated as the header, and every
                    ' row after it as data.
                    If sRow = 0 Then
                        For Each cell As WorksheetCell In row.Cells
                            ' A null cell becomes empty, and names are trimmed, so " Qty " and
                            ' "Qty" produce the same column.
                            Dim strName As String = If(cell.Value Is Nothing, String.Empty, cell.Value.ToString.Trim)
                            If strName <> String.Empty Then
                                'Check for reserved names
                                Select Case strName.ToUpper
                                    Case My.Resources.SN_PARTNUMBER.ToUpper
                                        ' The IndexOf check stops a repeated part number header
                                        ' from adding the column twice. The flag is still set, so
                                        ' the fallback below is skipped.
                                        If input.Band.Columns.IndexOf("\" & My.Resources.SN_PARTNUMBER & "\") < 0 Then
                                            'Create part number column
                                            Dim col As Infragistics.Win.UltraWinDataSource.UltraDataColumn = input.Band.Columns.Add("\" & My.Resources.SN_PARTNUMBER & "\", GetType(String))
                                            ' Tag records the column's role: PartNumber,
                                            ' Description, Parameter or Custom.
                                            col.Tag = "PartNumber"
                                            col.ReadOnly = DefaultableBoolean.False
                                            col.AllowDBNull = DefaultableBoolean.True
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Caption = My.Resources.SN_PARTNUMBER
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Appearance.Image = My.Resources.BOMData
                                            ' VisiblePosition 0 shows the part number first,
                                            ' wherever it sat in the sheet. The column's index in
                                            ' the data source still follows the sheet order.
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.VisiblePosition = 0
                                        End If
                                        bFindPartNumber = True
                                    Case My.Resources.SN_DESCRIPTION.ToUpper
                                        If input.Band.Columns.IndexOf("\" & My.Resources.SN_DESCRIPTION & "\") < 0 Then
                                            'Create description column
                                            Dim col As Infragistics.Win.UltraWinDataSource.UltraDataColumn = input.Band.Columns.Add("\" & My.Resources.SN_DESCRIPTION & "\", GetType(String))
                                            col.ReadOnly = DefaultableBoolean.False
                                            col.AllowDBNull = DefaultableBoolean.True
                                            col.Tag = "Description"
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Caption = My.Resources.SN_DESCRIPTION
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Appearance.Image = My.Resources.BOMData
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.VisiblePosition = 1
                                        End If
                                        bFindDescription = True
                                    Case Else
                                        ' This branch handles header names that are neither
                                        ' reserved name. It checks whether the name is a parameter
                                        ' of m_objShape.
                                        If Utils.ParameterExist(m_objShape, strName) Then
                                            Dim col As Infragistics.Win.UltraWinDataSource.UltraDataColumn = input.Band.Columns.Add("\" & strName & "\", GetType(String))
                                            col.ReadOnly = DefaultableBoolean.False
                                            col.AllowDBNull = DefaultableBoolean.True
                                            col.Tag = "Parameter"
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & strName & "\").Header.Caption = strName
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & strName & "\").Header.Appearance.Image = My.Resources.Param
                                        Else
                                            'Add custom column to the grid
                                            Dim col As Infragistics.Win.UltraWinDataSource.UltraDataColumn = Nothing
                                            col = input.Band.Columns.Add("\_CUSTOM_" & strName & "\", GetType(String))
                                            col.ReadOnly = DefaultableBoolean.False
                                            col.AllowDBNull = DefaultableBoolean.True
                                            col.Tag = "Custom"
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & strName & "\").Header.Caption = strName
                                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & strName & "\").Header.Appearance.Image = My.Resources.BOMCustom
                                        End If
                                End Select
                            Else
                                ' The first blank header cell ends the header. Later sheet columns
                                ' get no data column, because data rows are read only up to the
                                ' column count.
                                Exit For
                            End If
                        Next
                    Else
                        ' On the first data row, a missing part number or description column is
                        ' appended after the sheet's columns but shown at position 0 or 1. Data is
                        ' filled by position, so these columns take values from the sheet columns
                        ' just past the header. For example, with the header "Qty, Weight", part
                        ' number becomes index 2 and description index 3, filled from cells C and
                        ' D of each data row.
                        If Not bFindPartNumber Then
                            Dim columnPartNumber As Infragistics.Win.UltraWinDataSource.UltraDataColumn = input.Band.Columns.Add("\" & My.Resources.SN_PARTNUMBER & "\")
                            columnPartNumber.Tag = "PartNumber"
                            columnPartNumber.ReadOnly = DefaultableBoolean.False
                            columnPartNumber.AllowDBNull = DefaultableBoolean.True
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Caption = My.Resources.SN_PARTNUMBER
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Appearance.Image = My.Resources.BOMData
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.VisiblePosition = 0
                            bFindPartNumber = True
                        End If
                        If Not bFindDescription Then
                            Dim colDesc As Infragistics.Win.UltraWinDataSource.UltraDataColumn = input.Band.Columns.Add("\" & My.Resources.SN_DESCRIPTION & "\", GetType(String))
                            colDesc.ReadOnly = DefaultableBoolean.False
                            colDesc.AllowDBNull = DefaultableBoolean.True
                            colDesc.Tag = "Description"
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Caption = My.Resources.SN_DESCRIPTION
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Appearance.Image = My.Resources.BOMData
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.VisiblePosition = 1
                            bFindDescription = True
                        End If
                        'Gest row content
                        sCol = 0
                        ' Adds a new data row for each sheet row after the header.
                        Dim rowdata As Infragistics.Win.UltraWinDataSource.UltraDataRow = input.Rows.Add()
                        ' Data cell n goes into column n by position, not by header name. This
                        ' matches because the header columns were added in sheet order. Only sCol
                        ' indexes the cells; i only counts the passes.
                        For i = 0 To input.Band.Columns.Count - 1
                            Dim valor = row.Cells(sCol).Value
                            If valor IsNot Nothing Then
                                Try
                                    ' If a cell value cannot be set, it is skipped, and that cell
                                    ' stays empty while the rest of the row still loads.
                                    rowdata.SetCellValue(sCol, valor)
                                Catch ex As Exception

                                End Try
                            End If
                            sCol = sCol + 1
                        Next
                    End If
                    ' Counts rows so that only the first enumerated row takes the header branch.
                    sRow = sRow + 1
                Next
            End If
            'Resize columns
            Try
                ' Only the first column of band 0 is auto-sized. This also runs when the user
                ' cancelled the file dialog, and a failure, for example when there are no columns,
                ' is ignored.
                Me.ultraGridData.DisplayLayout.Bands(0).Columns(0).PerformAutoResize()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message & vbCrLf & "Importing XLS file", "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Keeps the grid's columns and replaces only its rows. It skips the first line as a header,
    ''' splits each later line on commas with no quote handling, and puts field n into column n.
    ''' Extra fields are dropped, and a short line leaves the remaining cells empty. With columns A,
    ''' B, C, the line "x,y" gives A="x", B="y" and C empty, and in "x,y,z,w" the "w" is ignored.
    ''' Returns True once every line has been read.
    ''' </summary>
    Public Function ImportFromCSV(ByVal cGrid As UltraGrid) As Boolean
        Dim bResult As Boolean = False

        Dim strCSVFile As String = SelectFileCSVToImport()
        Try
            If strCSVFile <> "" Then
                'Import from scratch

                Dim ultdataSource As UltraDataSource = cGrid.DataSource
                ' The rows are cleared before the file is read. If reading fails, the grid is left
                ' empty or only partly filled.
                ultdataSource.Rows.Clear()

                Dim sr As StreamReader = Nothing
                Try

                    ' Encoding.Default matches ExportToCSV, so an exported file reads back the
                    ' same, except that its commas have already become periods.
                    sr = New StreamReader(strCSVFile, System.Text.Encoding.Default)
                    Dim delimiters As Char() = New Char() {","} ' You can add more....
                    ' The header line is discarded, and its names are not matched to columns. For
                    ' an empty file this returns Nothing, and the loop ends on its first read.
                    Dim line As String = sr.ReadLine ' Skip header
                    ' The loop ends after the read that returns Nothing. The If below skips that
                    ' last pass.
                    Do
                        line = sr.ReadLine
                        If Not line Is Nothing Then
                            ' A blank line still adds a row. Split returns one empty field, so
                            ' column 0 gets "".
                            Dim rowdata As Infragistics.Win.UltraWinDataSource.UltraDataRow = ultdataSource.Rows.Add()
                            ' Data separated by commas
                            Dim datos As String() = line.Split(delimiters, StringSplitOptions.None)
                            For index = 0 To ultdataSource.Band.Columns.Count - 1
                                If index <= datos.Length - 1 Then
                                    rowdata.SetCellValue(index, datos(index))
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                    Loop While Not line Is Nothing
                    sr.Close()
                    bResult = True
                Catch ex As Exception
                    bResult = False
                    ' Closes the reader on failure so the file is released before the message is
                    ' shown.
                    If sr IsNot Nothing Then sr.Close()
                    MessageBox.Show("Error: " & ex.Message & vbCrLf & "Importing CSV file", "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try


            End If


        Catch ex As Exception
            ' The outer Catch covers failures before the reader is opened, such as a DataSource
            ' that is not an UltraDataSource.
            MessageBox.Show("Error: " & ex.Message & vbCrLf & "Importing CSV file", "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' The filter offers both *.csv and *.txt. Either type is split on commas in the same way.
    ''' </summary>
    Private Function SelectFileCSVToImport() As String
        Dim openDlg As OpenFileDialog
        openDlg = New OpenFileDialog()
        openDlg.RestoreDirectory = True
        openDlg.Title = "NorveNix - Select CSV file to import"
        openDlg.Filter = "CSV Text files (*.csv)|*.csv|(*.txt)|*.txt"
        If openDlg.ShowDialog() = DialogResult.OK Then
            Return openDlg.FileName
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Resets GridExcelFields to five fixed, non-sortable text columns: field name (read-only and
    ''' shaded), folder, file, sheet and cell. It removes every row, then sizes the columns through
    ''' ResizeExcelGridColumns.
    ''' </summary>
    Private Sub initExcelDataGrid()
        With Me.GridExcelFields
            .Columns.Clear()
            ' Setting ColumnCount after Clear creates the five columns. The indexes 0 to 4 used
            ' below depend on this count.
            .ColumnCount = 5
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            'Column and rows settings for a better appearance
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' EditOnEnter starts editing as soon as a cell gets focus, so the user can type a
            ' value without double-clicking first.
            .EditMode = DataGridViewEditMode.EditOnEnter

            'Set column names
            .Columns(0).ReadOnly = True
            .Columns(0).Name = My.Resources.SN_FIELDNAME
            .Columns(1).Name = My.Resources.SN_FOLDER
            .Columns(2).Name = My.Resources.SN_FILE
            .Columns(3).Name = My.Resources.SN_SHEET
            .Columns(4).Name = My.Resources.SN_CELL

            .Rows.Clear()

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            ' This call also hides btnSelectFile, as ResizeExcelGridColumns always does.
            Me.ResizeExcelGridColumns()
            .ClearSelection()
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Splits the grid width into eighths: 1 for field name, 3 for folder, 2 for file, and 1 each
    ''' for sheet and cell. At width 800, i is 100 and the widths are 100, 300, 200, 100 and 100,
    ''' totalling 800. Width / 8 is a Double that is rounded when stored in i, so at width 805 the
    ''' value 100.625 becomes 101 and the columns total 808.
    ''' </summary>
    Private Sub ResizeExcelGridColumns()
        ' Hides btnSelectFile every time the columns are sized, including from initExcelDataGrid.
        Me.btnSelectFile.Visible = False
        With Me.GridExcelFields
            Dim i As Integer = .Width / 8
            .Columns(0).Width = i
            .Columns(1).Width = i * 3
            .Columns(2).Width = i * 2
            .Columns(3).Width = i
            .Columns(4).Width = i
        End With
    End Sub


End Class
End Namespace
