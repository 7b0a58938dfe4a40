' Declares the designer-managed half of a Windows Forms dialog: the control fields for its tabs,
' buttons and status bar, plus private state for the class's own code. Controls are grouped by
' name prefix, and each of the Spur, Rack, Bevel, Sprocket and Pulley groups has a preview
' picture, combo boxes, text fields and a pair of check boxes. Dispose releases the designer's
' component container before the base form tears itself down. Private fields hold edit and init
' flags, a placement, shape references and one object per gear type. Two user32 imports let the
' form move keyboard focus and queue window messages, with key-down and key-up message ids defined
' for them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even when disposing the container
        ' throws, so the window handle and child controls are still released.
        Try
            ' Managed components are touched only when disposing is True, meaning an explicit
            ' Dispose call; on the finalizer path (False) they may already have been collected.
            ' The Nothing check skips the call when components was never assigned.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container disposes every component it holds, so those components
                ' need no separate cleanup here.
                components.Dispose()
            End If
        Finally
            ' Called last on both paths, so the base class releases its own resources only after
            ' the derived ones are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, and assigning a new control to one
    ''' of these fields moves those handlers to it. Friend makes every control reachable from
    ''' elsewhere in the same assembly.
    ''' </summary>
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    ''' <summary>
    ''' These BOM options are plain check boxes, each holding a True/False state in Checked, while
    ''' ComboPNMode offers a choice from a list.
    ''' </summary>
    Friend WithEvents TogglePartNameUsingDescr As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Gear-type tabs use the Infragistics UltraTabControl rather than the WinForms one. Its pages
    ''' are UltraTabPageControl instances, and only the first of the five has a type-specific name.
    ''' </summary>
    Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents PageSpur As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' In the spur group the preview, combos and text boxes share the Spur prefix, while the
    ''' numbered labels beside them carry no such link in their names.
    ''' </summary>
    Friend WithEvents PicSpurPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboSpurType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSpurZ As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSpurM As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSpurM As System.Windows.Forms.TextBox
    Friend WithEvents txtSpurI As System.Windows.Forms.TextBox
    Friend WithEvents lblSpurI As System.Windows.Forms.Label
    Friend WithEvents txtSpurZ As System.Windows.Forms.TextBox
    Friend WithEvents ComboSpurMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSpurA As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSpurB As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSpurDM As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSpurD1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSpurH As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Image lists are declared only for the spur, sprocket and pulley groups; the rack and bevel
    ''' previews have none here.
    ''' </summary>
    Friend WithEvents ImageListSpur As System.Windows.Forms.ImageList
    Friend WithEvents PicRackPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboRackType As System.Windows.Forms.ComboBox
    Friend WithEvents txtRackLength As System.Windows.Forms.TextBox
    Friend WithEvents ComboRackMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboRackDIM As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboRackM As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtRackL As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtRackB As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtRackHd As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtRackA As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtRackHo As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtRackZ As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PicBevelPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBevelType As System.Windows.Forms.ComboBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ComboBevelZ As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBevelRate As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBevelM As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtBevelF As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtBevelA As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtBevelLM As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtBevelD1 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtBevelDM As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtBevelDE As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtBevelDP As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtBevelZ As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents PicSprocketPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboSprocketMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents ComboNumCorone As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSprocketZ As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents ComboSprocketModel As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSprocketType As System.Windows.Forms.ComboBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketA As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketB As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketD1 As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketDM As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketDP As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketDe As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents ImageListSprocket As System.Windows.Forms.ImageList
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketDr As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketLi As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents txtSprocketP As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents PicPulleyPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ComboPulleyMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents ComboPulleyZ As System.Windows.Forms.ComboBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents ComboPulleyType As System.Windows.Forms.ComboBox
    Friend WithEvents txtPulleyNF As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyL As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyF As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyD As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyDM As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyDF As System.Windows.Forms.TextBox
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyDE As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents txtPulleyDP As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    ''' <summary>
    ''' Despite the txt prefix, these three are Label controls, so code can set their Text but the
    ''' user cannot type into them, unlike the neighbouring spur TextBox fields.
    ''' </summary>
    Friend WithEvents txtSpurDP As System.Windows.Forms.Label
    Friend WithEvents txtSpurDF As System.Windows.Forms.Label
    Friend WithEvents txtSpurDE As System.Windows.Forms.Label
    ''' <summary>
    ''' Each gear group has one Authored and one Fast check box. They are independent CheckBox
    ''' controls, not radio buttons, so nothing in the controls themselves stops both from being
    ''' checked at once.
    ''' </summary>
    Friend WithEvents ToggleAuthoredSpur As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastSpur As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuthoredRack As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastRack As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuthoredBevel As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastBevel As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBevelMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleAuthoredSprocket As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastSprocket As System.Windows.Forms.CheckBox
    Friend WithEvents ImageListPulley As System.Windows.Forms.ImageList
    Friend WithEvents ToggleAuthoredPulley As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastPulley As System.Windows.Forms.CheckBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The custom tab pairs a title combo and a value combo with a DataGridView.
    ''' </summary>
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' ToggleTriBall is a check box declared apart from btnTriBall above, sharing only the TriBall
    ''' suffix with that button.
    ''' </summary>
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Five labels named lblUOM1 through lblUOM5, numbered rather than tied to a gear group by
    ''' name.
    ''' </summary>
    Friend WithEvents lblUOM1 As System.Windows.Forms.Label
    Friend WithEvents lblUOM2 As System.Windows.Forms.Label
    Friend WithEvents lblUOM3 As System.Windows.Forms.Label
    Friend WithEvents lblUOM4 As System.Windows.Forms.Label
    Friend WithEvents lblUOM5 As System.Windows.Forms.Label
    Friend WithEvents ComboPulleyFamily As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' StatusLabel and StatusLabelDatFile are ToolStripStatusLabel items, which are ToolStripItems
    ''' rather than Controls, so they live in the strip's Items collection instead of a Controls
    ''' collection.
    ''' </summary>
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' These flags start as False when the form is constructed, and nothing in this part of the
    ''' class sets them.
    ''' </summary>
    Private m_bOnEdit As Boolean
    Private m_bOnInit As Boolean
    Private m_bDontUpdate As Boolean
    Private m_bUpdateComponent As Boolean
    Private m_cPlacement As Placement

    ''' <summary>
    ''' Typed as Object, so these fields accept any reference, and any member called on them is
    ''' bound at run time without a compile-time check.
    ''' </summary>
    Private m_objShapePart As Object
    Private m_objShapePart1 As Object
    ''' <summary>
    ''' COM interop interface reference that starts as Nothing, so code must assign it before
    ''' calling through it.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement

    ''' <summary>
    ''' Integer field that starts at 0 until assigned.
    ''' </summary>
    Private m_iGearType As Integer

    ''' <summary>
    ''' One field per gear type, each Nothing until assigned, so code must create or assign an
    ''' instance before reading its members.
    ''' </summary>
    Private m_cSpur As Spur
    Private m_cRack As Rack
    Private m_cBevel As Bevel
    Private m_cSprocket As Sprocket
    Private m_cPulley As Pulley

    ''' <summary>
    ''' Win32 message identifiers: WM_KEYDOWN is 0x100 and WM_KEYUP is 0x101, the values passed as
    ''' wMsg for a key press and a key release.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    ''' <summary>
    ''' SetFocus gives keyboard focus to the window whose handle is passed and returns the handle
    ''' that had focus before, or zero on failure. It works only for windows attached to the calling
    ''' thread's message queue.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' The A suffix selects the ANSI entry point. PostMessage only queues the message and returns without
    ''' waiting for it to be handled; a nonzero result means it was queued, not that it was
    ''' processed.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

End Class
