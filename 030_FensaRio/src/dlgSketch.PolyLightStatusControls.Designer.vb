Partial Class dlgSketch
    Inherits System.Windows.Forms.Form

    Friend WithEvents PP23 As System.Windows.Forms.Panel
    Friend WithEvents PP4 As System.Windows.Forms.Panel
    Friend WithEvents PP14 As System.Windows.Forms.Panel
    Friend WithEvents PP19 As System.Windows.Forms.Panel
    Friend WithEvents PP7 As System.Windows.Forms.Panel
    Friend WithEvents PP15 As System.Windows.Forms.Panel
    Friend WithEvents PP22 As System.Windows.Forms.Panel
    Friend WithEvents ComboPolyPaint As System.Windows.Forms.ComboBox
    Friend WithEvents PicPolyPreview As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents lblPolyPosZ As System.Windows.Forms.Label
    Friend WithEvents PicPolyTh As System.Windows.Forms.PictureBox
    Friend WithEvents btnPoly As System.Windows.Forms.Button
    Friend WithEvents ToggleProJSnap As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PanelLigth As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents OptLight3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLight2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLight1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents OptDir2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptDir1 As System.Windows.Forms.RadioButton
    Friend WithEvents picDist1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblDistLigth As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents OptLamp4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLamp3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLamp2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptLamp1 As System.Windows.Forms.RadioButton
    Friend WithEvents UDLampPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblPolyTh As System.Windows.Forms.Label
    Friend WithEvents OptPoly2 As System.Windows.Forms.RadioButton
    Friend WithEvents PicPolyPosZ As System.Windows.Forms.PictureBox
    Friend WithEvents PanelSplash As System.Windows.Forms.Panel
    Friend WithEvents SketcherCtrl As FensaRio.SketcherCtrl
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLblActiveCmd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TsLbl2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblActiveUnit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TsLblActiveCoord As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsLblSnapInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComboLigthConf As System.Windows.Forms.ComboBox
    Friend WithEvents picDist2 As System.Windows.Forms.PictureBox
    Friend WithEvents OptPoly3 As System.Windows.Forms.RadioButton
    Friend WithEvents btnMeasure As System.Windows.Forms.Button
    Friend WithEvents ComboWallH As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWallTh As System.Windows.Forms.ComboBox

End Class
