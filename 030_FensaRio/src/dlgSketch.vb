' Holds part of the sketch dialog form: its tool strip buttons, combo boxes, timer and status
' label, the objects currently being edited, and a native focus call. WithEvents on the controls
' lets Handles clauses bind to their events. The remaining fields keep per-dialog state, one
' reference of each kind at a time.
Imports WW.Cad.Drawing
Imports IRONCADLib

Imports System.Windows.Forms
Imports GARDENIASafeLib.SafeLib
Imports IRONCADSketcherExtension
Imports GARDENIAModelsClass.GARDENIAModels

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgSketch
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboPolyH As System.Windows.Forms.ComboBox
    Friend WithEvents ComboPolyTh As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWinDoorDist As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWinDoorW As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWinDoorH As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCameraHeight As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCameraAngle As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLigthDist As System.Windows.Forms.ComboBox
    Friend WithEvents tsBtnSetUnit As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents tsTogglePrjSnap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsBtnSetUnit1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsLblPrompt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsBtnOpenImageRefFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnHideImageRefFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnShowImageRefFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' The sketcher application object this dialog works through, held for the lifetime of the
    ''' form.
    ''' </summary>
    Private m_cICApp As ICAppSketcher

    ''' <summary>
    ''' Each active-object field holds at most one object and is Nothing until assigned. The roof is
    ''' typed as Floor, so any code that accepts a Floor also accepts it.
    ''' </summary>
    Private m_cActiveWall As Wall
    Private m_cActiveCamera As Camera
    Private m_cActiveWinDoor As WinDoor
    Private m_cActiveFloor As Floor
    Private m_cActiveRoof As Floor
    Private m_cActivePoly As Polyline
    Private m_cActiveLigth As Ligth
    Private m_cMeasure As Measurement
    ''' <summary>
    ''' Like every Boolean field in VB, it starts False.
    ''' </summary>
    Private m_bOnInit As Boolean

    ''' <summary>
    ''' Keeping two separate fields lets the polygon swatch selection change without affecting the
    ''' other selection.
    ''' </summary>
    Private CurrSwatch As Panel 'puntatore al Panel che è al momento selezionato
    Private CurrPSwatch As Panel 'puntatore al Panel che è al momento selezionato (per poligoni)

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Win32 SetFocus gives keyboard focus to the window whose handle is passed. It returns the
    ''' handle of the previously focused window, or zero on failure.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32


#End Region


End Class
