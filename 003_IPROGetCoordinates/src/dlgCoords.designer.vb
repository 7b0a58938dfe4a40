<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCoords
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCoords))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsBtnDeleteRows = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsExportTOExcel = New System.Windows.Forms.ToolStripButton()
        Me.tsExportTODXF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnShowGlobal = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnShowLocal = New System.Windows.Forms.ToolStripButton()
        Me.tsDisplayArrow = New System.Windows.Forms.ToolStripButton()
        Me.UltraDataSource = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.GridCoords = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.UltraGridExcelExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
        Me.ToolStrip1.SuspendLayout()
        CType(Me.UltraDataSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridCoords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnDeleteRows, Me.ToolStripSeparator1, Me.tsExportTOExcel, Me.tsExportTODXF, Me.ToolStripSeparator2, Me.tsBtnShowGlobal, Me.tsBtnShowLocal, Me.tsDisplayArrow})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsBtnDeleteRows
        '
        Me.tsBtnDeleteRows.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnDeleteRows.Image = Global.IPROGetCoordinates.My.Resources.Resources.ConfDel
        resources.ApplyResources(Me.tsBtnDeleteRows, "tsBtnDeleteRows")
        Me.tsBtnDeleteRows.Name = "tsBtnDeleteRows"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tsExportTOExcel
        '
        Me.tsExportTOExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsExportTOExcel.Image = Global.IPROGetCoordinates.My.Resources.Resources.excel
        resources.ApplyResources(Me.tsExportTOExcel, "tsExportTOExcel")
        Me.tsExportTOExcel.Name = "tsExportTOExcel"
        '
        'tsExportTODXF
        '
        Me.tsExportTODXF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsExportTODXF.Image = Global.IPROGetCoordinates.My.Resources.Resources.DXF
        resources.ApplyResources(Me.tsExportTODXF, "tsExportTODXF")
        Me.tsExportTODXF.Name = "tsExportTODXF"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tsBtnShowGlobal
        '
        Me.tsBtnShowGlobal.Checked = True
        Me.tsBtnShowGlobal.CheckOnClick = True
        Me.tsBtnShowGlobal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsBtnShowGlobal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowGlobal.Image = Global.IPROGetCoordinates.My.Resources.Resources._004_triade_Globale
        resources.ApplyResources(Me.tsBtnShowGlobal, "tsBtnShowGlobal")
        Me.tsBtnShowGlobal.Name = "tsBtnShowGlobal"
        '
        'tsBtnShowLocal
        '
        Me.tsBtnShowLocal.Checked = True
        Me.tsBtnShowLocal.CheckOnClick = True
        Me.tsBtnShowLocal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsBtnShowLocal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowLocal.Image = Global.IPROGetCoordinates.My.Resources.Resources._003_triade_Locale
        resources.ApplyResources(Me.tsBtnShowLocal, "tsBtnShowLocal")
        Me.tsBtnShowLocal.Name = "tsBtnShowLocal"
        '
        'tsDisplayArrow
        '
        Me.tsDisplayArrow.CheckOnClick = True
        Me.tsDisplayArrow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDisplayArrow.Image = Global.IPROGetCoordinates.My.Resources.Resources._002_mostra_freccia
        resources.ApplyResources(Me.tsDisplayArrow, "tsDisplayArrow")
        Me.tsDisplayArrow.Name = "tsDisplayArrow"
        '
        'GridCoords
        '
        resources.ApplyResources(Me.GridCoords, "GridCoords")
        Me.GridCoords.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.GridCoords.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GridCoords.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.GridCoords.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.AlignWithDataRows
        Me.GridCoords.DisplayLayout.GroupByBox.Hidden = True
        Me.GridCoords.DisplayLayout.MaxColScrollRegions = 1
        Me.GridCoords.DisplayLayout.MaxRowScrollRegions = 1
        Me.GridCoords.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GridCoords.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.GridCoords.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.GridCoords.Name = "GridCoords"
        '
        'dlgCoords
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridCoords)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCoords"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.UltraDataSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridCoords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsBtnDeleteRows As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsExportTOExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsDisplayArrow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnShowGlobal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnShowLocal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsExportTODXF As System.Windows.Forms.ToolStripButton
    Friend WithEvents UltraDataSource As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents GridCoords As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraGridExcelExporter As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
End Class
