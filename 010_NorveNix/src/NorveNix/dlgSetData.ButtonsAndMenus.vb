' Holds the event handlers of the data dialog: a grid bound to an UltraDataSource, image preview
' buttons, an edit menu, 2D export and the OK/Apply/Cancel buttons. Row and column commands first
' find their target, either the first selected row, else the active cell's row or column, else the
' object stored in a context menu's Tag. They then change the UltraDataSource behind ultraGridData
' directly rather than the grid rows. After most row or column changes, UpdateDialogItemsByCell
' recomputes which row and column buttons can be used. Column removal checks each data column's
' Tag and the shape held in m_objShape before it deletes anything.
Imports Infragistics.Win
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

#Region "Data Tab Control"

    ''' <summary>
    ''' 20/02/2013 1.37 : Add/Remove column support
    ''' </summary>

#Region "Toolbar Button"

    ' Move Row Down
    Private Sub btnRowDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowDown.Click
        ' The target row is the first selected row or, if no row is selected, the active cell's
        ' row; with neither, nothing happens.
        Dim cRow As UltraWinGrid.UltraGridRow = Nothing

        If ultraGridData.Selected.Rows.Count > 0 Then
            cRow = ultraGridData.Selected.Rows(0)
        Else
            Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
            If Not cActCell Is Nothing Then
                cRow = cActCell.Row
            End If
        End If

        If Not cRow Is Nothing Then
            Dim iIndex As Integer = cRow.Index
            ' The last row has nothing below it, so a row moves down only when its index is below
            ' Count - 1; with 5 rows, index 4 is refused.
            If iIndex < ultraGridData.Rows.Count - 1 Then
                ' The data source rows are used by the same index as the grid rows, so both are
                ' taken to be in the same order.
                Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource
                Dim udrDest As UltraWinDataSource.UltraDataRow = udsSrc.Rows(iIndex)
                Dim udrSrc As UltraWinDataSource.UltraDataRow = udsSrc.Rows(iIndex + 1)

                ' Swaps the two rows' contents value by value: the lower row is cached, the upper
                ' row's values are written into it, then the cache is written into the upper row.
                ' Without the cache, the lower row's values would already be overwritten and both
                ' rows would end up the same.
                Dim objCache(udsSrc.Band.Columns.Count) As Object
                Dim i As Integer
                For i = 0 To udsSrc.Band.Columns.Count - 1
                    objCache(i) = udrSrc.GetCellValue(i)
                Next

                Dim j As Integer
                For j = 0 To udsSrc.Band.Columns.Count - 1
                    udrSrc.SetCellValue(j, udrDest.GetCellValue(j))
                Next

                Dim k As Integer
                For k = 0 To udsSrc.Band.Columns.Count - 1
                    udrDest.SetCellValue(k, objCache(k))
                Next

                ' The selection moves to the row's new position so that a repeated click keeps
                ' moving the same content down.
                ultraGridData.Selected.Rows.Clear()
                ultraGridData.Rows(iIndex + 1).Selected = True

                ' The active cell may be Nothing here, and then the button states are worked out
                ' from the new selection instead.
                UpdateDialogItemsByCell(ultraGridData.ActiveCell)
            End If
        End If
    End Sub

    ' Move Row Up
    Private Sub BtnRowUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRowUp.Click
        Dim cRow As UltraWinGrid.UltraGridRow = Nothing

        If ultraGridData.Selected.Rows.Count > 0 Then
            cRow = ultraGridData.Selected.Rows(0)
        Else
            Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
            If Not cActCell Is Nothing Then
                cRow = cActCell.Row
            End If
        End If

        If Not cRow Is Nothing Then
            Dim iIndex As Integer = cRow.Index
            ' Index 0 is already the top row, so only rows from index 1 can move up; the swap
            ' below mirrors the move-down handler with the row at iIndex - 1.
            If iIndex > 0 Then
                Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource
                Dim udrDest As UltraWinDataSource.UltraDataRow = udsSrc.Rows(iIndex)
                Dim udrSrc As UltraWinDataSource.UltraDataRow = udsSrc.Rows(iIndex - 1)

                Dim objCache(udsSrc.Band.Columns.Count) As Object
                Dim i As Integer
                For i = 0 To udsSrc.Band.Columns.Count - 1
                    objCache(i) = udrSrc.GetCellValue(i)
                Next

                Dim j As Integer
                For j = 0 To udsSrc.Band.Columns.Count - 1
                    udrSrc.SetCellValue(j, udrDest.GetCellValue(j))
                Next

                Dim k As Integer
                For k = 0 To udsSrc.Band.Columns.Count - 1
                    udrDest.SetCellValue(k, objCache(k))
                Next

                ' Selecting the row at iIndex - 1 makes the selection follow the moved content
                ' upward.
                ultraGridData.Selected.Rows.Clear()
                ultraGridData.Rows(iIndex - 1).Selected = True

                UpdateDialogItemsByCell(ultraGridData.ActiveCell)
            End If
        End If
    End Sub

    ' Insert Row
    Private Sub btnInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertRow.Click
        Dim cRow As UltraWinGrid.UltraGridRow = Nothing
        If ultraGridData.Selected.Rows.Count > 0 Then
            cRow = ultraGridData.Selected.Rows(0)
        Else
            Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
            If Not cActCell Is Nothing Then
                cRow = cActCell.Row
            End If
        End If

        ' cRow can be Nothing here, and then InsertRow appends a row at the end instead of
        ' inserting one.
        InsertRow(cRow)
        UpdateDialogItemsByCell(ultraGridData.ActiveCell)
    End Sub

    ' Delete Row
    Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click
        Dim cRow As UltraWinGrid.UltraGridRow = Nothing
        If ultraGridData.Selected.Rows.Count > 0 Then
            cRow = ultraGridData.Selected.Rows(0)
        Else
            Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
            If Not cActCell Is Nothing Then
                cRow = cActCell.Row
            End If
        End If

        ' Delete does nothing unless a target row was found, because RemoveRow reads the row's
        ' index.
        If Not cRow Is Nothing Then
            RemoveRow(cRow)
            UpdateDialogItemsByCell(ultraGridData.ActiveCell)
        End If
    End Sub

    ' Rename Column
    Private Sub btnRenameCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameCol.Click
        Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
        If Not cActCell Is Nothing Then
            ' Renaming goes ahead only when the active cell is the same object as the one stored
            ' in m_cPrevActiveCell.
            If cActCell Is m_cPrevActiveCell Then
                Dim iIndex As Integer = cActCell.Column.Index
                RenameColumn(cActCell.Column)
            End If
        End If
    End Sub

    ' Remove Column
    Private Sub btnRemoveCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveCol.Click
        Dim cActCell As UltraWinGrid.UltraGridCell = ultraGridData.ActiveCell
        If Not cActCell Is Nothing Then
            ' As with rename, the column is removed only if the active cell is the same object as
            ' m_cPrevActiveCell; the buttons are then refreshed because the active cell may have
            ' changed.
            If cActCell Is m_cPrevActiveCell Then
                Dim iIndex As Integer = cActCell.Column.Index
                RemoveColumn(cActCell.Column)
                UpdateDialogItemsByCell(ultraGridData.ActiveCell)
            End If
        End If
    End Sub

    ' Add Column
    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColAdd.Click
        ' The status label is cleared first so that an earlier message, such as RemoveColumn's
        ' system-parameter refusal, is not left next to a new column.
        tsLabelStatus.Text = ""
        AddColumnToGrid()
    End Sub

#End Region

#Region "Menu Contextual Column"

    ' Rename Column
    Private Sub RenameColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem.Click
        ' The target column comes from the context menu's Tag, which must hold an UltraGridColumn
        ' when the menu item is clicked.
        Dim cColumn As UltraWinGrid.UltraGridColumn = MenuContextColumn.Tag
        RenameColumn(cColumn)
    End Sub

    ' Remove Column
    Private Sub RemoveColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveColumnToolStripMenuItem.Click
        Dim cColumn As UltraWinGrid.UltraGridColumn = MenuContextColumn.Tag
        RemoveColumn(cColumn)
    End Sub
#End Region

#Region "Menu Contextual Row"

    ' Add Row
    Private Sub AddRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRowToolStripMenuItem.Click
        ' The context menu's Tag gives the row; if it is Nothing, InsertRow appends a row at the
        ' end.
        Dim cRow As UltraWinGrid.UltraGridRow = MenuContextRow.Tag
        InsertRow(cRow)
    End Sub

    ' Remove Row
    Private Sub RemoveRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRowToolStripMenuItem.Click
        Dim cRow As UltraWinGrid.UltraGridRow = MenuContextRow.Tag
        RemoveRow(cRow)
    End Sub
#End Region

#Region "Image Tab Control"

    ' Create the preview image (maybe you'll also create the preview file)
    Private Sub tsBtnImgCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgCreate.Click
        CreatePreviewImage()
        ' To reduce duplicate image creation during okay/cancel
        m_bImageUpdated = True
    End Sub

    ' Launching user custom image file selection
    Private Sub tsBtnImgSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgSelect.Click
        SelectPreviewImageFile()
        ' To reduce duplicate image creation during okay/cancel
        m_bImageUpdated = True
    End Sub

    ' Preview the current set image/preview file
    Private Sub tsBtnImgPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnImgPreview.Click
        DisplayPreviewImage()
    End Sub

#End Region

#Region "Edit Toolbar"

    ' Perform the Undo action
    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        ' Each edit action changes the grid's state, so the menu items' enabled states are
        ' recomputed after each one.
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.Undo)
        UpdateButtonEnabledStates()
    End Sub

    ' Perform the Redo action
    Private Sub RedoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.Redo)
        UpdateButtonEnabledStates()
    End Sub

    ' Perform the Cut action
    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.Cut)
        UpdateButtonEnabledStates()
    End Sub

    ' Perform the Copy action
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.Copy)
        UpdateButtonEnabledStates()
    End Sub

    ' Perform the Paste action
    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.Paste)
        UpdateButtonEnabledStates()
    End Sub

    ' Perform the Delete action
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        ultraGridData.PerformAction(UltraWinGrid.UltraGridAction.DeleteCells)
        UpdateButtonEnabledStates()
    End Sub

#End Region

#Region "Tools Toolbar"

    ' Refresh the Current parameters, adding missing & removing column left
    Private Sub btnRefreshParamCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshParamCols.Click
        ' Both the parameter grid and the Excel field grid are checked against the parameters of
        ' m_objShape.
        Utils.verifyExistingParameters(m_objShape, ultraGridData)
        Utils.verifyExistingExcelFieldParameters(m_objShape, Me.GridExcelFields)
    End Sub
#End Region

    ' Resizing columns of Excel grid
    Private Sub TabData_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabData.SelectedTabChanged
        ' Index 1 is the second tab, the one holding the Excel grid; its columns are resized only
        ' when that tab is selected.
        If e.Tab.Index = 1 Then
            ResizeExcelGridColumns()
        End If
    End Sub

#End Region

#Region "Export 2D"
    Private Sub tsBtnExport2D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsBtnExport2D.Click
        ' The host application's window handle is wrapped so that it can be given to ShowDialog as
        ' the owner, which keeps the export dialog modal over the host window.
        Dim iHwnd As Integer = m_objShape.application.hwnd
        Dim hwnd As New Win32HWNDWrapper(iHwnd)
        Dim frmdlg As New dlgExport2D()
        frmdlg.ParamGrid = ultraGridData
        frmdlg.ParametricShape = m_objShape
        frmdlg.ParametricIZElement = m_cIZElement
        frmdlg.ShowDialog(hwnd)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once
        ' the modal call returns.
        frmdlg.Dispose()
    End Sub
#End Region

#Region "Button/Toolbar OK/Cancel/Apply"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Apply saves the search folders first and then the element attribute, while OK does the
        ' same two steps in the opposite order after saving the window position.
        Utils.SetExcelSearchFolders(txtSearchFolders.Text)
        SaveElementAttribute()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        SaveSettings()
        SaveElementAttribute()
        Utils.SetExcelSearchFolders(txtSearchFolders.Text)
    End Sub

#End Region

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim PROLic As New IPROMain.IPROLic(m_cIZBaseApp)
        PROLic.showInformations(Utils.GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        PROLic = Nothing
    End Sub


#Region "ToolBar & Context Menu update"

    ' Update the Buttons enabled state
    Private Sub UpdateButtonEnabledStates()
        ' Each edit menu item mirrors whether the grid would accept the matching keyboard action
        ' in its current state.
        CopyToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.Copy)
        CutToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.Cut)
        PasteToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.Paste)
        UndoToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.Undo)
        RedoToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.Redo)
        DeleteToolStripMenuItem.Enabled = CanPerformAction(UltraWinGrid.UltraGridAction.DeleteCells)
    End Sub

    ' Return TRUE if the action specified by the browser action object can be performed.
    Private Function CanPerformAction(ByVal action As UltraWinGrid.UltraGridAction) As Boolean
        ' IsActionAllowed compares the action's required and disallowed state flags in the key
        ' action mappings with the grid's CurrentState.
        Return (ultraGridData.KeyActionMappings.IsActionAllowed(action, ultraGridData.CurrentState))
    End Function

#End Region

    ''' <summary>
    ''' Update Row/Column management button state according to active cell
    ''' </summary>
    Private Sub UpdateDialogItemsByCell(ByVal cActCell As UltraWinGrid.UltraGridCell)
        ' With an active cell, the buttons follow that cell's row; without one, they fall back to
        ' the first selected row, and with neither, all of them stay disabled.
        If Not cActCell Is Nothing Then
            ' Enable buttons
            Dim iIndex As Integer = cActCell.Row.Index
            ' Row Down is enabled only if a row exists below and Row Up only if one exists above;
            ' in a 3-row grid, index 0 enables only Down and index 2 enables only Up.
            If iIndex < ultraGridData.Rows.Count - 1 Then
                btnRowDown.Enabled = True
            Else
                btnRowDown.Enabled = False
            End If

            If iIndex > 0 Then
                BtnRowUp.Enabled = True
            Else
                BtnRowUp.Enabled = False
            End If


            ' Activate row management button
            btnInsertRow.Enabled = True
            btnDeleteRow.Enabled = True

            ' The column buttons are disabled first, so they remain off if the lookup below throws
            ' or the column is not Custom.
            btnRenameCol.Enabled = False
            btnRemoveCol.Enabled = False

            Try
                Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource
                Dim udc As UltraWinDataSource.UltraDataColumn = _
                    udsSrc.Band.Columns(cActCell.Column.Key)
                ' Only columns whose data source Tag is "Custom" can be renamed or removed with
                ' these buttons.
                If udc.Tag = "Custom" Then
                    btnRenameCol.Enabled = True
                    btnRemoveCol.Enabled = True
                Else
                    btnRenameCol.Enabled = False
                    btnRemoveCol.Enabled = False
                End If
            Catch ex As Exception

            End Try
        Else
            ' Without an active cell every button starts off, and only a selected row turns the
            ' row buttons back on; column buttons need an active cell.
            btnRowDown.Enabled = False
            BtnRowUp.Enabled = False
            btnInsertRow.Enabled = False
            btnDeleteRow.Enabled = False

            btnRenameCol.Enabled = False
            btnRemoveCol.Enabled = False

            Dim iIndex As Integer
            ' A row is selected
            If ultraGridData.Selected.Rows.Count > 0 Then
                iIndex = ultraGridData.Selected.Rows(0).Index
                If iIndex < ultraGridData.Rows.Count - 1 Then
                    btnRowDown.Enabled = True
                Else
                    btnRowDown.Enabled = False
                End If

                If iIndex > 0 Then
                    BtnRowUp.Enabled = True
                Else
                    BtnRowUp.Enabled = False
                End If

                ' Activate row management button
                btnInsertRow.Enabled = True
                btnDeleteRow.Enabled = True
            End If
        End If
    End Sub

    Private Sub SaveSettings()
        ' SaveSetting writes each value as a string under the current user's VB and VBA Program
        ' Settings registry key, using this application and section name.
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height)
    End Sub

    ''' <summary>
    ''' 20/02/2013 1.37 : line management
    ''' </summary>
    Private Sub InsertRow(ByVal cRow As UltraWinGrid.UltraGridRow)
        ' Rows are added through the data source, and the grid shows them by binding.
        Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource
        If Not cRow Is Nothing Then
            ' Insert puts the new empty row at the target's index and shifts the target down; for
            ' a target at index 2, the new row becomes index 2 and the old row moves to index 3.
            udsSrc.Rows.Insert(cRow.Index)
        Else
            udsSrc.Rows.Add()
        End If
    End Sub

    Private Sub RemoveRow(ByVal cRow As UltraWinGrid.UltraGridRow)
        Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        ' cRow must not be Nothing, because its index is read directly.
        udsSrc.Rows.RemoveAt(cRow.Index)
        ' With the default step of 1 this loop runs only when the grid has at most one row left:
        ' from 1 row it adds one empty row, and from 0 rows it adds two.
        For i As Integer = ultraGridData.Rows.Count To 1
            udsSrc.Rows.Add()
        Next

    End Sub

    ''' <summary>
    ''' A column counts as empty only if every cell holds DBNull; an empty string or a zero counts
    ''' as a value.
    ''' </summary>
    Private Function ColumnIsEmpty(ByVal cColumn As UltraWinGrid.UltraGridColumn) As Boolean
        Dim bIsEmpty As Boolean = True

        Dim value As Object
        For i As Integer = 0 To ultraGridData.Rows.Count - 1
            value = ultraGridData.Rows(i).Cells(cColumn.Index).Value
            ' The scan stops at the first non-null cell, so its cost depends on how soon a value
            ' is found.
            If Not IsDBNull(value) Then
                bIsEmpty = False
                Exit For
            End If
        Next

        Return bIsEmpty
    End Function

    Private Sub RemoveColumn(ByVal cColumn As UltraWinGrid.UltraGridColumn)
        Dim udsSrc As UltraWinDataSource.UltraDataSource = ultraGridData.DataSource

        Dim udc As UltraWinDataSource.UltraDataColumn
        ' The first pass finds the data column with exactly the same key (case-sensitive) and
        ' decides from its Tag whether the column may be removed; if no key matches, no check is
        ' made and the second pass runs anyway.
        For i As Integer = 0 To udsSrc.Band.Columns.Count - 1
            udc = udsSrc.Band.Columns(i)
            If udc.Key = cColumn.Key Then
                If udc.Tag = "Parameter" Then
                    ' Backslashes are removed from the key to get the parameter name, so a key of
                    ' "A\B" is looked up as "AB".
                    Dim strElemName As String = udc.Key.Replace("\", "")
                    ' A Parameter column is refused only if the shape still has that parameter and
                    ' the column holds data; if the parameter is gone or the column is empty,
                    ' removal goes ahead.
                    If Utils.ParameterExist(m_objShape, strElemName) Then
                        If Not ColumnIsEmpty(cColumn) Then
                            MessageBox.Show(My.Resources.SN_IMPOSSIBLE_REMOVE_COLUMN, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If
                Else
                    ' Any Tag other than Parameter or Custom blocks removal, and the reason is
                    ' shown in the status bar instead of a message box.
                    If udc.Tag <> "Custom" Then
                        tsLabelStatus.Text = My.Resources.SN_IMPOSSIBLE_REMOVE_SYSTEMPARAM
                        Exit Sub
                    End If
                End If
                Exit For
            End If
        Next

        Dim udcDestroy As UltraWinDataSource.UltraDataColumn
        ' The second pass matches keys without regard to case and removes only the first matching
        ' column.
        For i As Integer = 0 To udsSrc.Band.Columns.Count - 1
            udcDestroy = udsSrc.Band.Columns(i)
            If udcDestroy.Key.ToLower = cColumn.Key.ToLower Then
                udsSrc.Band.Columns.Remove(udcDestroy.Key)
                Exit For
            End If
        Next
    End Sub

End Class

End Namespace
