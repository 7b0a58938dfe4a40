Partial Class dlgSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents LVFloorTexture As System.Windows.Forms.ListView
    Friend WithEvents UltraPanel3 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents OptUnitOfMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OptRoofReflession3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoofReflession2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoofReflession1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptRoofReflession0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupRoofSmartPaint As System.Windows.Forms.GroupBox
    Friend WithEvents PanelRoofColors As System.Windows.Forms.Panel
    Friend WithEvents btnRoofOtherColors As System.Windows.Forms.Button
    Friend WithEvents PR1 As System.Windows.Forms.Panel
    Friend WithEvents PR16 As System.Windows.Forms.Panel
    Friend WithEvents PR18 As System.Windows.Forms.Panel
    Friend WithEvents PR10 As System.Windows.Forms.Panel
    Friend WithEvents PR3 As System.Windows.Forms.Panel
    Friend WithEvents PR21 As System.Windows.Forms.Panel
    Friend WithEvents PR25 As System.Windows.Forms.Panel
    Friend WithEvents PR11 As System.Windows.Forms.Panel
    Friend WithEvents PR9 As System.Windows.Forms.Panel
    Friend WithEvents PR17 As System.Windows.Forms.Panel
    Friend WithEvents PR6 As System.Windows.Forms.Panel
    Friend WithEvents PR12 As System.Windows.Forms.Panel
    Friend WithEvents PR20 As System.Windows.Forms.Panel
    Friend WithEvents PR24 As System.Windows.Forms.Panel
    Friend WithEvents PR2 As System.Windows.Forms.Panel
    Friend WithEvents PR8 As System.Windows.Forms.Panel
    Friend WithEvents PR5 As System.Windows.Forms.Panel
    Friend WithEvents PR13 As System.Windows.Forms.Panel
    Friend WithEvents PR23 As System.Windows.Forms.Panel
    Friend WithEvents PR4 As System.Windows.Forms.Panel
    Friend WithEvents PR14 As System.Windows.Forms.Panel
    Friend WithEvents PR19 As System.Windows.Forms.Panel
    Friend WithEvents PR7 As System.Windows.Forms.Panel
    Friend WithEvents PR15 As System.Windows.Forms.Panel
    Friend WithEvents PR22 As System.Windows.Forms.Panel
    Friend WithEvents ComboRoofPaint As System.Windows.Forms.ComboBox
End Class
