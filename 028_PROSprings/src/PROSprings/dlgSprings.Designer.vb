Namespace PROSprings
Partial Class dlgSprings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSprings))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboL0Compression = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.ToggleACISCompression = New System.Windows.Forms.CheckBox
        Me.ToggleAuthoredCompression = New System.Windows.Forms.CheckBox
        Me.ToggleFastCompression = New System.Windows.Forms.CheckBox
        Me.txtDDCompression = New System.Windows.Forms.TextBox
        Me.txtDECompression = New System.Windows.Forms.TextBox
        Me.ComboDirCompression = New System.Windows.Forms.ComboBox
        Me.ComboSCompression = New System.Windows.Forms.ComboBox
        Me.ComboDCompression = New System.Windows.Forms.ComboBox
        Me.ComboDWCompression = New System.Windows.Forms.ComboBox
        Me.ComboMaterialCompression = New System.Windows.Forms.ComboBox
        Me.ComboTypeCompression = New System.Windows.Forms.ComboBox
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboLnCompression = New System.Windows.Forms.ComboBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboL0Extension = New System.Windows.Forms.ComboBox
        Me.lbl_L0 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.lblLoop = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.lblLH = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.lblM = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.ToggleACISExtension = New System.Windows.Forms.CheckBox
        Me.ToggleAuthoredExtension = New System.Windows.Forms.CheckBox
        Me.ToggleFastExtension = New System.Windows.Forms.CheckBox
        Me.txtDEExtension = New System.Windows.Forms.TextBox
        Me.ComboDirExtension = New System.Windows.Forms.ComboBox
        Me.ComboLKExtension = New System.Windows.Forms.ComboBox
        Me.ComboMExtension = New System.Windows.Forms.ComboBox
        Me.ComboLoopRot = New System.Windows.Forms.ComboBox
        Me.ComboLHExtension = New System.Windows.Forms.ComboBox
        Me.ComboDExtension = New System.Windows.Forms.ComboBox
        Me.ComboDWExtension = New System.Windows.Forms.ComboBox
        Me.ComboMaterialExtension = New System.Windows.Forms.ComboBox
        Me.ComboTypeExtension = New System.Windows.Forms.ComboBox
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboLNExtension = New System.Windows.Forms.ComboBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboLegRotTorsion = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ToggleACISTorsion = New System.Windows.Forms.CheckBox
        Me.ToggleAuthoredTorsion = New System.Windows.Forms.CheckBox
        Me.ToggleFastTorsion = New System.Windows.Forms.CheckBox
        Me.txtDETorsion = New System.Windows.Forms.TextBox
        Me.ComboDirTorsion = New System.Windows.Forms.ComboBox
        Me.ComboLSTorsion = New System.Windows.Forms.ComboBox
        Me.ComboLk0Torsion = New System.Windows.Forms.ComboBox
        Me.ComboSTorsion = New System.Windows.Forms.ComboBox
        Me.ComboDTorsion = New System.Windows.Forms.ComboBox
        Me.ComboDWTorsion = New System.Windows.Forms.ComboBox
        Me.ComboMaterialTorsion = New System.Windows.Forms.ComboBox
        Me.ComboTypeTorsion = New System.Windows.Forms.ComboBox
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ComboLegRotAlfaNTorsion = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.TabTypeCompressed = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage3 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.PicPreviewCompression = New System.Windows.Forms.PictureBox
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.TabTypeExtended = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage4 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.PicPreviewExtension = New System.Windows.Forms.PictureBox
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.TabTypeTorsion = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.PicPreviewTorsion = New System.Windows.Forms.PictureBox
        Me.btnTriBall = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.TabData = New System.Windows.Forms.TabControl
        Me.TabPageBOM = New System.Windows.Forms.TabPage
        Me.TogglePartNameUsingDescr = New System.Windows.Forms.CheckBox
        Me.txtDescr = New System.Windows.Forms.TextBox
        Me.txtBOMPrefix = New System.Windows.Forms.TextBox
        Me.txtPN = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblPN = New System.Windows.Forms.Label
        Me.ComboPNMode = New System.Windows.Forms.ComboBox
        Me.ToggleBOM = New System.Windows.Forms.CheckBox
        Me.TogglePNPrefix = New System.Windows.Forms.CheckBox
        Me.TabPageCustom = New System.Windows.Forms.TabPage
        Me.ComboCustomTitles = New System.Windows.Forms.ComboBox
        Me.ComboCustomValues = New System.Windows.Forms.ComboBox
        Me.GridCustom = New System.Windows.Forms.DataGridView
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.ImageListCompression = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox
        Me.ComboUOM = New System.Windows.Forms.ComboBox
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel
        Me.txtPitchCompressed = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.UltraTabPageControl6.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.TabTypeCompressed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypeCompressed.SuspendLayout()
        Me.UltraTabSharedControlsPage3.SuspendLayout()
        CType(Me.PicPreviewCompression, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.TabTypeExtended, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypeExtended.SuspendLayout()
        Me.UltraTabSharedControlsPage4.SuspendLayout()
        CType(Me.PicPreviewExtension, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.TabTypeTorsion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypeTorsion.SuspendLayout()
        Me.UltraTabSharedControlsPage2.SuspendLayout()
        CType(Me.PicPreviewTorsion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypes.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.ComboL0Compression)
        Me.UltraTabPageControl6.Controls.Add(Me.Label27)
        Me.UltraTabPageControl6.Controls.Add(Me.Label28)
        resources.ApplyResources(Me.UltraTabPageControl6, "UltraTabPageControl6")
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        '
        'ComboL0Compression
        '
        Me.ComboL0Compression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboL0Compression, "ComboL0Compression")
        Me.ComboL0Compression.Name = "ComboL0Compression"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Name = "Label27"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Name = "Label28"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Name = "Label45"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Name = "Label16"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Name = "Label17"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Name = "Label18"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Name = "Label19"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Name = "Label21"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Name = "Label22"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Name = "Label24"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Name = "Label25"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Name = "Label26"
        '
        'ToggleACISCompression
        '
        resources.ApplyResources(Me.ToggleACISCompression, "ToggleACISCompression")
        Me.ToggleACISCompression.BackColor = System.Drawing.Color.Transparent
        Me.ToggleACISCompression.Name = "ToggleACISCompression"
        Me.ToggleACISCompression.UseVisualStyleBackColor = False
        '
        'ToggleAuthoredCompression
        '
        resources.ApplyResources(Me.ToggleAuthoredCompression, "ToggleAuthoredCompression")
        Me.ToggleAuthoredCompression.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredCompression.Name = "ToggleAuthoredCompression"
        Me.ToggleAuthoredCompression.UseVisualStyleBackColor = False
        '
        'ToggleFastCompression
        '
        resources.ApplyResources(Me.ToggleFastCompression, "ToggleFastCompression")
        Me.ToggleFastCompression.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastCompression.Checked = True
        Me.ToggleFastCompression.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleFastCompression.Name = "ToggleFastCompression"
        Me.ToggleFastCompression.UseVisualStyleBackColor = False
        '
        'txtDDCompression
        '
        resources.ApplyResources(Me.txtDDCompression, "txtDDCompression")
        Me.txtDDCompression.Name = "txtDDCompression"
        '
        'txtDECompression
        '
        resources.ApplyResources(Me.txtDECompression, "txtDECompression")
        Me.txtDECompression.Name = "txtDECompression"
        '
        'ComboDirCompression
        '
        Me.ComboDirCompression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDirCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDirCompression, "ComboDirCompression")
        Me.ComboDirCompression.Name = "ComboDirCompression"
        '
        'ComboSCompression
        '
        Me.ComboSCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSCompression, "ComboSCompression")
        Me.ComboSCompression.Name = "ComboSCompression"
        '
        'ComboDCompression
        '
        Me.ComboDCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDCompression, "ComboDCompression")
        Me.ComboDCompression.Name = "ComboDCompression"
        '
        'ComboDWCompression
        '
        Me.ComboDWCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDWCompression, "ComboDWCompression")
        Me.ComboDWCompression.Name = "ComboDWCompression"
        '
        'ComboMaterialCompression
        '
        Me.ComboMaterialCompression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialCompression, "ComboMaterialCompression")
        Me.ComboMaterialCompression.Name = "ComboMaterialCompression"
        '
        'ComboTypeCompression
        '
        Me.ComboTypeCompression.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTypeCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboTypeCompression, "ComboTypeCompression")
        Me.ComboTypeCompression.Name = "ComboTypeCompression"
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.Label23)
        Me.UltraTabPageControl7.Controls.Add(Me.txtPitchCompressed)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboLnCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.Label29)
        Me.UltraTabPageControl7.Controls.Add(Me.Label30)
        Me.UltraTabPageControl7.Controls.Add(Me.Label45)
        Me.UltraTabPageControl7.Controls.Add(Me.Label16)
        Me.UltraTabPageControl7.Controls.Add(Me.Label17)
        Me.UltraTabPageControl7.Controls.Add(Me.Label18)
        Me.UltraTabPageControl7.Controls.Add(Me.Label19)
        Me.UltraTabPageControl7.Controls.Add(Me.Label20)
        Me.UltraTabPageControl7.Controls.Add(Me.Label21)
        Me.UltraTabPageControl7.Controls.Add(Me.Label22)
        Me.UltraTabPageControl7.Controls.Add(Me.Label24)
        Me.UltraTabPageControl7.Controls.Add(Me.Label25)
        Me.UltraTabPageControl7.Controls.Add(Me.Label26)
        Me.UltraTabPageControl7.Controls.Add(Me.ToggleACISCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ToggleAuthoredCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ToggleFastCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.txtDDCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.txtDECompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboDirCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboSCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboDCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboDWCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboMaterialCompression)
        Me.UltraTabPageControl7.Controls.Add(Me.ComboTypeCompression)
        resources.ApplyResources(Me.UltraTabPageControl7, "UltraTabPageControl7")
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        '
        'ComboLnCompression
        '
        Me.ComboLnCompression.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLnCompression, "ComboLnCompression")
        Me.ComboLnCompression.Name = "ComboLnCompression"
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.ComboL0Extension)
        Me.UltraTabPageControl8.Controls.Add(Me.lbl_L0)
        Me.UltraTabPageControl8.Controls.Add(Me.Label31)
        Me.UltraTabPageControl8.Controls.Add(Me.lblLoop)
        Me.UltraTabPageControl8.Controls.Add(Me.Label46)
        Me.UltraTabPageControl8.Controls.Add(Me.Label33)
        Me.UltraTabPageControl8.Controls.Add(Me.Label34)
        Me.UltraTabPageControl8.Controls.Add(Me.Label35)
        Me.UltraTabPageControl8.Controls.Add(Me.lblLH)
        Me.UltraTabPageControl8.Controls.Add(Me.Label37)
        Me.UltraTabPageControl8.Controls.Add(Me.Label38)
        Me.UltraTabPageControl8.Controls.Add(Me.lblM)
        Me.UltraTabPageControl8.Controls.Add(Me.Label39)
        Me.UltraTabPageControl8.Controls.Add(Me.Label40)
        Me.UltraTabPageControl8.Controls.Add(Me.Label41)
        Me.UltraTabPageControl8.Controls.Add(Me.ToggleACISExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ToggleAuthoredExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ToggleFastExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.txtDEExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboDirExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboLKExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboMExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboLoopRot)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboLHExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboDExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboDWExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboMaterialExtension)
        Me.UltraTabPageControl8.Controls.Add(Me.ComboTypeExtension)
        resources.ApplyResources(Me.UltraTabPageControl8, "UltraTabPageControl8")
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        '
        'ComboL0Extension
        '
        Me.ComboL0Extension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboL0Extension, "ComboL0Extension")
        Me.ComboL0Extension.Name = "ComboL0Extension"
        '
        'lbl_L0
        '
        resources.ApplyResources(Me.lbl_L0, "lbl_L0")
        Me.lbl_L0.BackColor = System.Drawing.Color.Transparent
        Me.lbl_L0.Name = "lbl_L0"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Name = "Label31"
        '
        'lblLoop
        '
        resources.ApplyResources(Me.lblLoop, "lblLoop")
        Me.lblLoop.BackColor = System.Drawing.Color.Transparent
        Me.lblLoop.Name = "lblLoop"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Name = "Label46"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Name = "Label34"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Name = "Label35"
        '
        'lblLH
        '
        resources.ApplyResources(Me.lblLH, "lblLH")
        Me.lblLH.BackColor = System.Drawing.Color.Transparent
        Me.lblLH.Name = "lblLH"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Name = "Label37"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Name = "Label38"
        '
        'lblM
        '
        resources.ApplyResources(Me.lblM, "lblM")
        Me.lblM.BackColor = System.Drawing.Color.Transparent
        Me.lblM.Name = "lblM"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Name = "Label40"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Name = "Label41"
        '
        'ToggleACISExtension
        '
        resources.ApplyResources(Me.ToggleACISExtension, "ToggleACISExtension")
        Me.ToggleACISExtension.BackColor = System.Drawing.Color.Transparent
        Me.ToggleACISExtension.Name = "ToggleACISExtension"
        Me.ToggleACISExtension.UseVisualStyleBackColor = False
        '
        'ToggleAuthoredExtension
        '
        resources.ApplyResources(Me.ToggleAuthoredExtension, "ToggleAuthoredExtension")
        Me.ToggleAuthoredExtension.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredExtension.Name = "ToggleAuthoredExtension"
        Me.ToggleAuthoredExtension.UseVisualStyleBackColor = False
        '
        'ToggleFastExtension
        '
        resources.ApplyResources(Me.ToggleFastExtension, "ToggleFastExtension")
        Me.ToggleFastExtension.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastExtension.Checked = True
        Me.ToggleFastExtension.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleFastExtension.Name = "ToggleFastExtension"
        Me.ToggleFastExtension.UseVisualStyleBackColor = False
        '
        'txtDEExtension
        '
        resources.ApplyResources(Me.txtDEExtension, "txtDEExtension")
        Me.txtDEExtension.Name = "txtDEExtension"
        '
        'ComboDirExtension
        '
        Me.ComboDirExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDirExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDirExtension, "ComboDirExtension")
        Me.ComboDirExtension.Name = "ComboDirExtension"
        '
        'ComboLKExtension
        '
        Me.ComboLKExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLKExtension, "ComboLKExtension")
        Me.ComboLKExtension.Name = "ComboLKExtension"
        '
        'ComboMExtension
        '
        Me.ComboMExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMExtension, "ComboMExtension")
        Me.ComboMExtension.Name = "ComboMExtension"
        '
        'ComboLoopRot
        '
        Me.ComboLoopRot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLoopRot.FormattingEnabled = True
        Me.ComboLoopRot.Items.AddRange(New Object() {resources.GetString("ComboLoopRot.Items"), resources.GetString("ComboLoopRot.Items1")})
        resources.ApplyResources(Me.ComboLoopRot, "ComboLoopRot")
        Me.ComboLoopRot.Name = "ComboLoopRot"
        '
        'ComboLHExtension
        '
        Me.ComboLHExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLHExtension, "ComboLHExtension")
        Me.ComboLHExtension.Name = "ComboLHExtension"
        '
        'ComboDExtension
        '
        Me.ComboDExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDExtension, "ComboDExtension")
        Me.ComboDExtension.Name = "ComboDExtension"
        '
        'ComboDWExtension
        '
        Me.ComboDWExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDWExtension, "ComboDWExtension")
        Me.ComboDWExtension.Name = "ComboDWExtension"
        '
        'ComboMaterialExtension
        '
        Me.ComboMaterialExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialExtension, "ComboMaterialExtension")
        Me.ComboMaterialExtension.Name = "ComboMaterialExtension"
        '
        'ComboTypeExtension
        '
        Me.ComboTypeExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTypeExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboTypeExtension, "ComboTypeExtension")
        Me.ComboTypeExtension.Name = "ComboTypeExtension"
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Controls.Add(Me.ComboLNExtension)
        Me.UltraTabPageControl9.Controls.Add(Me.Label42)
        Me.UltraTabPageControl9.Controls.Add(Me.Label43)
        resources.ApplyResources(Me.UltraTabPageControl9, "UltraTabPageControl9")
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        '
        'ComboLNExtension
        '
        Me.ComboLNExtension.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLNExtension, "ComboLNExtension")
        Me.ComboLNExtension.Name = "ComboLNExtension"
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.ComboLegRotTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.Label3)
        Me.UltraTabPageControl4.Controls.Add(Me.Label2)
        Me.UltraTabPageControl4.Controls.Add(Me.Label15)
        Me.UltraTabPageControl4.Controls.Add(Me.Label8)
        Me.UltraTabPageControl4.Controls.Add(Me.Label7)
        Me.UltraTabPageControl4.Controls.Add(Me.Label6)
        Me.UltraTabPageControl4.Controls.Add(Me.Label12)
        Me.UltraTabPageControl4.Controls.Add(Me.Label11)
        Me.UltraTabPageControl4.Controls.Add(Me.Label10)
        Me.UltraTabPageControl4.Controls.Add(Me.Label14)
        Me.UltraTabPageControl4.Controls.Add(Me.Label13)
        Me.UltraTabPageControl4.Controls.Add(Me.Label9)
        Me.UltraTabPageControl4.Controls.Add(Me.Label47)
        Me.UltraTabPageControl4.Controls.Add(Me.Label5)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleACISTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleAuthoredTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleFastTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.txtDETorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboDirTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboLSTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboLk0Torsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboSTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboDTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboDWTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboMaterialTorsion)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboTypeTorsion)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'ComboLegRotTorsion
        '
        Me.ComboLegRotTorsion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLegRotTorsion.FormattingEnabled = True
        Me.ComboLegRotTorsion.Items.AddRange(New Object() {resources.GetString("ComboLegRotTorsion.Items"), resources.GetString("ComboLegRotTorsion.Items1"), resources.GetString("ComboLegRotTorsion.Items2"), resources.GetString("ComboLegRotTorsion.Items3")})
        resources.ApplyResources(Me.ComboLegRotTorsion, "ComboLegRotTorsion")
        Me.ComboLegRotTorsion.Name = "ComboLegRotTorsion"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Name = "Label15"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Name = "Label10"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Name = "Label9"
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Name = "Label47"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'ToggleACISTorsion
        '
        resources.ApplyResources(Me.ToggleACISTorsion, "ToggleACISTorsion")
        Me.ToggleACISTorsion.BackColor = System.Drawing.Color.Transparent
        Me.ToggleACISTorsion.Name = "ToggleACISTorsion"
        Me.ToggleACISTorsion.UseVisualStyleBackColor = False
        '
        'ToggleAuthoredTorsion
        '
        resources.ApplyResources(Me.ToggleAuthoredTorsion, "ToggleAuthoredTorsion")
        Me.ToggleAuthoredTorsion.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredTorsion.Name = "ToggleAuthoredTorsion"
        Me.ToggleAuthoredTorsion.UseVisualStyleBackColor = False
        '
        'ToggleFastTorsion
        '
        resources.ApplyResources(Me.ToggleFastTorsion, "ToggleFastTorsion")
        Me.ToggleFastTorsion.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastTorsion.Checked = True
        Me.ToggleFastTorsion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleFastTorsion.Name = "ToggleFastTorsion"
        Me.ToggleFastTorsion.UseVisualStyleBackColor = False
        '
        'txtDETorsion
        '
        resources.ApplyResources(Me.txtDETorsion, "txtDETorsion")
        Me.txtDETorsion.Name = "txtDETorsion"
        '
        'ComboDirTorsion
        '
        Me.ComboDirTorsion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDirTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDirTorsion, "ComboDirTorsion")
        Me.ComboDirTorsion.Name = "ComboDirTorsion"
        '
        'ComboLSTorsion
        '
        Me.ComboLSTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLSTorsion, "ComboLSTorsion")
        Me.ComboLSTorsion.Name = "ComboLSTorsion"
        '
        'ComboLk0Torsion
        '
        Me.ComboLk0Torsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLk0Torsion, "ComboLk0Torsion")
        Me.ComboLk0Torsion.Name = "ComboLk0Torsion"
        '
        'ComboSTorsion
        '
        Me.ComboSTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSTorsion, "ComboSTorsion")
        Me.ComboSTorsion.Name = "ComboSTorsion"
        '
        'ComboDTorsion
        '
        Me.ComboDTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDTorsion, "ComboDTorsion")
        Me.ComboDTorsion.Name = "ComboDTorsion"
        '
        'ComboDWTorsion
        '
        Me.ComboDWTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDWTorsion, "ComboDWTorsion")
        Me.ComboDWTorsion.Name = "ComboDWTorsion"
        '
        'ComboMaterialTorsion
        '
        Me.ComboMaterialTorsion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterialTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterialTorsion, "ComboMaterialTorsion")
        Me.ComboMaterialTorsion.Name = "ComboMaterialTorsion"
        '
        'ComboTypeTorsion
        '
        Me.ComboTypeTorsion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTypeTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboTypeTorsion, "ComboTypeTorsion")
        Me.ComboTypeTorsion.Name = "ComboTypeTorsion"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.ComboLegRotAlfaNTorsion)
        Me.UltraTabPageControl5.Controls.Add(Me.Label4)
        Me.UltraTabPageControl5.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'ComboLegRotAlfaNTorsion
        '
        Me.ComboLegRotAlfaNTorsion.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLegRotAlfaNTorsion, "ComboLegRotAlfaNTorsion")
        Me.ComboLegRotAlfaNTorsion.Name = "ComboLegRotAlfaNTorsion"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Violet
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.TabTypeCompressed)
        Me.UltraTabPageControl1.Controls.Add(Me.PicPreviewCompression)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'TabTypeCompressed
        '
        Me.TabTypeCompressed.Controls.Add(Me.UltraTabSharedControlsPage3)
        Me.TabTypeCompressed.Controls.Add(Me.UltraTabPageControl6)
        Me.TabTypeCompressed.Controls.Add(Me.UltraTabPageControl7)
        resources.ApplyResources(Me.TabTypeCompressed, "TabTypeCompressed")
        Me.TabTypeCompressed.Name = "TabTypeCompressed"
        Me.TabTypeCompressed.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.Label45, Me.Label16, Me.Label17, Me.Label18, Me.Label19, Me.Label20, Me.Label21, Me.Label22, Me.Label24, Me.Label25, Me.Label26, Me.ToggleACISCompression, Me.ToggleAuthoredCompression, Me.ToggleFastCompression, Me.txtDDCompression, Me.txtDECompression, Me.ComboDirCompression, Me.ComboSCompression, Me.ComboDCompression, Me.ComboDWCompression, Me.ComboMaterialCompression, Me.ComboTypeCompression})
        Me.TabTypeCompressed.SharedControlsPage = Me.UltraTabSharedControlsPage3
        UltraTab1.TabPage = Me.UltraTabPageControl6
        UltraTab2.TabPage = Me.UltraTabPageControl7
        Me.TabTypeCompressed.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage3
        '
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label45)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label16)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label17)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label18)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label19)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label20)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label21)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label22)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label24)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label25)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.Label26)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ToggleACISCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ToggleAuthoredCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ToggleFastCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.txtDDCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.txtDECompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboDirCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboSCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboDCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboDWCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboMaterialCompression)
        Me.UltraTabSharedControlsPage3.Controls.Add(Me.ComboTypeCompression)
        resources.ApplyResources(Me.UltraTabSharedControlsPage3, "UltraTabSharedControlsPage3")
        Me.UltraTabSharedControlsPage3.Name = "UltraTabSharedControlsPage3"
        '
        'PicPreviewCompression
        '
        Me.PicPreviewCompression.BackColor = System.Drawing.Color.Transparent
        Me.PicPreviewCompression.Image = My.Resources.Resources.Bild006_1
        resources.ApplyResources(Me.PicPreviewCompression, "PicPreviewCompression")
        Me.PicPreviewCompression.Name = "PicPreviewCompression"
        Me.PicPreviewCompression.TabStop = False
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.TabTypeExtended)
        Me.UltraTabPageControl2.Controls.Add(Me.PicPreviewExtension)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'TabTypeExtended
        '
        Me.TabTypeExtended.Controls.Add(Me.UltraTabSharedControlsPage4)
        Me.TabTypeExtended.Controls.Add(Me.UltraTabPageControl8)
        Me.TabTypeExtended.Controls.Add(Me.UltraTabPageControl9)
        resources.ApplyResources(Me.TabTypeExtended, "TabTypeExtended")
        Me.TabTypeExtended.Name = "TabTypeExtended"
        Me.TabTypeExtended.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.lblLoop, Me.Label46, Me.Label33, Me.Label34, Me.Label35, Me.lblLH, Me.Label37, Me.Label38, Me.lblM, Me.Label39, Me.Label40, Me.Label41, Me.ToggleACISExtension, Me.ToggleAuthoredExtension, Me.ToggleFastExtension, Me.txtDEExtension, Me.ComboDirExtension, Me.ComboLKExtension, Me.ComboMExtension, Me.ComboLoopRot, Me.ComboLHExtension, Me.ComboDExtension, Me.ComboDWExtension, Me.ComboMaterialExtension, Me.ComboTypeExtension})
        Me.TabTypeExtended.SharedControlsPage = Me.UltraTabSharedControlsPage4
        UltraTab3.TabPage = Me.UltraTabPageControl8
        UltraTab4.TabPage = Me.UltraTabPageControl9
        Me.TabTypeExtended.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab3, UltraTab4})
        '
        'UltraTabSharedControlsPage4
        '
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.lblLoop)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label46)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label33)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label34)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label35)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.lblLH)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label37)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label38)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.lblM)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label39)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label40)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.Label41)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ToggleACISExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ToggleAuthoredExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ToggleFastExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.txtDEExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboDirExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboLKExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboMExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboLoopRot)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboLHExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboDExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboDWExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboMaterialExtension)
        Me.UltraTabSharedControlsPage4.Controls.Add(Me.ComboTypeExtension)
        resources.ApplyResources(Me.UltraTabSharedControlsPage4, "UltraTabSharedControlsPage4")
        Me.UltraTabSharedControlsPage4.Name = "UltraTabSharedControlsPage4"
        '
        'PicPreviewExtension
        '
        Me.PicPreviewExtension.BackColor = System.Drawing.Color.Transparent
        Me.PicPreviewExtension.Image = My.Resources.Resources.Bild008_1
        resources.ApplyResources(Me.PicPreviewExtension, "PicPreviewExtension")
        Me.PicPreviewExtension.Name = "PicPreviewExtension"
        Me.PicPreviewExtension.TabStop = False
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.TabTypeTorsion)
        Me.UltraTabPageControl3.Controls.Add(Me.PicPreviewTorsion)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'TabTypeTorsion
        '
        Me.TabTypeTorsion.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.TabTypeTorsion.Controls.Add(Me.UltraTabPageControl4)
        Me.TabTypeTorsion.Controls.Add(Me.UltraTabPageControl5)
        resources.ApplyResources(Me.TabTypeTorsion, "TabTypeTorsion")
        Me.TabTypeTorsion.Name = "TabTypeTorsion"
        Me.TabTypeTorsion.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.Label15, Me.Label8, Me.Label7, Me.Label6, Me.Label12, Me.Label11, Me.Label10, Me.Label14, Me.Label13, Me.Label9, Me.Label47, Me.Label5, Me.ToggleACISTorsion, Me.ToggleAuthoredTorsion, Me.ToggleFastTorsion, Me.txtDETorsion, Me.ComboDirTorsion, Me.ComboLSTorsion, Me.ComboLk0Torsion, Me.ComboSTorsion, Me.ComboDTorsion, Me.ComboDWTorsion, Me.ComboMaterialTorsion, Me.ComboTypeTorsion})
        Me.TabTypeTorsion.SharedControlsPage = Me.UltraTabSharedControlsPage2
        UltraTab5.TabPage = Me.UltraTabPageControl4
        UltraTab6.TabPage = Me.UltraTabPageControl5
        Me.TabTypeTorsion.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage2
        '
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label15)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label8)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label7)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label6)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label12)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label11)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label10)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label14)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label13)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label9)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label47)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.Label5)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ToggleACISTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ToggleAuthoredTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ToggleFastTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.txtDETorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboDirTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboLSTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboLk0Torsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboSTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboDTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboDWTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboMaterialTorsion)
        Me.UltraTabSharedControlsPage2.Controls.Add(Me.ComboTypeTorsion)
        resources.ApplyResources(Me.UltraTabSharedControlsPage2, "UltraTabSharedControlsPage2")
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        '
        'PicPreviewTorsion
        '
        Me.PicPreviewTorsion.BackColor = System.Drawing.Color.Transparent
        Me.PicPreviewTorsion.Image = My.Resources.Resources.Bild009_1
        resources.ApplyResources(Me.PicPreviewTorsion, "PicPreviewTorsion")
        Me.PicPreviewTorsion.Name = "PicPreviewTorsion"
        Me.PicPreviewTorsion.TabStop = False
        '
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'TabData
        '
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        '
        'TabPageBOM
        '
        Me.TabPageBOM.BackColor = System.Drawing.Color.Transparent
        Me.TabPageBOM.Controls.Add(Me.TogglePartNameUsingDescr)
        Me.TabPageBOM.Controls.Add(Me.txtDescr)
        Me.TabPageBOM.Controls.Add(Me.txtBOMPrefix)
        Me.TabPageBOM.Controls.Add(Me.txtPN)
        Me.TabPageBOM.Controls.Add(Me.lblDescription)
        Me.TabPageBOM.Controls.Add(Me.lblPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPNMode)
        Me.TabPageBOM.Controls.Add(Me.ToggleBOM)
        Me.TabPageBOM.Controls.Add(Me.TogglePNPrefix)
        resources.ApplyResources(Me.TabPageBOM, "TabPageBOM")
        Me.TabPageBOM.Name = "TabPageBOM"
        Me.TabPageBOM.UseVisualStyleBackColor = True
        '
        'TogglePartNameUsingDescr
        '
        resources.ApplyResources(Me.TogglePartNameUsingDescr, "TogglePartNameUsingDescr")
        Me.TogglePartNameUsingDescr.Name = "TogglePartNameUsingDescr"
        Me.TogglePartNameUsingDescr.UseVisualStyleBackColor = True
        '
        'txtDescr
        '
        Me.txtDescr.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtDescr, "txtDescr")
        Me.txtDescr.Name = "txtDescr"
        '
        'txtBOMPrefix
        '
        resources.ApplyResources(Me.txtBOMPrefix, "txtBOMPrefix")
        Me.txtBOMPrefix.Name = "txtBOMPrefix"
        '
        'txtPN
        '
        Me.txtPN.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtPN, "txtPN")
        Me.txtPN.Name = "txtPN"
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.Name = "lblPN"
        '
        'ComboPNMode
        '
        Me.ComboPNMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPNMode.DropDownWidth = 220
        Me.ComboPNMode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPNMode, "ComboPNMode")
        Me.ComboPNMode.Name = "ComboPNMode"
        '
        'ToggleBOM
        '
        resources.ApplyResources(Me.ToggleBOM, "ToggleBOM")
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToggleBOM.UseVisualStyleBackColor = True
        '
        'TogglePNPrefix
        '
        resources.ApplyResources(Me.TogglePNPrefix, "TogglePNPrefix")
        Me.TogglePNPrefix.Name = "TogglePNPrefix"
        Me.TogglePNPrefix.UseVisualStyleBackColor = True
        '
        'TabPageCustom
        '
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.ComboCustomTitles)
        Me.TabPageCustom.Controls.Add(Me.ComboCustomValues)
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'ComboCustomTitles
        '
        Me.ComboCustomTitles.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
        Me.ComboCustomTitles.Name = "ComboCustomTitles"
        '
        'ComboCustomValues
        '
        Me.ComboCustomValues.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
        Me.ComboCustomValues.Name = "ComboCustomValues"
        '
        'GridCustom
        '
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.Name = "GridCustom"
        '
        'TabTypes
        '
        Me.TabTypes.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl3)
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab7.TabPage = Me.UltraTabPageControl1
        UltraTab8.TabPage = Me.UltraTabPageControl2
        UltraTab9.TabPage = Me.UltraTabPageControl3
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab7, UltraTab8, UltraTab9})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'ImageListCompression
        '
        Me.ImageListCompression.ImageStream = CType(resources.GetObject("ImageListCompression.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCompression.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCompression.Images.SetKeyName(0, "Bild006_1.gif")
        Me.ImageListCompression.Images.SetKeyName(1, "Bild010_1.gif")
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'ComboUOM
        '
        Me.ComboUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUOM.FormattingEnabled = True
        Me.ComboUOM.Items.AddRange(New Object() {resources.GetString("ComboUOM.Items"), resources.GetString("ComboUOM.Items1")})
        resources.ApplyResources(Me.ComboUOM, "ComboUOM")
        Me.ComboUOM.Name = "ComboUOM"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.AutoToolTip = True
        Me.StatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabel.Image = My.Resources.Resources.EditTable
        Me.StatusLabel.Name = "StatusLabel"
        '
        'StatusLabelDatFile
        '
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        Me.StatusLabelDatFile.Spring = True
        '
        'txtPitchCompressed
        '
        resources.ApplyResources(Me.txtPitchCompressed, "txtPitchCompressed")
        Me.txtPitchCompressed.Name = "txtPitchCompressed"
        Me.txtPitchCompressed.ReadOnly = True
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Name = "Label23"
        '
        'dlgSprings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ComboUOM)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.TabTypes)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSprings"
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl6.PerformLayout()
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl7.PerformLayout()
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.UltraTabPageControl8.PerformLayout()
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.TabTypeCompressed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypeCompressed.ResumeLayout(False)
        Me.UltraTabSharedControlsPage3.ResumeLayout(False)
        Me.UltraTabSharedControlsPage3.PerformLayout()
        CType(Me.PicPreviewCompression, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.TabTypeExtended, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypeExtended.ResumeLayout(False)
        Me.UltraTabSharedControlsPage4.ResumeLayout(False)
        Me.UltraTabSharedControlsPage4.PerformLayout()
        CType(Me.PicPreviewExtension, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.TabTypeTorsion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypeTorsion.ResumeLayout(False)
        Me.UltraTabSharedControlsPage2.ResumeLayout(False)
        Me.UltraTabSharedControlsPage2.PerformLayout()
        CType(Me.PicPreviewTorsion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypes.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
