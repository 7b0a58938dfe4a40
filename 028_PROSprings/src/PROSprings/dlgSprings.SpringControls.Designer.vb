Namespace PROSprings
Partial Class dlgSprings
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToggleFastCompression As System.Windows.Forms.CheckBox
    Friend WithEvents txtDECompression As System.Windows.Forms.TextBox
    Friend WithEvents ComboDirCompression As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSCompression As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDCompression As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDWCompression As System.Windows.Forms.ComboBox
    Friend WithEvents ComboTypeCompression As System.Windows.Forms.ComboBox
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ComboL0Compression As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ComboLnCompression As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtDDCompression As System.Windows.Forms.TextBox
    Friend WithEvents PicPreviewExtension As System.Windows.Forms.PictureBox
    Friend WithEvents TabTypeExtended As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage4 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents lblLoop As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents lblLH As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label

    Friend WithEvents ToggleACISExtension As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleAuthoredExtension As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleFastExtension As System.Windows.Forms.CheckBox
    Friend WithEvents txtDEExtension As System.Windows.Forms.TextBox
    Friend WithEvents ComboDirExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLHExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDWExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboTypeExtension As System.Windows.Forms.ComboBox
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lbl_L0 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents ComboLKExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLoopRot As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLNExtension As System.Windows.Forms.ComboBox
    Friend WithEvents ComboL0Extension As System.Windows.Forms.ComboBox
    Friend WithEvents lblM As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterialCompression As System.Windows.Forms.ComboBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterialExtension As System.Windows.Forms.ComboBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterialTorsion As System.Windows.Forms.ComboBox
    Friend WithEvents ImageListCompression As System.Windows.Forms.ImageList
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents ComboUOM As ComboBox
End Class
End Namespace
