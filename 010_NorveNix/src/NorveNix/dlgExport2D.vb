' Exports the sheets of a CAD drawing document to DWG, DXF or PDF files once for each row of a
' parametric grid, and can tile the sheets of a row into a single DXF or DWG file. Each option
' control writes its value straight into a per-format registry section named "DlgExport" plus the
' format's list index. The export does not read the controls: it reads those sections back into
' ExportSetting objects. StartExportProcess opens the drawing and, for each grid row, drives the
' stored element to that row, updates the drawing, exports every selected sheet in every checked
' format under a unique name, and hands the files gathered in a temporary folder to
' joinSheetFiles. ParamGrid, ParametricShape and ParametricIZElement must all be assigned before
' Export is pressed, because the export loop uses each of them.
#Region "Namespace"
Imports interop                                 'IRONCAD TYPE LIBRARY
Imports WW.Cad.IO                               'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Math                                 'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Cad.Model                            'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Cad.Drawing                          'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Cad.Model.Tables                     'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Cad.Model.Objects                    'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports WW.Cad.Model.Entities                   'IMPORTED LIBRARY FOR READING AND WRITEING DXF-DWG
Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinEditors        'INFRAGISTICS -> TO MANAGE "COMBOBOX" ECC.
Imports Infragistics.Win.UltraWinGrid           'INFRAGISTICS -> TO MANAGE "GRID" STRUCTURE
Imports Infragistics.Documents.Excel            'INFRAGISTICS -> TO EXPORT GRID IN SHEETS EXCEL
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Win.UltraWinDataSource
#End Region

Namespace NorveNix
Public Class dlgExport2D

#Region "Members"
    ''' <summary>
    ''' getDialogSettings raises this while it loads stored values into the controls. Every change
    ''' handler checks it, so the values being loaded are not written straight back to the registry.
    ''' </summary>
    Private m_bDontUpdate As Boolean
    ''' <summary>
    ''' When this is True, StartExportProcess returns at the top of the next grid row. That return
    ''' also skips the silent close of the opened document at the end of that method.
    ''' </summary>
    Private m_bStopRequest As Boolean
    ''' <summary>
    ''' True from the start of StartExportProcess until btnExport_Click restores the controls.
    ''' btnCancel_Click uses it to choose between asking to stop the export and simply closing the
    ''' dialog.
    ''' </summary>
    Private m_bInElaboration As Boolean
    ''' <summary>
    ''' Cancel sets this after the user confirms. The export loops read it right after
    ''' Application.DoEvents. The sheet loop stops and the join step for the current row still runs.
    ''' The row loop then stops at its next check, after driving the next row's element, and the
    ''' document is still closed.
    ''' </summary>
    Private m_bProcessInterrupted As Boolean

    ' CLASS FOR GRID TO MANAGE DATAS
    Private m_cGrid As UltraGrid
    ''' <summary>
    ''' Passed to Utils.UpdatePROActivePartByRow together with the grid's data source and a row
    ''' index, once for every row before that row's sheets are exported.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Its Application opens the drawing. Its BOM part number, read after each row update, becomes
    ''' the base name of every file exported for that row. Its element type decides whether it is
    ''' read through the assembly interface or the part interface.
    ''' </summary>
    Private m_cIZElement As ICApiIronCAD.IZElement

    ' STRUCTURE OF EXPORT SETTINGS
    Private Class ExportSetting
        ''' <summary>
        ''' An ExportSetting holds one format's options as read from the registry by
        ''' getExportSettings. btnExport_Click builds one per list entry, in list order, and
        ''' StartExportProcess acts only on those whose Enabled flag is set. m_iType is the numeric
        ''' code handed unchanged to ExportSheet.
        ''' </summary>
        Private m_iType As Integer
        ''' <summary>
        ''' Placed in file names between parentheses, e.g. "(R14)". The DWG and DXF entries of the
        ''' same release share it, so only the extension tells their files apart.
        ''' </summary>
        Private m_strTypeName As String
        ''' <summary>
        ''' The first three characters of the list text, e.g. "DWG" from "DWG R2000". It ends every
        ''' exported file name and selects the branch in joinSheetFiles.
        ''' </summary>
        Private m_strExtension As String
        Private m_bEnabled As Boolean
        ''' <summary>
        ''' 1 for fast, 2 for precise, -1 for "as sheet". StartExportProcess turns these into curve
        ''' representation 0, 1 or the sheet's own default curve type.
        ''' </summary>
        Private m_iCurveType As Integer
        Private m_bIgnoreScale As Boolean
        Private m_bUseICPrefix As Boolean
        Private m_bExportColors As Boolean
        Private m_bExportInLayers As Boolean
        Private m_bAllSheets As Boolean
        ''' <summary>
        ''' Comma-separated sheet numbers and inclusive ranges, e.g. "1,3-5". It is consulted only
        ''' when m_bAllSheets is False.
        ''' </summary>
        Private m_strSheets As String
        Private m_bUseTheSameFolder As Boolean
        Private m_bJoinSheets As Boolean
        Private m_strFolderName As String
        ''' <summary>
        ''' Assigned during the export, and only when m_bJoinSheets is set, to a per-format folder
        ''' under the system temporary path. joinSheetFiles reads every file in it.
        ''' </summary>
        Private m_strTempFolder As String
        ''' <summary>
        ''' Pixel density given to the export control for every format, although the dialog shows
        ''' its text box only for PDF.
        ''' </summary>
        Private m_iDPI As Integer
        ''' <summary>
        ''' Join layout chosen in ComboFixed. 0 makes m_iJoinRowCol a number of rows; any other
        ''' value makes it the number of files per row.
        ''' </summary>
        Private m_bJoinMode As Integer
        Private m_iJoinRowCol As Integer
        ''' <summary>
        ''' When set, each exported sheet is moved rather than copied into the temporary folder.
        ''' Only the joined file, or a lone sheet moved back, then stays in the destination.
        ''' </summary>
        Private m_bExportOnlyJoinedFile As Boolean
        Private m_bScaleBasedOnScale As Boolean
        ''' <summary>
        ''' Read from the "Scale" key, which txtScale saves through Val. So "2.5" is kept as 2.5,
        ''' while "0,5" is stored as 0.
        ''' </summary>
        Private m_dScale As Double

#Region "Properties"
        Public Property Type() As Integer
            Get
                Return m_iType
            End Get
            Set(ByVal value As Integer)
                m_iType = value
            End Set
        End Property

        Public Property TypeName() As String
            Get
                Return m_strTypeName
            End Get
            Set(ByVal value As String)
                m_strTypeName = value
            End Set
        End Property

        Public Property JoinMode() As Integer
            Get
                Return m_bJoinMode
            End Get
            Set(ByVal value As Integer)
                m_bJoinMode = value
            End Set
        End Property

        Public Property JoinRowCol() As Integer
            Get
                Return m_iJoinRowCol
            End Get
            Set(ByVal value As Integer)
                m_iJoinRowCol = value
            End Set
        End Property

        Public Property ScaleBasedOnViewScale() As Boolean
            Get
                Return m_bScaleBasedOnScale
            End Get
            Set(ByVal value As Boolean)
                m_bScaleBasedOnScale = value
            End Set
        End Property

        Public Property ExportOnlyJoinedFile() As Boolean
            Get
                Return m_bExportOnlyJoinedFile
            End Get
            Set(ByVal value As Boolean)
                m_bExportOnlyJoinedFile = value
            End Set
        End Property


        Public Property FileExtension() As String
            Get
                Return m_strExtension
            End Get
            Set(ByVal value As String)
                m_strExtension = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return m_bEnabled
            End Get
            Set(ByVal value As Boolean)
                m_bEnabled = value
            End Set
        End Property

        Public Property JoinSheets() As Boolean
            Get
                Return m_bJoinSheets
            End Get
            Set(ByVal value As Boolean)
                m_bJoinSheets = value
            End Set
        End Property

        Public Property CurveType() As Integer
            Get
                Return m_iCurveType
            End Get
            Set(ByVal value As Integer)
                m_iCurveType = value
            End Set
        End Property

        Public Property IgnoreScale() As Boolean
            Get
                Return m_bIgnoreScale
            End Get
            Set(ByVal value As Boolean)
                m_bIgnoreScale = value
            End Set
        End Property

        Public Property UseICPrefix() As Boolean
            Get
                Return m_bUseICPrefix
            End Get
            Set(ByVal value As Boolean)
                m_bUseICPrefix = value
            End Set
        End Property

        Public Property ExportColors() As Boolean
            Get
                Return m_bExportColors
            End Get
            Set(ByVal value As Boolean)
                m_bExportColors = value
            End Set
        End Property

        Public Property ExportInLayers() As Boolean
            Get
                Return m_bExportInLayers
            End Get
            Set(ByVal value As Boolean)
                m_bExportInLayers = value
            End Set
        End Property

        Public Property ExportAllSheets() As Boolean
            Get
                Return m_bAllSheets
            End Get
            Set(ByVal value As Boolean)
                m_bAllSheets = value
            End Set
        End Property

        Public Property ExportInTheSameFolder() As Boolean
            Get
                Return m_bUseTheSameFolder
            End Get
            Set(ByVal value As Boolean)
                m_bUseTheSameFolder = value
            End Set
        End Property

        Public Property FolderName() As String
            Get
                Return m_strFolderName
            End Get
            Set(ByVal value As String)
                m_strFolderName = value
            End Set
        End Property

        Public Property TEMPFolder() As String
            Get
                Return m_strTempFolder
            End Get
            Set(ByVal value As String)
                m_strTempFolder = value
            End Set
        End Property

        Public Property SheetsToExport() As String
            Get
                Return m_strSheets
            End Get
            Set(ByVal value As String)
                m_strSheets = value
            End Set
        End Property

        Public Property DPI() As Integer
            Get
                Return m_iDPI
            End Get
            Set(ByVal value As Integer)
                m_iDPI = value
            End Set
        End Property


        Public Property Scale() As Double
            Get
                Return m_dScale
            End Get
            Set(ByVal value As Double)
                m_dScale = value
            End Set
        End Property
#End Region

    End Class
#End Region

#Region "Properties"
    ''' <summary>
    ''' Must be set before export. Its row count is both the progress bar maximum and the number of
    ''' export passes, and its DataSource is cast to an UltraDataSource for the per-row update.
    ''' </summary>
    Public WriteOnly Property ParamGrid() As UltraGrid
        Set(ByVal value As UltraGrid)
            ' SAVE POINTER OF GRID
            m_cGrid = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only to be handed to Utils.UpdatePROActivePartByRow for each row.
    ''' </summary>
    Public WriteOnly Property ParametricShape() As Object
        Set(ByVal value As Object)
            m_objShape = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before export, because the export opens the drawing through this element's
    ''' Application and names files after its BOM part number.
    ''' </summary>
    Public WriteOnly Property ParametricIZElement() As ICApiIronCAD.IZElement
        Set(ByVal value As ICApiIronCAD.IZElement)
            m_cIZElement = value
        End Set
    End Property
#End Region

#Region "Events Management"
    ' DIALOG LOADED
    Private Sub dlgExport2D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the saved window position and pulls it back onto the primary screen. Then it
        ' fills the format list and loads the first format's stored options.
        Dim cRectScreen As System.Drawing.Rectangle

        ' Val turns the stored text into a number. The default is the current value, so on first
        ' use the designer position is kept.
        Me.Top = Val(GetSetting("IronPROXT-IPROExport2D", "DialogExport", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-IPROExport2D", "DialogExport", "Left", CStr(Me.Left)))

        ' A left edge past the screen width moves to half the width; e.g. 2500 on a 1920-pixel
        ' screen becomes 960. The top edge follows the same rule against the height.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' Coordinates to the left of or above the primary screen's origin are clamped to that
        ' origin.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            cRectScreen = My.Computer.Screen.Bounds
            Me.Left = cRectScreen.X
        End If

        If Me.Top < My.Computer.Screen.Bounds.Y Then
            cRectScreen = My.Computer.Screen.Bounds
            Me.Top = cRectScreen.Y
        End If

        ' Loads index 0's stored options into the shared controls, matching the first list entry
        ' and first tab that populateListFormat sets up.
        populateListFormat()
        getDialogSettings(0)
    End Sub

    Private Sub dlgExport2D_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Writes 0 to the add-in start flag before saving the position. The empty Catch swallows
        ' any registry error, so closing the dialog cannot fail here.
        Try
            'SAVE SETTING FOR THIS DIALOG
            SetOkToStopIPROAddin(0)
            SaveSetting("IronPROXT-IPROExport2D", "DialogExport", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-IPROExport2D", "DialogExport", "Left", CStr(Me.Left))

        Catch Ex As Exception

        End Try
    End Sub
#End Region

#Region "Button Management"
    ' USER PRESS "EXPORT" BUTTON
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' When the path is empty, or the file no longer exists, the click does nothing and shows
        ' no message.
        If txtICDFile.Text <> "" Then

            ' TEST THAT THE FILE EXISTS
            If My.Computer.FileSystem.FileExists(txtICDFile.Text) = False Then
                Exit Sub
            End If

            ' Every list entry gets a snapshot, checked or not, so an index into the array equals
            ' the list index. Unchecked entries carry Enabled False and are skipped by the export.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.Cursor = Cursors.WaitCursor

            ' CREATE ARRAY OF SETTINGS  -> TO DEFINE ALL DRAWING STYLE REQUESTED
            Dim cArrExportOpt As New ArrayList

            ' FILL THE ARRAY
            For iCont As Integer = 0 To ListFormat.Items.Count - 1

                ' GET SAVED SETTINGS OF THE FORMAT
                Dim cExportOpt As ExportSetting = (getExportSettings(iCont))

                ' ADD TO LIST
                cArrExportOpt.Add(cExportOpt)

            Next

            ' The bar advances once per grid row, so its maximum is the row count.
            tsProgressBar.Visible = True
            tsProgressBar.Maximum = m_cGrid.Rows.Count
            btnExport.Enabled = False

            ' START EXPORT PROCESS
            StartExportProcess(cArrExportOpt)

            tsProgressBar.Visible = False

            ' These restorations also run when StartExportProcess returns early, e.g. after the
            ' drawing fails to open. The dialog then closes in every case.
            m_bInElaboration = False
            btnExport.Enabled = True
            btnSelectDrawing.Enabled = True
            TabFormat.Enabled = True

            System.Windows.Forms.Cursor.Current = Cursors.Default
            Me.Cursor = Cursors.Default

            ' Closing raises FormClosed, which saves the window position and resets the add-in
            ' flag.
            Me.Close()

        End If
    End Sub

    ' USER PRESS "INFO" BUTTON
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cIPROLic As New IPROMain.IPROLic
        ' SHOW INFORMATIONS
        cIPROLic.showInformations(GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cIPROLic = Nothing
    End Sub

    ' USER PRESS "CANCEL" BUTTON
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim strTitleMsg As String

        ' During an export this click can run only because the export loops call
        ' Application.DoEvents. Confirming sets m_bProcessInterrupted instead of closing, and the
        ' export stops at its next check.
        If m_bInElaboration Then
            strTitleMsg = My.Resources.SN_STOPEXPORT
            ' IF USER PRESS YES REQUEST STOP PROCESS....
            If MessageBox.Show(strTitleMsg, "NorveNix", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                m_bProcessInterrupted = True
            End If
        Else
            Me.Close()
        End If
    End Sub

    ' SELECT DRAWING FILE TO INSERT
    Private Sub btnSelectDrawing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDrawing.Click
        Dim strFile As String

        strFile = SelectICDFileToImport()

        ' An empty string means the file dialog was cancelled, so the previous path stays. Export
        ' is switched on only when at least one format is checked; this handler never switches it
        ' off.
        If strFile <> "" Then
            txtICDFile.Text = strFile

            For iCont As Integer = 0 To ListFormat.Items.Count - 1
                If ListFormat.GetItemCheckState(iCont) = CheckState.Checked Then
                    btnExport.Enabled = True
                    Exit For
                End If
            Next
        End If
    End Sub

    ' SELECT APPLICATION FILE TO IMPORT
    Private Function SelectICDFileToImport() As String
        ' Returns the chosen full path, or "" when the dialog is not confirmed. The caller treats
        ' "" as no selection.
        Dim cFileDialog As New OpenFileDialog
        Dim dialogRes As DialogResult

        'SETTING
        cFileDialog.RestoreDirectory = True
        cFileDialog.Title = "NorveNix - Select ICD file to elaborate"

        ' SET FILTER TO DRAWING FILES ONLY
        cFileDialog.Filter = "IronCAD Drawing files (*.icd)|*.icd"

        ' SHOW DIALOG
        dialogRes = cFileDialog.ShowDialog()

        ' TEST RESULT
        If dialogRes = DialogResult.OK Then
            Return (cFileDialog.FileName)
        Else
            Return ("")
        End If
    End Function

#End Region

#Region "Change Index Management"
    ' CHANGE INDEX OF LISTFORMAT
    Private Sub ListFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFormat.SelectedIndexChanged
        ' SELECT LIST ELEMENT
        getDialogSettings(ListFormat.SelectedIndex)
        ' The tab handler copies the tab index back into the list, which keeps the list entry and
        ' the tab page on the same format.
        TabFormat.SelectedIndex = ListFormat.SelectedIndex

        ' CHECK FORMAT
        If ListFormat.SelectedItem = "PDF" Then
            ToggleExportColor.Visible = False
            ToggleIgnoreScale.Visible = False
            ToggleUseICPrefix.Visible = False
            txtDPI.Visible = True
            lblDPI.Visible = True
            GrpExportOnViewScale.Enabled = False
        Else
            ToggleExportColor.Visible = True
            ToggleIgnoreScale.Visible = True
            ToggleUseICPrefix.Visible = True
            txtDPI.Visible = False
            lblDPI.Visible = False
            GrpExportOnViewScale.Enabled = True
        End If

        ' The Export button state is recomputed here. It is enabled only when a checked format
        ' exists and the chosen drawing file exists. The loop stops at the first checked entry
        ' either way.
        btnExport.Enabled = False

        For iCont As Integer = 0 To ListFormat.Items.Count - 1
            If ListFormat.GetItemCheckState(iCont) = CheckState.Checked Then
                If txtICDFile.Text <> "" Then
                    If My.Computer.FileSystem.FileExists(txtICDFile.Text) Then
                        btnExport.Enabled = True
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    ' CHANGE INDEX OF TABFORMAT
    Private Sub TabFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabFormat.SelectedIndexChanged
        ' GET SELECTED PAGE
        ListFormat.SelectedIndex = TabFormat.SelectedIndex
    End Sub

#End Region

#Region "Change SETTINGS MANAGEMENT"
    ' UPDATE PARAMETER CURVE TYPE
    Private Sub OptCurveFast_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptCurveFast.CheckedChanged, OptCurvePrecise.CheckedChanged
        ' All three curve option states are written together, under the section of the currently
        ' selected format. getExportSettings reads them back in order and lets a later True
        ' override an earlier one.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType0", Val(OptCurveFast.Checked))
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType1", Val(OptCurvePrecise.Checked))
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "TCurveType2", Val(OptCurveAsSheet.Checked))
        End If
    End Sub

    ' UPDATE EXPORT ALL SHEETS OPTION
    Private Sub OptAllSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptAllSheets.CheckedChanged, OptSheetNumbers.CheckedChanged
        ' ReadOnly is updated even while loading, so the sheet box follows the loaded choice. The
        ' typed numbers matter only when the sheet-number option is chosen.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OptSheet0", Val(OptAllSheets.Checked))
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OptSheet1", Val(OptSheetNumbers.Checked))
        End If

        If OptAllSheets.Checked = True Then
            txtSheets.ReadOnly = True
        Else
            txtSheets.ReadOnly = False
        End If
    End Sub

    ' UPDATE DPI SETTINGS (EXPORT 2D PDF MODE)
    Private Sub txtDPI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDPI.TextChanged
        ' Stored exactly as typed. Readers pass it through Val, so "150" is read as 150, and text
        ' that has no leading digits is read as 0.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "DPI", txtDPI.Text)
        End If
    End Sub

    ' UPDATE SHEET JOIN OPTION
    Private Sub ToggleJoinSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleJoinSheets.CheckedChanged
        ' The join layout controls are visible only while joining is on. Switching joining off
        ' also clears "export only joined", whose own handler then stores False unless settings
        ' are being loaded.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ToggleJoin", Val(ToggleJoinSheets.Checked))
        End If

        lblFixed.Visible = ToggleJoinSheets.Checked
        ComboFixed.Visible = ToggleJoinSheets.Checked
        UpDownFixed.Visible = ToggleJoinSheets.Checked

        ToggleExportOnlyJoined.Enabled = ToggleJoinSheets.Checked
        If ToggleJoinSheets.Checked = False Then
            ToggleExportOnlyJoined.Checked = False
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR EXPORT SINGLE FILE 
    Private Sub ToggleExportOnlyJoined_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportOnlyJoined.CheckedChanged
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportOnlyJoined", Val(ToggleExportOnlyJoined.Checked))
        End If
    End Sub

    ' UPDATE JOIN OPTION MODE
    Private Sub ComboFixed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFixed.SelectedIndexChanged
        ' The combo index is stored as JoinMode. 0 means the up-down value counts rows of the
        ' joined layout; any other index means it counts files per row.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "JoinMode", CStr(ComboFixed.SelectedIndex))
        End If
    End Sub

    ' UPDATE JOIN FIXED VALUE
    Private Sub UpDownFixed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpDownFixed.ValueChanged
        ' Stored as JoinFixedRowsCols, which joinSheetFiles receives as the row or column count.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "JoinFixedRowsCols", CStr(UpDownFixed.Value))
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR IGNORE INTERNAL SCALE
    Private Sub ToggleIgnoreScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleIgnoreScale.CheckedChanged
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "IgnoreScale", Val(ToggleIgnoreScale.Checked))
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR USING IC PREFIX (IF IT EXIST)
    Private Sub ToggleUseICPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleUseICPrefix.CheckedChanged
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "UseICPrefix", Val(ToggleUseICPrefix.Checked))
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR EXPORT COLOR
    Private Sub ToggleExportColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportColor.CheckedChanged
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportColor", Val(ToggleExportColor.Checked))
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR EXPORT IN LAYER FORMAT 
    Private Sub ToggleExportlayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "ExportLayer", Val(ToggleExportColor.Checked))
        End If
    End Sub

    ' UPDATE SHEET LIST TO EXPORT
    Private Sub txtSheets_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSheets.TextChanged
        ' The sheet list is stored as typed, e.g. "1,3-5". StartExportProcess parses it again for
        ' each sheet of each row.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "Sheets", txtSheets.Text)
        End If
    End Sub

    ' UPDATE DIRECTORY OF DESTINATION FILE
    Private Sub txtDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDir.TextChanged
        ' An empty folder is never stored. Clearing the box therefore keeps the last saved folder
        ' in the registry, and the export still writes there.
        If m_bDontUpdate = False Then
            If txtDir.Text <> "" Then
                SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "OutputDir", txtDir.Text)
            End If
        End If
    End Sub

    ' UPDATE TOGGLE OPTION FOR SAVING IN SAME DESTINATION OF NATIVE FILE
    Private Sub ToggleKeepInNativeFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleKeepInNativeFolder.CheckedChanged
        ' With the native-folder option on, the folder controls are disabled and the export writes
        ' next to the drawing file instead of the stored folder.
        If ToggleKeepInNativeFolder.Checked Then
            txtDir.Enabled = False
            BtnBrowse.Enabled = False
        Else
            txtDir.Enabled = True
            BtnBrowse.Enabled = True
        End If

        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "UseOutputDir", Val(ToggleKeepInNativeFolder.Checked))
        End If
    End Sub

    ' SELECT DESTINATION FOLDER
    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        ' Assigning txtDir.Text raises txtDir_TextChanged, which stores the folder for the
        ' selected format.
        Dim strDir As String
        FolderBrowserDialog.Description = My.Resources.SN_EXPORTFOLDER
        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' GET FOLDER
            strDir = FolderBrowserDialog.SelectedPath
            If strDir <> "" Then
                ' SET FOLDER STRING
                txtDir.Text = strDir
            End If
        End If
    End Sub

    ' SET AS EXPORT BASE ON SELECTED SCALE
    Private Sub ToggleExportBasedOnVScale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportBasedOnVScale.CheckedChanged
        ' The scale inputs can be used only while the toggle is on. The stored scale value is kept
        ' either way.
        lblScale.Enabled = ToggleExportBasedOnVScale.Checked
        txtScale.Enabled = ToggleExportBasedOnVScale.Checked
        lblNoteScale.Enabled = ToggleExportBasedOnVScale.Checked
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "BasedOnVScale", Val(ToggleExportBasedOnVScale.Checked))
        End If
    End Sub

    ' SET VIEW SCALE
    Private Sub txtScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScale.TextChanged
        ' Val keeps only the leading number. "2.5" is saved as 2.5, "1:50" as 1 and "0,5" as 0,
        ' because Val reads only a period as the decimal separator.
        If m_bDontUpdate = False Then
            SaveSetting("IronPROXT-IPROExport2D", "DlgExport" & ListFormat.SelectedIndex, "Scale", Val(txtScale.Text))
        End If
    End Sub
#End Region

#Region "Methods"
    ' FILL LIST WITH FORMAT LIST
    Private Sub populateListFormat()
        ' The item order fixes each format's index. That index is both the registry section suffix
        ' and the case chosen in getExportSettings, so the tab pages below must follow the same
        ' order.
        ListFormat.Items.Add("DWG R13")
        ListFormat.Items.Add("DWG R14")
        ListFormat.Items.Add("DWG R2000")
        ListFormat.Items.Add("DXF R13")
        ListFormat.Items.Add("DXF R14")
        ListFormat.Items.Add("DXF R2000")
        ListFormat.Items.Add("PDF")

        ' The list is filled first: the first tab added selects index 0, whose handler selects that list item.
        TabFormat.TabPages.Clear()
        TabFormat.TabPages.Add("DWG R13")
        TabFormat.TabPages.Add("DWG R14")
        TabFormat.TabPages.Add("DWG R2000")
        TabFormat.TabPages.Add("DXF R13")
        TabFormat.TabPages.Add("DXF R14")
        TabFormat.TabPages.Add("DXF R2000")
        TabFormat.TabPages.Add("PDF")

        ' Check states come from the keys Type0 to Type6 in the shared "DlgExport" section, with
        ' "0" as the default. A value CBool cannot convert throws and ends the Try, so the later
        ' entries stay unchecked.
        Try
            ' GET SETTING OF EXPORT TYPE
            ListFormat.SetItemChecked(0, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type0", "0")))
            ListFormat.SetItemChecked(1, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type1", "0")))
            ListFormat.SetItemChecked(2, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type2", "0")))
            ListFormat.SetItemChecked(3, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type3", "0")))
            ListFormat.SetItemChecked(4, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type4", "0")))
            ListFormat.SetItemChecked(5, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type5", "0")))
            ListFormat.SetItemChecked(6, CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport", "Type6", "0")))

        Catch ex As Exception

        End Try
    End Sub

    ' GET ALL DIALOG SETTINGS
    Private Sub getDialogSettings(ByVal iindex As Integer)
        ' Loads one format's stored options into the controls that all formats share. The defaults
        ' are C:\Temp as the folder, 80 DPI, fast curves, all sheets, no joining, a join count of
        ' 1 and a scale of 1. Any exception ends the Try, and every later control keeps the value
        ' it had before.
        Try
            ' Raised before the first assignment and cleared after the Try. Handlers fired by
            ' these assignments therefore do not save, and a failed read still re-enables saving.
            m_bDontUpdate = True

            txtDir.Text = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            ToggleKeepInNativeFolder.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseOutputDir", "0")))

            ToggleExportColor.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportColor", "0")))
            ToggleIgnoreScale.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "IgnoreScale", "0")))
            ToggleUseICPrefix.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseICPrefix", "0")))
            txtDPI.Text = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "DPI", "80"))

            OptCurveFast.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType0", "1")))
            OptCurvePrecise.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType1", "0")))
            OptCurveAsSheet.Checked = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType2", "0")))

            ' These Boolean keys are assigned straight from the string, so VB converts "1", "0",
            ' "True" or "False" implicitly. Any other text throws.
            OptAllSheets.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet0", "1")
            OptSheetNumbers.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet1", "0")
            txtSheets.Text = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Sheets", "")

            ToggleJoinSheets.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ToggleJoin", "0")
            ToggleExportOnlyJoined.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportOnlyJoined", "0")
            ComboFixed.SelectedIndex = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinMode", "0"))
            UpDownFixed.Value = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinFixedRowsCols", "1"))

            ToggleExportBasedOnVScale.Checked = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "BasedOnVScale", "0")
            txtScale.Text = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Scale", "1"))

        Catch ex As Exception

        End Try
        m_bDontUpdate = False
    End Sub

    ' GET ALL EXPORT SETTINGS
    Private Function getExportSettings(ByVal iindex As Integer) As ExportSetting
        ' Builds the snapshot from the registry, not from the controls, so only values already
        ' saved by the change handlers reach the export. Enabled comes from the list entry's check
        ' state.
        Dim cExportOpt As New ExportSetting()

        ' SET UP SETTING OF TYPE
        ' ---------------------------------------------------------------------------------
        cExportOpt.Enabled = ListFormat.GetItemCheckState(iindex)
        ' The first three characters of the item text become the extension; e.g. "DXF R14" gives
        ' "DXF", and "PDF" stays "PDF".
        cExportOpt.FileExtension = ListFormat.Items(iindex).ToString.Substring(0, 3)

        ' The list index picks the numeric code passed to ExportSheet and the name used in file
        ' names. An index outside 0 to 6 leaves both at their defaults.
        Select Case iindex
            Case Is = 0
                cExportOpt.Type = 5
                cExportOpt.TypeName = "R13"
            Case Is = 1
                cExportOpt.Type = 7
                cExportOpt.TypeName = "R14"
            Case Is = 2
                cExportOpt.Type = 17
                cExportOpt.TypeName = "R2000"
            Case Is = 3
                cExportOpt.Type = 6
                cExportOpt.TypeName = "R13"
            Case Is = 4
                cExportOpt.Type = 8
                cExportOpt.TypeName = "R14"
            Case Is = 5
                cExportOpt.Type = 18
                cExportOpt.TypeName = "R2000"
            Case Is = 6
                cExportOpt.Type = 19
                cExportOpt.TypeName = "PDF"
        End Select

        ' A value that cannot be converted ends the Try. The property being read and every later
        ' property then keep their defaults.
        Try
            cExportOpt.FolderName = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OutputDir", "C:\Temp")
            cExportOpt.ExportInTheSameFolder = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseOutputDir", "0")))
            cExportOpt.ExportColors = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportColor", "0")))
            cExportOpt.ExportInLayers = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportLayer", "0")))
            cExportOpt.IgnoreScale = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "IgnoreScale", "0")))
            cExportOpt.UseICPrefix = CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "UseICPrefix", "0")))
            cExportOpt.DPI = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "DPI", "80"))

            ' Only OptSheet0 decides between exporting all sheets and using the sheet list.
            cExportOpt.ExportAllSheets = CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "OptSheet0", "1"))
            cExportOpt.SheetsToExport = GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Sheets", "")

            cExportOpt.JoinSheets = CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ToggleJoin", "0"))
            cExportOpt.JoinMode = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinMode", "0"))
            cExportOpt.ExportOnlyJoinedFile = CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "ExportOnlyJoined", "0"))
            cExportOpt.JoinRowCol = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "JoinFixedRowsCols", "1"))

            ' Only Fast defaults to 1, as in getDialogSettings, and a later line overrides an earlier one. AsSheet
            ' wins over Precise, and Precise wins over Fast. StartExportProcess maps the result to
            ' the curve representation.
            If CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType0", "1"))) Then cExportOpt.CurveType = 1
            If CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType1", "0"))) Then cExportOpt.CurveType = 2
            If CBool(Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "TCurveType2", "0"))) Then cExportOpt.CurveType = -1


            cExportOpt.ScaleBasedOnViewScale = CBool(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "BasedOnVScale", "0"))
            cExportOpt.Scale = Val(GetSetting("IronPROXT-IPROExport2D", "DlgExport" & iindex, "Scale", "1"))

        Catch ex As Exception

        End Try

        Return cExportOpt
    End Function

    ' DEFINE GRID
    Private Sub initListToExport(ByVal cLview As ListView)
        ' The single column spans the list width minus 10 pixels.
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        Dim lenPath As Long = cLview.Width - 10
        cLview.Columns(0).Width = lenPath
    End Sub

    ' DEFINE GRID
    Private Sub initListExported(ByVal cLview As ListView)
        cLview.Columns.Clear()
        cLview.Columns.Add(My.Resources.SN_PATH)
        cLview.Columns.Add(My.Resources.SN_SHEET)
        cLview.Columns.Add(My.Resources.SN_FORMAT)
        cLview.Columns.Add(My.Resources.SN_STATUS)

        ' The width is split into tenths. A 500-pixel list gives 40 per tenth, so path, sheet,
        ' format and status get 240, 80, 40 and 40.
        Dim lenName As Long = (cLview.Width / 10) - 10
        cLview.Columns(0).Width = lenName * 6
        cLview.Columns(1).Width = lenName * 2
        cLview.Columns(2).Width = lenName * 1
        cLview.Columns(3).Width = lenName * 1
    End Sub

    ' GET APPLICATION FOLDER
    Public Function GetAppFolder() As String
        ' Opens the three nested subkeys under HKEY_CURRENT_USER\Software one level at a time,
        ' closing each parent as it goes, and reads ApplDir from the innermost.
        Dim cRegKey As Microsoft.Win32.RegistryKey
        Dim strDirApp As String = Nothing

        cRegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        If Not (cRegKey Is Nothing) Then
            Dim cRegParent As Microsoft.Win32.RegistryKey = cRegKey
            cRegKey = cRegParent.OpenSubKey("Prirevo")
            cRegParent.Close()
            If Not (cRegKey Is Nothing) Then
                cRegParent = cRegKey
                cRegKey = cRegParent.OpenSubKey("IronPROXT")
                cRegParent.Close()
                If Not (cRegKey Is Nothing) Then
                    strDirApp = cRegKey.GetValue("ApplDir")
                    cRegKey.Close()
                End If
            End If
        End If

        ' When any key or the value is missing, the fixed fallback folder is returned.
        If strDirApp = "" Then strDirApp = "C:\IronPROXT\"
        GetAppFolder = strDirApp
    End Function

    ' GET TEMPLATE FOLDER
    Public Function GetTemplateFolder() As String
        ' Opens the key in one call and reads TemplateDir, replacing a %APPDATA% token with the
        ' roaming application data folder. A missing key returns "". A missing value leaves
        ' Nothing, so Contains throws, and the Catch also turns that into "".
        Dim cRegKey As Microsoft.Win32.RegistryKey
        Dim strValue As String
        Dim strTemp As String = ""

        Try
            cRegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (cRegKey Is Nothing) Then
                strTemp = cRegKey.GetValue("TemplateDir")
                cRegKey.Close()
                If strTemp.Contains("%APPDATA%") Then
                    strValue = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    strTemp = strTemp.Replace("%APPDATA%", strValue)
                End If
            End If
        Catch ex As Exception
            Return ("")
        End Try

        Return (strTemp)
    End Function

    ' FUNCTION THAT CALL EXPORT CODE
    Private Sub StartExportProcess(ByVal cArrExportOpt As ArrayList)
        ' Runs the whole export on the UI thread. The controls disabled here are re-enabled by
        ' btnExport_Click after this method returns.
        m_bInElaboration = True
        btnExport.Enabled = False
        btnSelectDrawing.Enabled = False
        TabFormat.Enabled = False
        tsProgressBar.Value = 0

        ' GET FILE ICD TO ELABORATE
        Dim strIcdFileToExport As String = txtICDFile.Text

        If strIcdFileToExport <> "" Then
            Dim iRowsCount As Integer
            Dim dsDataSource As UltraDataSource

            ' --------------------------------------------------------
            ' OPEN ICD FILE
            Dim cIronCadApp As ICApiIronCAD.IZBaseApp = m_cIZElement.Application
            Dim cDocIronCad As ICApiIronCAD.IZDoc = Nothing
            Dim cDrawDoc As ICApiIronCAD.IZDrawingDoc = Nothing

            ' OPEN DOC
            Try
                ' A failure to open, or a failing cast to the drawing interface, is reported and
                ' ends the export before any file is written.
                cDocIronCad = cIronCadApp.OpenFile(strIcdFileToExport, True)
                cDrawDoc = cDocIronCad
            Catch ex As Exception
                MessageBox.Show("Error: " & "Opening " & strIcdFileToExport & vbCrLf & ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' CANCEL DIRECTORY IN TEMP TO ELABORATE
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath & "IPROExport2D") Then
                System.IO.Directory.Delete(System.IO.Path.GetTempPath & "IPROExport2D", True)
            End If

            ' TEST OF CORRECT OPEN DOC
            If cDrawDoc Is Nothing Then
                MessageBox.Show("Error: " & "Impossible to open " & strIcdFileToExport, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            '' --------------------------------------------------------

            ' GET DATASOURCE FROM GRID
            dsDataSource = m_cGrid.DataSource

            ' LOOP ALL ROWS IN GRID
            For iCntMainObj As Integer = 0 To m_cGrid.Rows.Count - 1
                ' Each grid row is one pass. It drives the element to the row, updates the
                ' drawing, exports the sheets, then joins them per format.
                Dim strBomNumber As String
                Dim strNamePart As String
                Dim strBaseName As String
                Dim strDestFile As String
                Dim cAssemm As ICApiIronCAD.IZAssembly
                Dim cPart As ICApiIronCAD.IZPart

                ' TEST IF ALL OPERATIONS HAS BEEN DONE
                If m_bStopRequest Then Exit Sub

                ' GET IRONCAD ELEMENT FROM STORED SHAPE
                Utils.UpdatePROActivePartByRow(m_objShape, _
                                               m_cIZElement, _
                                               dsDataSource, _
                                               iCntMainObj, _
                                               True)

                ' GET IZELEMENT -> I CAN USE PrtAct.ICAD_BomPartNumber AS WELL AS Shape.BomPartNumber
                ' FOR READING NAME FIELD
                If m_cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cAssemm = m_cIZElement
                    strBomNumber = cAssemm.BOMPartNumber
                Else
                    cPart = m_cIZElement
                    strBomNumber = cPart.BOMPartNumber
                End If


                ' DoEvents lets a pending Cancel click run and set m_bProcessInterrupted, which is
                ' checked just below.
                Application.DoEvents()

                ' PROCESS INTERRUPTED
                If m_bProcessInterrupted Then
                    ' IMPORTED INTERRUPTED
                    Exit For
                End If

                ' The guard keeps Value from exceeding Maximum, which the progress bar would
                ' otherwise reject.
                If tsProgressBar.Value < tsProgressBar.Maximum Then
                    tsProgressBar.Value = tsProgressBar.Value + 1
                End If

                ' UPDATE ALL GEOMETRIES IN CASE OF DRAWING -> IT UPDATE THE SHOWN DIM CONTAINED IN THE 2D AREA
                cDrawDoc.UpdateAll()
                Application.DoEvents()

                ' CHECK OF NUMBER OF SHEETS IN DRAWING
                Dim cICADZarray As ICApiIronCAD.IZArray = cDrawDoc.GetTDSheetsZArray()
                Dim cTDsheets As ICApiIronCAD.IZTDSheet = Nothing

                strDestFile = ""
                strBaseName = ""
                iRowsCount = cDrawDoc.GetTDSheetsCount()

                For iCont As Integer = 1 To iRowsCount
                    ' GET CURRENT SHEET TO PROCESS
                    cICADZarray.Get(iCont - 1, cTDsheets)

                    Application.DoEvents()

                    ' VERIFY IF PROCESS INTERRUPTED
                    If m_bProcessInterrupted Then
                        ' IMPORTED INTERRUPTED
                        Exit For
                    End If

                    ' EXPORTED FILE
                    strNamePart = ""

                    ' IF MORE THAN ONE SHEET EXISTS I ADD NAME OF SHEET -> TO MANAGE IT DORING MERGE FILE OPERATIONS
                    If cDrawDoc.GetTDSheetsCount() > 1 Then
                        strNamePart = "_" & cTDsheets.Label & "_"
                    Else
                        strNamePart = ""
                    End If

                    If cTDsheets Is Nothing = False Then

                        Dim strCountSuffix As String = ""
                        Dim strJoinedFile As String = ""

                        Dim iCurveType As Integer

                        ' An exception in any format of this sheet shows a message and skips that
                        ' sheet's remaining formats. The next sheet is still processed.
                        Try
                            ' GET EXPORT CONTROL
                            Dim cExportCtrl As ICApiIronCAD.IZTDExportControl = cTDsheets.TDExportControl


                            ' LOOP EXPORT STYLES ENABLED
                            For iContTy As Integer = 0 To cArrExportOpt.Count - 1
                                ' The array follows list order, because btnExport_Click added one
                                ' snapshot per list entry.
                                Dim cExportOpt As ExportSetting = cArrExportOpt.Item(iContTy)

                                If cExportOpt.Enabled Then
                                    ' The shared tail of every file name for this format, e.g.
                                    ' "(R2000).DWG".
                                    strJoinedFile = "(" & cExportOpt.TypeName & ")" & "." & cExportOpt.FileExtension

                                    ' Fast and precise become representation 0 and 1. "As sheet"
                                    ' takes the sheet's own default curve type.
                                    If cExportOpt.CurveType = 1 Then
                                        iCurveType = 0
                                    ElseIf cExportOpt.CurveType = 2 Then
                                        iCurveType = 1
                                    ElseIf cExportOpt.CurveType = -1 Then
                                        iCurveType = cTDsheets.DefaultCurveType
                                    End If

                                    ' DEFINE FOLDER DESTINATION
                                    Dim strFolder As String = ""
                                    ' CreateDirectory also creates any missing parent folders. An
                                    ' empty folder here means "next to the drawing file", which is
                                    ' resolved further down.
                                    If cExportOpt.ExportInTheSameFolder = False Then
                                        strFolder = cExportOpt.FolderName
                                        If System.IO.Directory.Exists(strFolder) = False Then
                                            System.IO.Directory.CreateDirectory(strFolder)
                                        End If
                                    Else
                                        strFolder = ""
                                    End If

                                    ' PATH OF TEMP DIRECTORY
                                    Dim strTypeExt As String
                                    Dim strTmpDir As String
                                    ' Each format gets its own join folder named by extension and
                                    ' release, e.g. "DWGR14" and "DXFR14", so files of different
                                    ' formats are not tiled together. GetTempPath ends with a
                                    ' separator, which is why the names are simply appended.
                                    If cExportOpt.JoinSheets Then
                                        strTmpDir = System.IO.Path.GetTempPath
                                        strTypeExt = cExportOpt.FileExtension & cExportOpt.TypeName
                                        cExportOpt.TEMPFolder = strTmpDir & "IPROExport2D\" & strTypeExt

                                        ' IF NOT EXIST DIRECTORY I CREATE IT
                                        If System.IO.Directory.Exists(cExportOpt.TEMPFolder) = False Then
                                            System.IO.Directory.CreateDirectory(cExportOpt.TEMPFolder)
                                        End If
                                    End If

                                    ' CHECK IF CURRENT SHEETS N. IS PRESENT IN LIST FOR EXPORTED
                                    Dim bExport As Boolean = False

                                    ' I NEED TO EXPORT ALL SHEETS
                                    If cExportOpt.ExportAllSheets Then
                                        bExport = True
                                    Else
                                        ' ELSE I NEED TO EXPORT ONLY CONTAINED IN LIST
                                        Dim strListSheets() As String = cExportOpt.SheetsToExport.Split(",")
                                        Dim iPos As Integer
                                        Dim iStart As Integer
                                        Dim iEnd As Integer

                                        For iContSheet As Integer = 0 To strListSheets.Length - 1
                                            iPos = InStr(1, strListSheets(iContSheet), "-")
                                            If iPos > 0 Then
                                                ' GET START INDEX
                                                iStart = Val(strListSheets(iContSheet))
                                                ' GET END INDEX
                                                iEnd = Val(Mid(strListSheets(iContSheet), iPos + 1))

                                                ' CHECK IF CURRENT SHEET IS IN RANGE
                                                If iCont >= iStart And iCont <= iEnd Then
                                                    bExport = True
                                                    Exit For
                                                End If
                                            Else
                                                ' A plain entry must equal the sheet's 1-based
                                                ' position. Val ignores trailing text, so "4a" also
                                                ' matches sheet 4.
                                                If Val(strListSheets(iContSheet)) = iCont Then
                                                    bExport = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' START TO EXPORT SHEET
                                    If bExport Then

                                        ' SET CURVE DRAWN TYPE -> CURVE NORMALLY SHOWN ON DRAWING AS VERY "STEPPED" WITHOUT THIS COMMAND
                                        cExportCtrl.CurveRepresentation = iCurveType

                                        ' EXPORT COLOR
                                        cExportCtrl.ExportColors = cExportOpt.ExportColors
                                        cExportCtrl.IgnoreViewScale = cExportOpt.IgnoreScale
                                        cExportCtrl.ICPrefix = cExportOpt.UseICPrefix            ' ADD IC TO ALL ENTITY OF DRAWING
                                        cExportCtrl.DPI = cExportOpt.DPI


                                        If strFolder = "" Then
                                            strDestFile = Path.GetDirectoryName(strIcdFileToExport)
                                        Else
                                            strDestFile = strFolder
                                        End If

                                        ' Every format and sheet of the row share the BOM number
                                        ' as base name. The counter suffix below keeps their files
                                        ' apart on disk.
                                        strBaseName = strBomNumber

                                        Dim iContRep As Integer = 0
                                        Dim bSkeepLoop As Boolean
                                        strCountSuffix = ""

                                        ' Probes for a free name by inserting a counter before the
                                        ' "(" tail. If "A100(R14).DWG" exists, the next tries are
                                        ' "A100_1(R14).DWG", then "A100_2(R14).DWG", so an
                                        ' existing file is not overwritten.
                                        While (1 = 1)
                                            bSkeepLoop = False

                                            If File.Exists(strDestFile & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile) Then
                                                iContRep = iContRep + 1
                                                strCountSuffix = "_" & CStr(iContRep)
                                                bSkeepLoop = True
                                            End If

                                            If bSkeepLoop = False Then
                                                Exit While
                                            End If
                                        End While

                                        ' EXPORT IN FORMAT REQUESTED
                                        cExportCtrl.ExportSheet(cTDsheets, _
                                                                strDestFile & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile, _
                                                                CInt(cExportOpt.Type))

                                        ' SHEET JOIN REQUEST
                                        If cExportOpt.JoinSheets Then
                                            ' COPY THE FILE IN DIRECTORY TEMP OPOUT
                                            System.Diagnostics.Debug.Print("SOURCE   :" & strDestFile & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile)
                                            System.Diagnostics.Debug.Print("DEST     :" & cExportOpt.TEMPFolder & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile)

                                            ' A copy keeps the per-sheet file in the destination,
                                            ' while a move leaves it only in the join folder. The
                                            ' join folder was emptied earlier, so the name is free
                                            ' there.
                                            If cExportOpt.ExportOnlyJoinedFile = False Then
                                                File.Copy((strDestFile & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile), (cExportOpt.TEMPFolder & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile))
                                            Else
                                                File.Move((strDestFile & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile), (cExportOpt.TEMPFolder & "\" & strBaseName & strNamePart & strCountSuffix & strJoinedFile))
                                            End If
                                        End If

                                    End If
                                End If
                            Next

                        Catch ex As Exception
                            MessageBox.Show("Error: " & ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                Next

                ' JOIN MULTIPLE SHEETS IN A UNIQUE FILE
                ' -----------------------------------------------------------------------------------------
                For iContTy As Integer = 0 To cArrExportOpt.Count - 1
                    ' After all sheets of the row are done, the folder of each enabled format that
                    ' joins is processed and then deleted, so the next row starts with empty join
                    ' folders.
                    Dim cExportOpt As ExportSetting = cArrExportOpt.Item(iContTy)
                    If cExportOpt.Enabled Then
                        ' IF NOT REQUEST TO JOIN FILES IN ONLY ONE WE DELETE TEMP FOLDER
                        If cExportOpt.JoinSheets Then
                            ' DELETE TEMP FOLDER AND JOIN ALL FILES
                            ' - - - - - - - - - - - - - 
                            Dim sourceDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(cExportOpt.TEMPFolder)
                            ' The file list is taken before joining, so the joined file written
                            ' into the same folder is not among the inputs.
                            Dim files() As System.IO.FileInfo = sourceDir.GetFiles("*.*")

                            ' With one file or none nothing is joined. A single moved file is moved
                            ' back first; the folder is then deleted below.
                            If files.Length > 1 Then
                                ' JOIN SHEET
                                Try
                                    ' strBaseName and strDestFile hold the values from the last
                                    ' sheet exported in this row. The returned path has no
                                    ' extension, so the extension is appended here.
                                    Dim sNameFileJoinSheet As String = joinSheetFiles(cExportOpt.FileExtension, cExportOpt.TEMPFolder, strBaseName, cExportOpt.JoinMode, cExportOpt.JoinRowCol)

                                    ' The joined file is named after the BOM number plus the
                                    ' format tail, e.g. "A100(R14).DXF", and overwrites an
                                    ' existing file of that name. An empty result means joining
                                    ' failed, which was already reported.
                                    If sNameFileJoinSheet <> "" Then
                                        ' COPY FILE FROM TEMP -> TO ORIGINAL FOLDER
                                        File.Copy(sNameFileJoinSheet & "." & cExportOpt.FileExtension, (strDestFile & "\" & strBaseName & "(" & cExportOpt.TypeName & ")" & "." & cExportOpt.FileExtension), True)
                                    End If
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message)
                                End Try

                            ElseIf files.Length = 1 And cExportOpt.ExportOnlyJoinedFile Then
                                ' A single file that was moved in is moved back to the destination
                                ' under its own name.
                                File.Move(files(0).FullName, strDestFile & "\" & files(0).Name)
                            End If

                            ' The delete is recursive, so it also removes the joined file written
                            ' into the folder.
                            sourceDir.Delete(True)
                        End If
                    End If
                Next
            Next

            ' IMPORTANT -> I NEED TO SET THE SILENT MODE -> TO AVOID PROPOSAL OF IRONCAD DIALOG SAVE
            Dim cSetup As ICApiIronCAD.IZBaseAppSetups = cIronCadApp
            ' Silent mode is set first, then the modified flag is cleared so the row updates are
            ' not kept as unsaved changes, and only then is the document closed.
            cSetup.SilentMode = True

            ' SET THAT IC DOC DOESN'T NEED SAVE
            cDocIronCad.SetModifiedFlag(False)

            ' CLOSE DOC
            cDocIronCad.Close2(True)
        End If
    End Sub

    ' SET IN THE REGISTRY IF ADD-IN CAN READ OR NOT THE STARTUP CAD
    Public Sub SetOkToStopIPROAddin(ByVal iValue As Integer)
        ' Opens the key for writing. When the key is missing, the nested key is created under
        ' Software. The Integer is stored as DontStartUpAddIn, and the dialog writes 0 when it
        ' closes.
        Dim cKey As Microsoft.Win32.RegistryKey

        cKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)
        If Not (cKey Is Nothing) Then
            cKey.SetValue("DontStartUpAddIn", iValue)
            cKey.Close()
        Else
            Dim cParentKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            cKey = cParentKey.CreateSubKey("Prirevo\IronPROXT")
            cParentKey.Close()
            'LOAD ADD-IN
            cKey.SetValue("DontStartUpAddIn", iValue)
            cKey.Close()
        End If
    End Sub

    ' JOIN SHEET DOCUMENT
    Private Function joinSheetFiles(ByVal strFileExtension As String, _
                                    ByVal strTEMPFolder As String, _
                                    ByVal strBaseFileName As String, _
                                    ByVal iMode As Integer, _
                                    ByVal iRowCol As Integer) As String

        ' Tiles every file in the folder into one new model, left to right in rows. Each file is
        ' wrapped in its own block and inserted at a running offset with a gap of 100 units. The
        ' result is the output path without an extension, or "" on failure.
        Dim sNameExportedFile As String = ""
        Dim iFileJoined As Integer = 0
        Dim iFileJoinedReal As Integer = 0
        Dim dFileWidth As Double = 0
        Dim dFileHeight As Double = 0
        Dim dFileMaxHeight As Double = 0

        ' GET ALL FILE IN TEMP DIRECTORY
        Dim cDirInfo As New DirectoryInfo(strTEMPFolder)
        ' Files are placed in the order GetFiles returns them, and that order fixes their
        ' positions in the layout.
        Dim files As System.IO.FileInfo() = cDirInfo.GetFiles()
        Dim strReadFile As String = ""
        Dim iReadFileSheets As Integer = 0

        ' Sets the number of files per row. In mode 0 the file count is divided by the row count
        ' and rounded to even. So 5 files in 2 rows gives 2 per row, which produces 3 rows, and 7
        ' files gives 4 per row. In any other mode the given value is the number of files per row.
        If iMode = 0 Then
            iReadFileSheets = files.Length / iRowCol
        Else
            iReadFileSheets = iRowCol
        End If

        ' DXF
        If strFileExtension.Trim = "DXF" Then
            Try
                Dim dxfFileToWrite As DxfModel = Nothing
                ' The joined model, which receives one block per source file plus one insert of
                ' that block.
                Dim dxfJoinModel As DxfModel = New DxfModel()
                Dim dxfOffset As Point3D = New Point3D(0, 0, 0)
                Dim iFileX As Integer = 0

                For iCntFileOpen As Integer = 0 To files.Length - 1
                    strReadFile = files(iCntFileOpen).FullName

                    Try
                        ' A read failure is reported and returns "" at once, before anything is
                        ' written.
                        dxfFileToWrite = DxfReader.Read(strReadFile)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        Return (sNameExportedFile)
                    End Try

                    ' The source file's extents give the horizontal step to the next file and the
                    ' tallest height in the current row.
                    Dim cBoundsCalc As BoundsCalculator = New BoundsCalculator()
                    cBoundsCalc.GetBounds(dxfFileToWrite)

                    ' Y MAX
                    If cBoundsCalc.Bounds.Delta.Y > dFileMaxHeight Then
                        dFileMaxHeight = cBoundsCalc.Bounds.Delta.Y
                    End If

                    ' The clone context targets the joined model. With CloneMissing, objects an
                    ' entity refers to that are absent there are cloned along with it.
                    Dim cCloneCtx As CloneContext = New CloneContext(dxfJoinModel, ReferenceResolutionType.CloneMissing)
                    ' Named after the source file, which is unique in the folder, so blocks from
                    ' different files do not collide.
                    Dim bloccoBase = New DxfBlock(files(iCntFileOpen).Name)

                    dxfJoinModel.Blocks.Add(bloccoBase)

                    For Each entity As Entities.DxfEntity In dxfFileToWrite.Entities
                        Debug.Print(entity.EntityType)

                        ' A named block is copied into a new block whose name is the file name,
                        ' then "$0$0", then the original name, so same-named blocks from two
                        ' sheets stay separate. The cloned insert is then pointed at the copy.
                        If (entity.EntityType = "INSERT") Then
                            Dim ins As DxfInsert = CType(entity, DxfInsert)
                            If ins.Block.Name.StartsWith("*") = False Then
                                Dim blocco As DxfBlock = New DxfBlock(files(iCntFileOpen).Name & "$0$0" & ins.Block.Name)
                                dxfJoinModel.Blocks.Add(blocco)

                                For Each ent As Entities.DxfEntity In ins.Block.Entities
                                    Dim clon As Entities.DxfEntity = CType(ent.Clone(cCloneCtx), Entities.DxfEntity)
                                    blocco.Entities.Add(clon)
                                Next
                                Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                                Dim newIns As DxfInsert = CType(newEnt, DxfInsert)

                                newIns.Block = blocco
                                bloccoBase.Entities.Add(newEnt)
                            Else

                                ' Anonymous block names start with "*", so the star is kept first
                                ' and the copy is flagged as anonymous.
                                Dim blocco As DxfBlock = New DxfBlock("*" & files(iCntFileOpen).Name & "$0$0" & ins.Block.Name)
                                blocco.IsAnonymous = True
                                dxfJoinModel.Blocks.Add(blocco)

                                For Each ent As Entities.DxfEntity In ins.Block.Entities
                                    Dim clon As Entities.DxfEntity = CType(ent.Clone(cCloneCtx), Entities.DxfEntity)
                                    blocco.Entities.Add(clon)

                                    ' A dimension carries its own anonymous block. It is replaced
                                    ' by a renamed empty block, the original text height is
                                    ' applied as an override, and GenerateBlock rebuilds the
                                    ' dimension's geometry into the new block.
                                    If (clon.EntityType = "DIMENSION") Then
                                        Dim dim2 As DxfDimension = CType(clon, DxfDimension)
                                        Dim blocco2 As DxfBlock = New DxfBlock("*" & files(iCntFileOpen).Name & "$0$0" & dim2.Block.Name)
                                        blocco2.IsAnonymous = True
                                        dxfJoinModel.Blocks.Add(blocco2)
                                        dim2.Block = blocco2

                                        Dim origDim As DxfDimension = CType(ent, DxfDimension)
                                        For Each origEnt As Entities.DxfEntity In origDim.Block.Entities
                                            If (origEnt.EntityType = "MTEXT") Then
                                                Dim origMText As Entities.DxfMText = CType(origEnt, Entities.DxfMText)
                                                ' Copying the text height would be enough to make
                                                ' Dim2.GenerateBlock re-generate the block anyway.
                                                dim2.DimensionStyleOverrides.TextHeight = origMText.Height
                                            End If
                                        Next

                                        dim2.GenerateBlock()
                                    End If
                                Next
                                Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                                Dim newIns As DxfInsert = CType(newEnt, DxfInsert)

                                newIns.Block = blocco
                                bloccoBase.Entities.Add(newEnt)
                            End If
                        Else
                            ' Entities other than inserts are cloned straight into the file's
                            ' block.
                            Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                            bloccoBase.Entities.Add(newEnt)
                        End If
                    Next

                    ' The file's block is inserted at the running offset. Widths of 420 and 297
                    ' place the first three files at X 0, 520 and 917.
                    dxfJoinModel.Entities.Add(New DxfInsert(bloccoBase, dxfOffset))
                    dxfOffset.X += cBoundsCalc.Bounds.Delta.X + 100

                    ' NEW LINE ?
                    iFileX = iFileX + 1
                    ' After iReadFileSheets files, X returns to 0 and Y grows by the row's tallest
                    ' height plus 100, so rows stack toward positive Y and the height is measured
                    ' afresh for the next row.
                    If iFileX >= iReadFileSheets Then
                        dxfOffset.X = 0
                        dxfOffset.Y = dxfOffset.Y + (dFileMaxHeight + 100)
                        dFileMaxHeight = 0
                        iFileX = 0
                        iFileJoinedReal = iFileJoinedReal + 1
                    End If

                Next

                ' WRITE NEW DRAWING
                DxfWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dxf", dxfJoinModel, False)

                ' SET NAME OF CREATED FILE -> (BOMNUMBER.TYPE) WITHOUT EXTENSION
                sNameExportedFile = strTEMPFolder & "\" & strBaseFileName

            Catch ex As Exception
                ' Any failure while merging or writing reports the last file read and returns "".
                Dim sMsg As String = "Error elaborating DXF format of :" & strReadFile & vbCrLf & ex.Message
                MessageBox.Show(sMsg, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                sNameExportedFile = ""
            End Try
        Else

            ' DWG
            If strFileExtension = "DWG" Then
                Try
                    Dim dwgFileToWrite As DxfModel = Nothing
                    Dim dwgModel As DxfModel = New DxfModel()
                    Dim dwgOffset As Point3D = New Point3D(0, 0, 0)
                    Dim iFileX As Integer = 0

                    For iCntFileOpen As Integer = 0 To files.Length - 1
                        strReadFile = files(iCntFileOpen).FullName

                        ' A read failure here is not handled per file. The outer Catch reports it
                        ' together with the file name.
                        dwgFileToWrite = DwgReader.Read(strReadFile)

                        Dim cBoundsCalc As BoundsCalculator = New BoundsCalculator()
                        cBoundsCalc.GetBounds(dwgFileToWrite)

                        ' Y MAX
                        If cBoundsCalc.Bounds.Delta.Y > dFileMaxHeight Then
                            dFileMaxHeight = cBoundsCalc.Bounds.Delta.Y
                        End If

                        Dim cCloneCtx As CloneContext = New CloneContext(dwgModel, ReferenceResolutionType.CloneMissing)
                        Dim bloccoBase = New DxfBlock(files(iCntFileOpen).Name)

                        dwgModel.Blocks.Add(bloccoBase)

                        For Each entity As Entities.DxfEntity In dwgFileToWrite.Entities
                            Debug.Print(entity.EntityType)

                            If (entity.EntityType = "INSERT") Then
                                Dim ins As DxfInsert = CType(entity, DxfInsert)
                                If ins.Block.Name.StartsWith("*") = False Then
                                    Dim blocco As DxfBlock = New DxfBlock(files(iCntFileOpen).Name & "$0$0" & ins.Block.Name)
                                    dwgModel.Blocks.Add(blocco)

                                    For Each ent As Entities.DxfEntity In ins.Block.Entities
                                        Dim clon As Entities.DxfEntity = CType(ent.Clone(cCloneCtx), Entities.DxfEntity)
                                        blocco.Entities.Add(clon)
                                    Next
                                    Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                                    Dim newIns As DxfInsert = CType(newEnt, DxfInsert)

                                    newIns.Block = blocco
                                    bloccoBase.Entities.Add(newEnt)
                                Else

                                    Dim blocco As DxfBlock = New DxfBlock("*" & files(iCntFileOpen).Name & "$0$0" & ins.Block.Name)
                                    blocco.IsAnonymous = True
                                    dwgModel.Blocks.Add(blocco)

                                    For Each ent As Entities.DxfEntity In ins.Block.Entities
                                        Dim clon As Entities.DxfEntity = CType(ent.Clone(cCloneCtx), Entities.DxfEntity)
                                        blocco.Entities.Add(clon)

                                        If (clon.EntityType = "DIMENSION") Then
                                            Dim dim2 As DxfDimension = CType(clon, DxfDimension)
                                            Dim blocco2 As DxfBlock = New DxfBlock("*" & files(iCntFileOpen).Name & "$0$0" & dim2.Block.Name)
                                            blocco2.IsAnonymous = True
                                            dwgModel.Blocks.Add(blocco2)
                                            dim2.Block = blocco2

                                            Dim origDim As DxfDimension = CType(ent, DxfDimension)
                                            For Each origEnt As Entities.DxfEntity In origDim.Block.Entities
                                                If (origEnt.EntityType = "MTEXT") Then
                                                    Dim origMText As Entities.DxfMText = CType(origEnt, Entities.DxfMText)
                                                    ' Copying the text height would be enough to make
                                                    ' Dim2.GenerateBlock re-generate the block anyway.
                                                    dim2.DimensionStyleOverrides.TextHeight = origMText.Height
                                                End If
                                            Next

                                            dim2.GenerateBlock()
                                        End If
                                    Next
                                    Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                                    Dim newIns As DxfInsert = CType(newEnt, DxfInsert)

                                    newIns.Block = blocco
                                    bloccoBase.Entities.Add(newEnt)
                                End If
                            Else
                                Dim newEnt As Entities.DxfEntity = CType(entity.Clone(cCloneCtx), Entities.DxfEntity)
                                bloccoBase.Entities.Add(newEnt)
                            End If
                        Next

                        ' Same placement as the DXF branch: insert at the offset, advance by width
                        ' plus 100, and start a new row after iReadFileSheets files.
                        dwgModel.Entities.Add(New DxfInsert(bloccoBase, dwgOffset))
                        dwgOffset.X += cBoundsCalc.Bounds.Delta.X + 100

                        ' NEW LINE ?
                        iFileX = iFileX + 1
                        If iFileX >= iReadFileSheets Then
                            dwgOffset.X = 0
                            dwgOffset.Y = dwgOffset.Y + (dFileMaxHeight + 100)
                            dFileMaxHeight = 0
                            iFileX = 0
                            iFileJoinedReal = iFileJoinedReal + 1
                        End If
                    Next

                    ' WRITE NEW DRAWING
                    DwgWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dwg", dwgModel)

                    ' SET NAME OF CREATED FILE -> (BOMNUMBER.TYPE) WITHOUT EXTENSION
                    sNameExportedFile = strTEMPFolder & "\" & strBaseFileName
                Catch ex As Exception
                    Dim sMsg As String = "Error elaborating DWG format of :" & strReadFile & vbCrLf & ex.Message
                    MessageBox.Show(sMsg, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    sNameExportedFile = ""
                End Try

            Else
                ' PDF
                If strFileExtension = "PDF" Then
                    For iFileX As Integer = 0 To files.Length - 1

                    Next

                Else
                    ' Any other extension yields "", so the caller copies no joined file.
                    sNameExportedFile = ""
                End If
            End If
        End If

        Return (sNameExportedFile)
    End Function

#End Region

End Class
End Namespace
