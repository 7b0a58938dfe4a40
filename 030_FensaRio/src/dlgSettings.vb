' A Windows Forms dialog declaring the controls it holds: check boxes, combo boxes, color pickers,
' a list view, picture boxes and buttons, plus two panel references. The constructor builds the
' controls, and Dispose releases the component container before the base form is disposed.
Imports WW.Cad.Math
Imports CivilAPS
Imports IPROMain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' Components are released only on an explicit dispose, not during finalization, and
            ' only if a container exists.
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
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to a
    ''' field moves the handlers with it.
    ''' </summary>
    Friend WithEvents PicRoofPreview As System.Windows.Forms.PictureBox
    Friend WithEvents LVRoofTexture As System.Windows.Forms.ListView
    Friend WithEvents btnApply As Button
    Friend WithEvents btnOk As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents ToggleEnableSnap As CheckBox
    Friend WithEvents ColorDialog As ColorDialog
    Friend WithEvents ImageListWallTextures As ImageList
    Friend WithEvents ToggleCreateRoof As CheckBox
    Friend WithEvents ToggleCreateFloor As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents Label2 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ComboFloorTh As ComboBox
    Friend WithEvents ComboRoofTh As ComboBox
    Friend WithEvents ColorPickerBackground As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToggleColorElms As CheckBox
    Friend WithEvents ColorPickerElms As Infragistics.Win.UltraWinEditors.UltraColorPicker

    ''' <summary>
    ''' Both panels start as Nothing, so code that reads them must check for that first.
    ''' </summary>
    Dim CurrSwatch As Panel
    Dim CurrSwatchR As Panel

End Class
