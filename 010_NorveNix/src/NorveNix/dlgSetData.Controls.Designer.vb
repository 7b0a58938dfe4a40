Namespace NorveNix
Partial Class dlgSetData
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents ultraGridData As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnColAdd As System.Windows.Forms.Button
    Friend WithEvents btnRowDown As System.Windows.Forms.Button
    Friend WithEvents BtnRowUp As System.Windows.Forms.Button
    Friend WithEvents PanelCommand As System.Windows.Forms.Panel
    Friend WithEvents tsLabelStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuContextColumn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuContextRow As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PicturePreview As System.Windows.Forms.PictureBox
    Friend WithEvents ImageListMaterial As System.Windows.Forms.ImageList
    Friend WithEvents txtMaterial As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents TreeMaterial As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToolStripBOMGrid As System.Windows.Forms.ToolStrip
    Friend WithEvents tsBtnPreviewPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UltraGridWordWriter As Infragistics.Win.UltraWinGrid.WordWriter.UltraGridWordWriter
    Friend WithEvents UltraGridExcelExporter As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
    Friend WithEvents UltraGridDocumentExporter As Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ImportFromMSExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFromCSVFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBtnImgCreate As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnImgSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnImgPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PictureMaterial As System.Windows.Forms.PictureBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnRemoveCol As System.Windows.Forms.Button
    Friend WithEvents btnRenameCol As System.Windows.Forms.Button
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Friend WithEvents btnInsertRow As System.Windows.Forms.Button
    Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ExportToMSExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
End Class
End Namespace
