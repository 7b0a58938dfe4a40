' Runs the data dialog's form and grid events. Load restores the window position and size from
' saved settings, keeps the window on the primary screen, binds an empty UltraDataSource to
' ultraGridData and fills the material tree and the Excel grids. The key handlers share
' m_bKeyControl and m_iPos: KeyDown records the Control key and the caret position, KeyPress uses
' the flag, and KeyUp uses the position to move between rows at the text edges. MouseUp stores the
' clicked cell in m_cPrevActiveCell, which ClickCell compares with the active cell. When a paste
' fails with InvalidOperationException, the Error handler adds rows, trims the clipboard text and
' pastes again.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTabControl

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' designer-built controls are created.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' MouseUp reads m_objShape and DoubleClickRow reads m_cIZElement, so this must be set before
    ''' the user works with the grid.
    ''' </summary>
    Public WriteOnly Property Shape() As Object
        Set(value As Object)
            m_objShape = value


            ' The element is derived from the shape and the application from the element; if the
            ' conversion returns Nothing, reading Application raises a NullReferenceException.
            m_cIZElement = Utils.XformShapeToIZElement(m_objShape)
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property


    Private Sub dlgSetData_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whatever the close reason.
        Call SaveSettings()
    End Sub

    Private Sub dlgSetData_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        ' Columns are resized only while the Excel grid has a current cell; otherwise nothing
        ' happens.
        If GridExcelFields.CurrentCell Is Nothing Then
        Else
            ResizeExcelGridColumns()
        End If
    End Sub

    Private Sub dlgSetData_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Each value is read from the "DialogSet" section, with the designer value as the default,
        ' so the first run keeps the designer geometry; Val turns non-numeric stored text into 0.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height))
        ' Only the left and top edges are checked against the primary screen; for example, on a
        ' screen 1920 wide a stored Left of 2500 becomes 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        ' A window above the screen's top edge is placed at that edge.
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' Tabs 0 and 1 are addressed by index, so TabData must hold at least two tabs.
        TabData.Tabs(0).Text = My.Resources.TAB_DATAPROACTIVE
        TabData.Tabs(1).Text = My.Resources.TAB_EXCELDRIVEDFIELDS

        ' The data source starts with no band and is bound before any population step runs.
        Dim dataSource As UltraDataSource = Nothing
        dataSource = New UltraDataSource
        'no band is created
        'the grid will create as many bands as needed based on the array data

        ultraGridData.DataSource = dataSource

        ' The material tree is filled before UpdateMaterialInfo runs, and the Excel grid is
        ' initialised before PopulateDataGrid fills it.
        Call populateTreeMaterial()
        Call UpdateMaterialInfo()

        txtSearchFolders.Text = Utils.GetExcelSearchFolders()

        'init the excel grid (column header etc)
        Call initExcelDataGrid()
        ' File, Path, Source, ReportType, ExcelSheet, ExcelStartCell
        Call PopulateDataGrid()

    End Sub


    '#######################################################################################
    'ultraGridData :  EVENTS
    '#######################################################################################

    Private Sub ultraGridData_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ultraGridData.KeyDown
        ' The flag is set only when the key pressed is Control itself; any other key, even with
        ' Control held, falls through and clears it.
        If e.Control Then
            If e.KeyValue = Keys.ControlKey Then
                m_bKeyControl = True
                Exit Sub
            End If
        End If
        Dim cCell As UltraGridCell = ultraGridData.ActiveCell
        m_bKeyControl = False
        ' Records the caret position before the key acts, or 0 when the cell is not in edit mode;
        ' KeyUp compares this value with the cell text.
        m_iPos = 0
        If Not cCell Is Nothing Then
            If cCell.IsInEditMode Then m_iPos = cCell.SelStart
        End If

    End Sub

    Private Sub ultraGridData_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ultraGridData.KeyPress
        ' While only Control has been pressed, the character is swallowed.
        If m_bKeyControl Then
            e.Handled = True
        Else
            Dim cCell As UltraGridCell = ultraGridData.ActiveCell
            If Not cCell Is Nothing Then
                Dim iRow As Integer = cCell.Row.Index
                Dim iCol As Integer = cCell.Column.Index
                ' A cell that is not being edited gets the typed character appended to its value,
                ' for example "ab" plus 'c' gives "abc"; edit mode then starts, and
                ' AfterEnterEditMode places the caret at the end.
                If Not cCell.IsInEditMode Then
                    cCell.Value = cCell.Value & e.KeyChar
                    ultraGridData.PerformAction(UltraGridAction.EnterEditMode)
                End If
            End If
        End If
    End Sub

    Private Sub ultraGridData_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ultraGridData.KeyUp
        Dim cCell As UltraGridCell = ultraGridData.ActiveCell
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iLen As Integer

        If Not cCell Is Nothing Then
            iRow = cCell.Row.Index
            iCol = cCell.Column.Index
            iLen = cCell.Text.Length

            Select Case e.KeyCode
                Case Keys.Left
                    ' Left jumps to the previous row's first cell only when the caret was at 0
                    ' before the key. m_iPos is also 0 when the cell was not being edited.
                    If m_iPos = 0 Then
                        ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ultraGridData.PerformAction(UltraGridAction.PrevRowFirstCell, False, False)
                        e.Handled = True
                        ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If

                Case Keys.Right
                    ' iLen is the text length at key-up; for "abc" with the caret at 3, Right
                    ' moves to the next row's first cell.
                    If m_iPos = iLen Then
                        ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ultraGridData.PerformAction(UltraGridAction.NextRowFirstCell, False, False)
                        e.Handled = True
                        ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    End If

                Case Keys.Down
                    ' Up and Down always move, with no caret check, and edit mode is entered again
                    ' in the new cell.
                    ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ultraGridData.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)

                Case Keys.Up
                    ultraGridData.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ultraGridData.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    ultraGridData.PerformAction(UltraGridAction.EnterEditMode, False, False)
                Case Else
            End Select
        End If
    End Sub

    Private Sub ultraGridData_AfterEnterEditMode(sender As Object, e As System.EventArgs) Handles ultraGridData.AfterEnterEditMode
        ' Clears any message left on the status label, such as the wrong-value text from
        ' CellDataError. cCell is not checked for Nothing here.
        tsLabelStatus.Text = ""
        Dim cCell As UltraGridCell = ultraGridData.ActiveCell
        ' Puts the caret after the last character with nothing selected.
        cCell.SelLength = 0
        If cCell.Text.Length > 0 Then cCell.SelStart = cCell.Text.Length
        UpdateDialogItemsByCell(cCell)
    End Sub

    Private Sub ultraGridData_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ultraGridData.MouseUp

        Dim ui As UIElement
        Dim oColumn As UltraGridColumn
        Dim uiUltraDataColumn As UltraDataColumn
        Dim uiUltraDataSource As UltraDataSource
        Dim sKey As String
        Dim oRow As UltraGridRow

        With ultraGridData.DisplayLayout
            ' Hit-tests the pointer to find which grid element was clicked.
            ui = .UIElement.ElementFromPoint(New Point(e.X, e.Y))

            If ui Is Nothing Then
            Else
                ' Holds the clicked cell, or Nothing for a header or row selector; ClickCell uses
                ' it to detect a click on an already active cell.
                m_cPrevActiveCell = CType(ui.GetContext(GetType(UltraGridCell)), UltraGridCell)
                If m_cPrevActiveCell Is Nothing Then
                    oColumn = CType(ui.GetContext(GetType(UltraGridColumn)), UltraGridColumn)
                    If Not oColumn Is Nothing Then
                        ultraGridData.Selected.Columns.Clear()
                        If e.Button() = Windows.Forms.MouseButtons.Right Then
                            'this is a column: show "rename"
                            MenuContextColumn.Tag = oColumn
                            uiUltraDataSource = CType(ultraGridData.DataSource, UltraDataSource)
                            uiUltraDataColumn = uiUltraDataSource.Band.Columns(oColumn.Key)
                            ' Backslashes are removed from a Parameter column key before the
                            ' lookup, so "\Width\" is checked as "Width". The rename menu appears
                            ' only when the shape lacks that parameter.
                            If uiUltraDataColumn.Tag = "Parameter" Then
                                sKey = uiUltraDataColumn.Key.Replace("\", "")
                                If Utils.ParameterExist(m_objShape, sKey) = False Then
                                    'side-track even further:
                                    MenuContextColumn.Show(ultraGridData, New Point(e.X, e.Y))
                                End If

                            ElseIf uiUltraDataColumn.Tag = "Custom" Then
                                'always allow to rename any Custom column
                                MenuContextColumn.Show(ultraGridData, New Point(e.X, e.Y))
                            End If
                        End If

                    Else

                        ' When the pointer is on neither a cell nor a column header, a row context
                        ' is tried; a right-click there offers the row menu with the row in its
                        ' Tag.
                        oRow = CType(ui.GetContext(GetType(UltraGridRow)), UltraGridRow)
                        If Not oRow Is Nothing Then
                            'this is a row: show "delete"
                            If e.Button() = Windows.Forms.MouseButtons.Right Then
                                MenuContextRow.Tag = oRow
                                MenuContextRow.Show(ultraGridData, New Point(e.X, e.Y))
                            End If
                        End If
                    End If
                End If

            End If
        End With

    End Sub

    Private Sub ultraGridData_ClickCell(sender As Object, e As Infragistics.Win.UltraWinGrid.ClickCellEventArgs) Handles ultraGridData.ClickCell
        'this allows the multi line text box in Description column 
        'to go into edit mode if the cell was selected on a previous click ?
        Dim cCell As UltraGridCell = ultraGridData.ActiveCell
        Dim iRow As Integer
        Dim iCol As Integer

        If Not cCell Is Nothing Then
            ' Edit mode is entered only when the clicked cell is the one MouseUp stored, so a
            ' first click selects the cell and a later click edits it.
            If cCell Is m_cPrevActiveCell Then
                iRow = cCell.Row.Index
                iCol = cCell.Column.Index
                ultraGridData.ActiveCell = ultraGridData.Rows(iRow).Cells(iCol)
                ultraGridData.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        End If
    End Sub

    Private Sub ultraGridData_AfterSelectChange(sender As Object, e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles ultraGridData.AfterSelectChange
        Dim cCell As UltraGridCell = ultraGridData.ActiveCell
        ' Refreshes the dialog items and buttons for the newly active cell, which may be Nothing.
        UpdateDialogItemsByCell(cCell)
        UpdateButtonEnabledStates()
    End Sub

    Private Sub UltraGrid1_AfterPerformAction(sender As System.Object, e As Infragistics.Win.UltraWinGrid.AfterUltraGridPerformActionEventArgs) Handles ultraGridData.AfterPerformAction
        ' Runs after every grid action, including the navigation actions above.
        UpdateButtonEnabledStates()
    End Sub

    Private Sub ultraGridData_DoubleClickHeader(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickHeaderEventArgs) Handles ultraGridData.DoubleClickHeader
        Call RenameColumn(e.Header.Column)
    End Sub

    Private Sub ultraGridData_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ultraGridData.DoubleClickRow
        'update shape from grid
        Call SaveElementAttribute()
        ' The element attribute is saved first; then the double-clicked row is applied to the
        ' shape, and m_bParamApplied records that this happened.
        Dim uiUltraDataSource As UltraDataSource = CType(ultraGridData.DataSource, Infragistics.Win.UltraWinDataSource.UltraDataSource)
        Utils.UpdatePROActivePartByRow(m_objShape, m_cIZElement, uiUltraDataSource, e.Row.Index, True)
        m_bParamApplied = True
    End Sub
    Private Sub ultraGridData_BeforeRowsDeleted(sender As Object, e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles ultraGridData.BeforeRowsDeleted
        ' Suppresses the grid's own delete-confirmation prompt.
        e.DisplayPromptMsg = False
    End Sub

    Private Sub ultraGridData_CellDataError(sender As Object, e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles ultraGridData.CellDataError
        ' A rejected value raises no error event, keeps the typed text and stays in edit mode; the
        ' status message is cleared when edit mode is next entered.
        e.RaiseErrorEvent = False
        e.RestoreOriginalValue = False
        e.StayInEditMode = True
        tsLabelStatus.Text = My.Resources.SN_WRONGVALUE
    End Sub

    Private Sub ultraGridData_Error(sender As Object, e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles ultraGridData.Error
        Dim exc As InvalidOperationException
        Dim uGrid As UltraGrid
        Dim iBegin, iEnd, iCntRow, i As Integer
        Dim sText, sShadow As String
        Dim sText2() As String
        Dim iCntText As Integer
        Dim uiUltraDataSource As UltraDataSource
        Dim iRow, iCntRows As Integer

        If Not e.MultiCellOperationErrorInfo Is Nothing Then

            ' Only a paste that failed with InvalidOperationException is handled; all other errors
            ' keep the grid's default behaviour.
            If e.MultiCellOperationErrorInfo.Operation = MultiCellOperation.Paste Then
                exc = TryCast(e.MultiCellOperationErrorInfo.Exception, InvalidOperationException)
                If Not exc Is Nothing Then
                    uGrid = CType(sender, UltraGrid)
                    Try
                        If uGrid.Selected.Cells.Count Then
                            iBegin = uGrid.Selected.Cells(0).Row.Index
                            iEnd = uGrid.Selected.Cells(uGrid.Selected.Cells.Count - 1).Row.Index
                            iCntRow = uGrid.Rows.Count
                            ' Selection order can be reversed, so the first and last rows are
                            ' swapped to keep iBegin no greater than iEnd.
                            If iBegin > iEnd Then
                                iBegin = uGrid.Selected.Cells(uGrid.Selected.Cells.Count - 1).Row.Index
                                iEnd = uGrid.Selected.Cells(0).Row.Index
                            End If
                            sText = Clipboard.GetText()
                            sText2 = sText.Split(vbLf)
                            If sText2.Length > 0 Then
                                ' A one-row selection extends the paste target to the row count,
                                ' i.e. to the end of the grid.
                                If iBegin = iEnd Then iEnd = iCntRow
                                ' Example: iBegin 3, 5 rows, so iEnd is 5; with 4 clipboard lines,
                                ' 4 > 2, so one row (6) is added and iEnd becomes 6.
                                If sText2.Length > iEnd - iBegin Then
                                    uiUltraDataSource = CType(ultraGridData.DataSource, UltraDataSource)
                                    For iRow = iEnd + 1 To iBegin + sText2.Length - 1
                                        uiUltraDataSource.Rows.Add()
                                    Next
                                    iEnd = iBegin + sText2.Length - 1
                                End If
                                ' Only iEnd - iBegin lines are kept; in the example 3 of the 4
                                ' lines are joined with line feeds.
                                iCntText = iEnd - iBegin
                                sShadow = ""
                                For i = 0 To iCntText - 1
                                    sShadow = sShadow & sText2(i) & vbLf
                                Next
                                ' The clipboard briefly holds the trimmed text; the failed paste
                                ' is cancelled, the paste is run again, and the original text is
                                ' put back. Any exception is discarded.
                                Clipboard.SetText(sShadow)
                                e.Cancel = True
                                uGrid.PerformAction(UltraWinGrid.UltraGridAction.PasteCells)
                                Clipboard.SetText(sText)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

        End If
    End Sub


End Class
End Namespace
