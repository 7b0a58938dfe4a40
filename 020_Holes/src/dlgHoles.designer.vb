Partial Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region "spostata nel designer Finestra dlgHoles"
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
#End Region

#Region "Spostati nel designer dalla Finestra dlgHoles, sezione Hole"
    Friend WithEvents PanelTreeView As System.Windows.Forms.Panel
#End Region

#Region "Spostati nel designer dalla Finestra dlgHoles, sezione Hole"
    Friend WithEvents PanelHole As System.Windows.Forms.Panel, btnInfo As System.Windows.Forms.Button, btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button, btnCancel As System.Windows.Forms.Button, btnTriBall As System.Windows.Forms.Button
    Friend WithEvents TabType As System.Windows.Forms.TabControl, TabSimple As System.Windows.Forms.TabPage, TabThread As System.Windows.Forms.TabPage
    Friend WithEvents btnBigDialog As System.Windows.Forms.Button
    Friend WithEvents OptHoleSimple As System.Windows.Forms.RadioButton, OptHoleCDrill As System.Windows.Forms.RadioButton, OptHoleCSink As System.Windows.Forms.RadioButton
    Friend WithEvents OptHoleCBore As System.Windows.Forms.RadioButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleGas As System.Windows.Forms.CheckBox, ComboToll As System.Windows.Forms.ComboBox, comboGasDim As System.Windows.Forms.ComboBox, lblDiam As System.Windows.Forms.Label
    Friend WithEvents ToggleToll As System.Windows.Forms.CheckBox
    Friend WithEvents ComboPitch As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleThrough As System.Windows.Forms.CheckBox, lblLength As System.Windows.Forms.Label, ComboLength As System.Windows.Forms.ComboBox, ComboSTDDim As System.Windows.Forms.ComboBox
    Friend WithEvents lblL As System.Windows.Forms.Label, ToggleBottomFlat As System.Windows.Forms.CheckBox, lblBottom As System.Windows.Forms.Label, ComboBottomAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblG As System.Windows.Forms.Label, ToggleApplyTaper As System.Windows.Forms.CheckBox, lblTaperAngle As System.Windows.Forms.Label
    Friend WithEvents ComboTaperAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblA As System.Windows.Forms.Label, lblDrillParts As System.Windows.Forms.Label
    Friend WithEvents ToggleDrillParts As System.Windows.Forms.CheckBox, ComboDrillParts As System.Windows.Forms.ComboBox

    Friend WithEvents GroupCounter As System.Windows.Forms.GroupBox, lblCouterDiam As System.Windows.Forms.Label, lblB As System.Windows.Forms.Label, ComboCounterAngle As System.Windows.Forms.ComboBox
    Friend WithEvents lblCounterAngle As System.Windows.Forms.Label, lblC As System.Windows.Forms.Label, ComboCounterDepth As System.Windows.Forms.ComboBox, lblD1 As System.Windows.Forms.Label
    Friend WithEvents lblCounterDepth As System.Windows.Forms.Label, ComboCounterDiameter As System.Windows.Forms.ComboBox, ToggleSetC As System.Windows.Forms.CheckBox
    Friend WithEvents PicCountertPreview As System.Windows.Forms.PictureBox

    Friend WithEvents GroupThread As System.Windows.Forms.GroupBox, lblTD As System.Windows.Forms.Label
#End Region


End Class
