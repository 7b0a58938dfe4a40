' Windows Forms dialog class holding the designer-side declarations for a form built from standard
' and Infragistics controls: edit menu items, an export button, a unit-of-measure combo box, a tab
' control with two pages, a grid of fields, and a folder search box with its selection button. It
' also disposes the designer component container and declares private state fields for the form,
' such as an application and element reference, several flags, a position and a previously active
' grid cell.
Imports interop.ICApiIronCAD

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports GARSAVIKMain
Imports Infragistics
Imports Infragistics.Documents
Imports Infragistics.Documents.Excel

Imports Infragistics.Win.UltraWinGrid.ExcelExport

Imports IRN = GARSAVIKGetICOpenDialogs
Imports System.Linq.Expressions

Namespace NorveNix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), and only
            ' if the designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBtnExport2D As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboUOM As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefreshParamCols As System.Windows.Forms.Button
    Friend WithEvents TabData As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GridExcelFields As System.Windows.Forms.DataGridView
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSearchFolders As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Private m_cIZBaseApp As IZBaseApp
    Private m_cIZElement As IZElement
    Private m_bOnInit As Boolean
    Private m_objShape As Object

    Private m_bParamApplied As Boolean

    Private m_bImageUpdated As Boolean
    ''' <summary>
    ''' The constant has no As clause, so it takes the Integer type of its literal, 1.
    ''' </summary>
    Private Const MIN_ROWS = 1 ' Minimo numero di righe
    Private m_iPos As Integer
    Private m_bKeyControl As Boolean
    ''' <summary>
    ''' This holds a reference to a grid cell and is Nothing until a cell is assigned to it.
    ''' </summary>
    Private m_cPrevActiveCell As Infragistics.Win.UltraWinGrid.UltraGridCell

End Class
End Namespace
