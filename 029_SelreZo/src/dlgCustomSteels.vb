' Defines the designer-side half of a Windows Forms dialog for placing and editing custom steel
' parts through the IronCAD interop API. It holds the dialog's standard controls and its
' Infragistics list, popup and tooltip controls, and releases its component container on disposal.
' It also keeps the dialog's working state: whether it is editing or still initialising, the
' placement, target shape, element, page, control-point index and arrow shapes. Two user32
' functions, SetFocus and PostMessageA, are declared with the key-down and key-up message codes,
' so the dialog can move focus to a native window and queue keystrokes to it without waiting.
Imports System.Runtime.InteropServices

Imports interop.ICApiIronCAD
Imports interop.IcConstants

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so the managed container
            ' is left alone then. The Nothing check covers a form whose designer created no
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form call must always run because it destroys the window handle and
            ' releases the controls the form owns.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses. Friend
    ''' scope lets other code in the same assembly reach the controls directly.
    ''' </summary>
    Friend WithEvents ComboGroup As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblLen As System.Windows.Forms.Label
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    ''' <summary>
    ''' This manager supplies the tooltips shown over the dialog's controls in place of the standard
    ''' WinForms ToolTip component.
    ''' </summary>
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents TogglePartNameUsingDescr As System.Windows.Forms.CheckBox
    Friend WithEvents btnCalcLen As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ToggleAuthored As System.Windows.Forms.CheckBox
    Friend WithEvents GroupEnds As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleEnds As System.Windows.Forms.CheckBox
    Friend WithEvents OptPosTop As System.Windows.Forms.RadioButton
    Friend WithEvents OptPosLat As System.Windows.Forms.RadioButton
    Friend WithEvents btnRot2 As System.Windows.Forms.Button
    Friend WithEvents btnRot1 As System.Windows.Forms.Button
    Friend WithEvents lblAngleE As System.Windows.Forms.Label
    Friend WithEvents lblAngleS As System.Windows.Forms.Label
    Friend WithEvents txtAngleEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtAngleStart As System.Windows.Forms.TextBox
    Friend WithEvents ComboOrientEnd As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleEndSection As System.Windows.Forms.CheckBox
    Friend WithEvents ComboOrientStart As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleStartSection As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleCreateJTAttach As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The Infragistics popup containers and drop-down buttons declared here and below host the
    ''' ends options and the steel list view in drop-down panels.
    ''' </summary>
    Friend WithEvents PopupContainerEnds As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents dropBtnEnds As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboRound As System.Windows.Forms.ComboBox
    Friend WithEvents UltraListViewSteels As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents dropBtnSteels As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerSteels As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents ComboElement As System.Windows.Forms.ComboBox
    Friend WithEvents btnTop2 As System.Windows.Forms.Button
    Friend WithEvents BtnTop1 As System.Windows.Forms.Button
    Friend WithEvents btnTop As System.Windows.Forms.Button
    Friend WithEvents ToolView As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownView As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsListDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListTiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboIShapeActive As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' This second tool strip holds a drop-down whose three items choose whether a configuration is
    ''' applied at part, assembly or scene level.
    ''' </summary>
    Friend WithEvents tsApplyConfig As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsApplyConfPart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyConfAss As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyConfScene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSettings As System.Windows.Forms.Button

  ''' <summary>
  ''' These two flags split the dialog's behaviour. One marks editing an existing part rather than
  ''' creating one. The other marks the setup phase, so change events raised while controls are
  ''' being filled can be told apart from user input.
  ''' </summary>
  Private m_bOnEdit As Boolean                          'to know the case of personalized Part
  Private m_bOnInit As Boolean                          'flag to know the dialog setting phase
  Private m_cPlacement As Placement                     'placement of the personalized part
  Private m_objShapePart As Object                      'shape to install personalized part 
  ''' <summary>
  ''' The element is typed against the IronCAD interop interface, while the shape and page fields
  ''' are late-bound Object references.
  ''' </summary>
  Private m_cIZElement As interop.ICApiIronCAD.IZElement
  Private m_cCompToEdit As SelreZo          'component to modify

  Private m_objPage As Object                         'current page
  Private m_iIdxPoint As Integer 'index to the current control point on the shape

  'popup for edit
  Private m_objShapeArrowDrop As Object               'shape of the arrow for dropping part 
  Private m_objShapeArrowLand As Object               'shape of the arrow for landing part  

  ''' <summary>
  ''' These are the standard Win32 codes for a key being pressed and released. With PostMessage the
  ''' wParam carries the virtual-key code, so a keystroke is sent as one message of each code.
  ''' </summary>
  Private Const WM_KEYDOWN As Integer = &H100
  Private Const WM_KEYUP As Integer = &H101
  ''' <summary>
  ''' SetFocus moves keyboard focus to the window with the given handle. It returns the handle that
  ''' had focus before, or zero when the call fails.
  ''' </summary>
  Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32
  ''' <summary>
  ''' PostMessageA is the ANSI entry point. The callers pass no lParam (0). PostMessage only queues the
  ''' message and returns at once. A nonzero result
  ''' means the message was queued; zero means it failed.
  ''' </summary>
  Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
End Class
