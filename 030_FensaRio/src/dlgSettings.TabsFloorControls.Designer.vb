Partial Class dlgSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraPanel2 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents GroupWallReflection As System.Windows.Forms.GroupBox
    Friend WithEvents OptFloorReflession3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptFloorReflession2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptFloorReflession1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptFloorReflession0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupFloorSmartPaint As System.Windows.Forms.GroupBox
    Friend WithEvents PanelFloorColors As System.Windows.Forms.Panel
    Friend WithEvents btnFloorOtherColors As System.Windows.Forms.Button
    Friend WithEvents PC1 As System.Windows.Forms.Panel
    Friend WithEvents PC16 As System.Windows.Forms.Panel
    Friend WithEvents PC18 As System.Windows.Forms.Panel
    Friend WithEvents PC10 As System.Windows.Forms.Panel
    Friend WithEvents PC3 As System.Windows.Forms.Panel
    Friend WithEvents PC21 As System.Windows.Forms.Panel
    Friend WithEvents PC25 As System.Windows.Forms.Panel
    Friend WithEvents PC11 As System.Windows.Forms.Panel
    Friend WithEvents PC9 As System.Windows.Forms.Panel
    Friend WithEvents PC17 As System.Windows.Forms.Panel
    Friend WithEvents PC6 As System.Windows.Forms.Panel
    Friend WithEvents PC12 As System.Windows.Forms.Panel
    Friend WithEvents PC20 As System.Windows.Forms.Panel
    Friend WithEvents PC24 As System.Windows.Forms.Panel
    Friend WithEvents PC2 As System.Windows.Forms.Panel
    Friend WithEvents PC8 As System.Windows.Forms.Panel
    Friend WithEvents PC5 As System.Windows.Forms.Panel
    Friend WithEvents PC13 As System.Windows.Forms.Panel
    Friend WithEvents PC23 As System.Windows.Forms.Panel
    Friend WithEvents PC4 As System.Windows.Forms.Panel
    Friend WithEvents PC14 As System.Windows.Forms.Panel
    Friend WithEvents PC19 As System.Windows.Forms.Panel
    Friend WithEvents PC7 As System.Windows.Forms.Panel
    Friend WithEvents PC15 As System.Windows.Forms.Panel
    Friend WithEvents PC22 As System.Windows.Forms.Panel
    Friend WithEvents ComboFloorPaint As System.Windows.Forms.ComboBox
    Friend WithEvents PicFloorPreview As System.Windows.Forms.PictureBox

End Class
