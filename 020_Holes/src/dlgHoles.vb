' Partial half of a Windows Forms dialog that holds its designer-managed parts: the Dispose
' override, the declarations of the controls, image lists and error providers the dialog shows, a
' set of private state fields, and two user32 entry points with the key-message constants that go
' with them. The code in the other half of the partial class reads and writes these fields and
' controls.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports ICAOCommon
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on the explicit dispose path (disposing True); on the
        ' finalizer path managed objects are left alone, and the Nothing check covers a form whose
        ' designer created no container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs on every path, so the form's own window and child controls are
        ' released even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods elsewhere in the partial class bind to these controls'
    ''' events through Handles clauses.
    ''' </summary>
    Friend WithEvents lblThreadDepth As Label
    Friend WithEvents txtThreadDepth As TextBox
    Friend WithEvents PicThreadPreview As PictureBox
    Friend WithEvents txtPitch As TextBox
    Friend WithEvents lblP As Label
    Friend WithEvents lblThreadPitch As Label
    Friend WithEvents txtCallout As TextBox
    Friend WithEvents ToggleCallout As CheckBox
    Friend WithEvents ToggleCalloutTD As CheckBox
    Friend WithEvents toggleCalloutP As CheckBox
    Friend WithEvents ToggleCalloutC As CheckBox
    Friend WithEvents ToggleCalloutD1 As CheckBox
    Friend WithEvents ToggleCalloutH As CheckBox
    Friend WithEvents btnReduceDialog As Button
    Friend WithEvents ImageListSimpleHoles As ImageList
    Friend WithEvents ImageListTreeView As ImageList
    Friend WithEvents ImageListHead As ImageList
    Friend WithEvents ImageListCBoreHoles As ImageList
    Friend WithEvents ImageListCSinkHoles As ImageList
    Friend WithEvents ImageListCBoreSinkHoles As ImageList
    Friend WithEvents GroupSettings As GroupBox
    Friend WithEvents BtnSaveSettings As Button
    Friend WithEvents ComboSettings As ComboBox
    Friend WithEvents btnApplySetting As Button
    Friend WithEvents btnDeleteSetting As Button
    Friend WithEvents UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents PanelLicExpired As Panel
    Friend WithEvents lblLicExpired As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents ErrorProvider As ErrorProvider
    Friend WithEvents TreeViewHoles As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToggleTriBall As CheckBox
    Friend WithEvents lblDReal As Label
    Friend WithEvents lblActualD As Label
    Friend WithEvents btnLoadSettings As Button
    Friend WithEvents ErrCBore As ErrorProvider
    Friend WithEvents ToggleLoadStandardAuto As CheckBox
    Friend WithEvents ComboUOM As ComboBox
    Friend WithEvents lblThreadPerInch As Label

    ''' <summary>
    ''' None of these fields has an initializer, so Booleans start as False, numeric fields as zero
    ''' and object references as Nothing.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' The Object-typed fields are late-bound, so member calls on them are resolved only at run
    ''' time.
    ''' </summary>
    Private m_objShapeHole As Object
    Private m_objPartToDrill As Object
    Private m_objPage As Object
    Private m_dblLungPart As Double
    Private m_dblLungPartUOM As Double
    Private m_iPrecision As Integer
    Private m_HoleArrList As ArrayList
    Private m_bOnInit As Boolean
    Private m_bOnStartup As Boolean
    Private m_bLicenseExpired As Boolean
    Private m_cICParentMatrix As ICMatrix4d
    Private m_bDontUpdateHole As Boolean
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp

    ''' <summary>
    ''' These are the Win32 message codes for key-down (0x100) and key-up (0x101), suitable as the
    ''' wMsg argument of apiPostMessage.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' PostMessageA queues the message on the target window's thread and returns without waiting
    ''' for it to be handled.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

End Class
