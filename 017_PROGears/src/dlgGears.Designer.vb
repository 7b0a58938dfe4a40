Partial Class dlgGears
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificare nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGears))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.PageSpur = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblUOM1 = New System.Windows.Forms.Label()
        Me.ToggleAuthoredSpur = New System.Windows.Forms.CheckBox()
        Me.txtSpurDF = New System.Windows.Forms.Label()
        Me.ToggleFastSpur = New System.Windows.Forms.CheckBox()
        Me.txtSpurDE = New System.Windows.Forms.Label()
        Me.txtSpurDP = New System.Windows.Forms.Label()
        Me.txtSpurA = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSpurB = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSpurDM = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSpurD1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSpurH = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboSpurMaterial = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.txtSpurI = New System.Windows.Forms.TextBox()
        Me.ComboSpurZ = New System.Windows.Forms.ComboBox()
        Me.ComboSpurM = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSpurI = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboSpurType = New System.Windows.Forms.ComboBox()
        Me.PicSpurPreview = New System.Windows.Forms.PictureBox()
        Me.txtSpurM = New System.Windows.Forms.TextBox()
        Me.txtSpurZ = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblUOM2 = New System.Windows.Forms.Label()
        Me.ToggleAuthoredRack = New System.Windows.Forms.CheckBox()
        Me.ToggleFastRack = New System.Windows.Forms.CheckBox()
        Me.txtRackL = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtRackB = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtRackHd = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtRackA = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtRackHo = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtRackZ = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtRackLength = New System.Windows.Forms.TextBox()
        Me.ComboRackMaterial = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboRackDIM = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboRackM = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboRackType = New System.Windows.Forms.ComboBox()
        Me.PicRackPreview = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblUOM3 = New System.Windows.Forms.Label()
        Me.ComboBevelMaterial = New System.Windows.Forms.ComboBox()
        Me.ToggleAuthoredBevel = New System.Windows.Forms.CheckBox()
        Me.ToggleFastBevel = New System.Windows.Forms.CheckBox()
        Me.txtBevelF = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtBevelA = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtBevelLM = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtBevelD1 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtBevelDM = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtBevelDE = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtBevelDP = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtBevelZ = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ComboBevelZ = New System.Windows.Forms.ComboBox()
        Me.ComboBevelRate = New System.Windows.Forms.ComboBox()
        Me.ComboBevelM = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ComboBevelType = New System.Windows.Forms.ComboBox()
        Me.PicBevelPreview = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblUOM4 = New System.Windows.Forms.Label()
        Me.ComboSprocketType = New System.Windows.Forms.ComboBox()
        Me.ToggleAuthoredSprocket = New System.Windows.Forms.CheckBox()
        Me.ToggleFastSprocket = New System.Windows.Forms.CheckBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtSprocketDr = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtSprocketA = New System.Windows.Forms.TextBox()
        Me.txtSprocketLi = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ComboSprocketModel = New System.Windows.Forms.ComboBox()
        Me.ComboNumCorone = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtSprocketB = New System.Windows.Forms.TextBox()
        Me.txtSprocketP = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txtSprocketD1 = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtSprocketDM = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtSprocketDP = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txtSprocketDe = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ComboSprocketMaterial = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.ComboSprocketZ = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.PicSprocketPreview = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ComboPulleyFamily = New System.Windows.Forms.ComboBox()
        Me.lblUOM5 = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.ToggleAuthoredPulley = New System.Windows.Forms.CheckBox()
        Me.ToggleFastPulley = New System.Windows.Forms.CheckBox()
        Me.txtPulleyNF = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txtPulleyL = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtPulleyF = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtPulleyD = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtPulleyDM = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtPulleyDF = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtPulleyDE = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtPulleyDP = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.ComboPulleyMaterial = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.ComboPulleyZ = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.ComboPulleyType = New System.Windows.Forms.ComboBox()
        Me.PicPulleyPreview = New System.Windows.Forms.PictureBox()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.TogglePartNameUsingDescr = New System.Windows.Forms.CheckBox()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.txtBOMPrefix = New System.Windows.Forms.TextBox()
        Me.txtPN = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.ComboPNMode = New System.Windows.Forms.ComboBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.TogglePNPrefix = New System.Windows.Forms.CheckBox()
        Me.TabPageCustom = New System.Windows.Forms.TabPage()
        Me.ComboCustomTitles = New System.Windows.Forms.ComboBox()
        Me.ComboCustomValues = New System.Windows.Forms.ComboBox()
        Me.GridCustom = New System.Windows.Forms.DataGridView()
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.ImageListSpur = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListSprocket = New System.Windows.Forms.ImageList(Me.components)
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.ImageListPulley = New System.Windows.Forms.ImageList(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PageSpur.SuspendLayout()
        CType(Me.PicSpurPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.PicRackPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.PicBevelPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.PicSprocketPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl5.SuspendLayout()
        CType(Me.PicPulleyPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypes.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'PageSpur
        '
        Me.PageSpur.Controls.Add(Me.lblUOM1)
        Me.PageSpur.Controls.Add(Me.ToggleAuthoredSpur)
        Me.PageSpur.Controls.Add(Me.txtSpurDF)
        Me.PageSpur.Controls.Add(Me.ToggleFastSpur)
        Me.PageSpur.Controls.Add(Me.txtSpurDE)
        Me.PageSpur.Controls.Add(Me.txtSpurDP)
        Me.PageSpur.Controls.Add(Me.txtSpurA)
        Me.PageSpur.Controls.Add(Me.Label11)
        Me.PageSpur.Controls.Add(Me.txtSpurB)
        Me.PageSpur.Controls.Add(Me.Label10)
        Me.PageSpur.Controls.Add(Me.txtSpurDM)
        Me.PageSpur.Controls.Add(Me.Label9)
        Me.PageSpur.Controls.Add(Me.txtSpurD1)
        Me.PageSpur.Controls.Add(Me.Label8)
        Me.PageSpur.Controls.Add(Me.txtSpurH)
        Me.PageSpur.Controls.Add(Me.Label7)
        Me.PageSpur.Controls.Add(Me.Label6)
        Me.PageSpur.Controls.Add(Me.Label5)
        Me.PageSpur.Controls.Add(Me.Label4)
        Me.PageSpur.Controls.Add(Me.ComboSpurMaterial)
        Me.PageSpur.Controls.Add(Me.lblMaterial)
        Me.PageSpur.Controls.Add(Me.txtSpurI)
        Me.PageSpur.Controls.Add(Me.ComboSpurZ)
        Me.PageSpur.Controls.Add(Me.ComboSpurM)
        Me.PageSpur.Controls.Add(Me.Label2)
        Me.PageSpur.Controls.Add(Me.lblSpurI)
        Me.PageSpur.Controls.Add(Me.Label1)
        Me.PageSpur.Controls.Add(Me.ComboSpurType)
        Me.PageSpur.Controls.Add(Me.PicSpurPreview)
        Me.PageSpur.Controls.Add(Me.txtSpurM)
        Me.PageSpur.Controls.Add(Me.txtSpurZ)
        resources.ApplyResources(Me.PageSpur, "PageSpur")
        Me.PageSpur.Name = "PageSpur"
        '
        'lblUOM1
        '
        resources.ApplyResources(Me.lblUOM1, "lblUOM1")
        Me.lblUOM1.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM1.Name = "lblUOM1"
        '
        'ToggleAuthoredSpur
        '
        resources.ApplyResources(Me.ToggleAuthoredSpur, "ToggleAuthoredSpur")
        Me.ToggleAuthoredSpur.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredSpur.Name = "ToggleAuthoredSpur"
        Me.ToggleAuthoredSpur.UseVisualStyleBackColor = False
        '
        'txtSpurDF
        '
        Me.txtSpurDF.BackColor = System.Drawing.Color.White
        Me.txtSpurDF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSpurDF, "txtSpurDF")
        Me.txtSpurDF.Name = "txtSpurDF"
        '
        'ToggleFastSpur
        '
        resources.ApplyResources(Me.ToggleFastSpur, "ToggleFastSpur")
        Me.ToggleFastSpur.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastSpur.Name = "ToggleFastSpur"
        Me.ToggleFastSpur.UseVisualStyleBackColor = False
        '
        'txtSpurDE
        '
        Me.txtSpurDE.BackColor = System.Drawing.Color.White
        Me.txtSpurDE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSpurDE, "txtSpurDE")
        Me.txtSpurDE.Name = "txtSpurDE"
        '
        'txtSpurDP
        '
        Me.txtSpurDP.BackColor = System.Drawing.Color.White
        Me.txtSpurDP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSpurDP, "txtSpurDP")
        Me.txtSpurDP.Name = "txtSpurDP"
        '
        'txtSpurA
        '
        resources.ApplyResources(Me.txtSpurA, "txtSpurA")
        Me.txtSpurA.Name = "txtSpurA"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'txtSpurB
        '
        resources.ApplyResources(Me.txtSpurB, "txtSpurB")
        Me.txtSpurB.Name = "txtSpurB"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Name = "Label10"
        '
        'txtSpurDM
        '
        resources.ApplyResources(Me.txtSpurDM, "txtSpurDM")
        Me.txtSpurDM.Name = "txtSpurDM"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Name = "Label9"
        '
        'txtSpurD1
        '
        resources.ApplyResources(Me.txtSpurD1, "txtSpurD1")
        Me.txtSpurD1.Name = "txtSpurD1"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        '
        'txtSpurH
        '
        resources.ApplyResources(Me.txtSpurH, "txtSpurH")
        Me.txtSpurH.Name = "txtSpurH"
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
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'ComboSpurMaterial
        '
        Me.ComboSpurMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSpurMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSpurMaterial, "ComboSpurMaterial")
        Me.ComboSpurMaterial.Name = "ComboSpurMaterial"
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.BackColor = System.Drawing.Color.Transparent
        Me.lblMaterial.Name = "lblMaterial"
        '
        'txtSpurI
        '
        resources.ApplyResources(Me.txtSpurI, "txtSpurI")
        Me.txtSpurI.Name = "txtSpurI"
        '
        'ComboSpurZ
        '
        Me.ComboSpurZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSpurZ.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSpurZ, "ComboSpurZ")
        Me.ComboSpurZ.Name = "ComboSpurZ"
        '
        'ComboSpurM
        '
        Me.ComboSpurM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSpurM.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSpurM, "ComboSpurM")
        Me.ComboSpurM.Name = "ComboSpurM"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'lblSpurI
        '
        resources.ApplyResources(Me.lblSpurI, "lblSpurI")
        Me.lblSpurI.BackColor = System.Drawing.Color.Transparent
        Me.lblSpurI.Name = "lblSpurI"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'ComboSpurType
        '
        Me.ComboSpurType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSpurType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSpurType, "ComboSpurType")
        Me.ComboSpurType.Name = "ComboSpurType"
        '
        'PicSpurPreview
        '
        Me.PicSpurPreview.BackColor = System.Drawing.Color.White
        Me.PicSpurPreview.Image = Global.PROGears.My.Resources.Resources.ghisa
        resources.ApplyResources(Me.PicSpurPreview, "PicSpurPreview")
        Me.PicSpurPreview.Name = "PicSpurPreview"
        Me.PicSpurPreview.TabStop = False
        '
        'txtSpurM
        '
        resources.ApplyResources(Me.txtSpurM, "txtSpurM")
        Me.txtSpurM.Name = "txtSpurM"
        Me.txtSpurM.ReadOnly = True
        '
        'txtSpurZ
        '
        resources.ApplyResources(Me.txtSpurZ, "txtSpurZ")
        Me.txtSpurZ.Name = "txtSpurZ"
        Me.txtSpurZ.ReadOnly = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.lblUOM2)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleAuthoredRack)
        Me.UltraTabPageControl2.Controls.Add(Me.ToggleFastRack)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackL)
        Me.UltraTabPageControl2.Controls.Add(Me.Label16)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackB)
        Me.UltraTabPageControl2.Controls.Add(Me.Label17)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackHd)
        Me.UltraTabPageControl2.Controls.Add(Me.Label18)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackA)
        Me.UltraTabPageControl2.Controls.Add(Me.Label19)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackHo)
        Me.UltraTabPageControl2.Controls.Add(Me.Label20)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackZ)
        Me.UltraTabPageControl2.Controls.Add(Me.Label21)
        Me.UltraTabPageControl2.Controls.Add(Me.txtRackLength)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboRackMaterial)
        Me.UltraTabPageControl2.Controls.Add(Me.Label15)
        Me.UltraTabPageControl2.Controls.Add(Me.Label14)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboRackDIM)
        Me.UltraTabPageControl2.Controls.Add(Me.Label13)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboRackM)
        Me.UltraTabPageControl2.Controls.Add(Me.Label12)
        Me.UltraTabPageControl2.Controls.Add(Me.ComboRackType)
        Me.UltraTabPageControl2.Controls.Add(Me.PicRackPreview)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'lblUOM2
        '
        resources.ApplyResources(Me.lblUOM2, "lblUOM2")
        Me.lblUOM2.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM2.Name = "lblUOM2"
        '
        'ToggleAuthoredRack
        '
        resources.ApplyResources(Me.ToggleAuthoredRack, "ToggleAuthoredRack")
        Me.ToggleAuthoredRack.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredRack.Name = "ToggleAuthoredRack"
        Me.ToggleAuthoredRack.UseVisualStyleBackColor = False
        '
        'ToggleFastRack
        '
        resources.ApplyResources(Me.ToggleFastRack, "ToggleFastRack")
        Me.ToggleFastRack.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastRack.Name = "ToggleFastRack"
        Me.ToggleFastRack.UseVisualStyleBackColor = False
        '
        'txtRackL
        '
        resources.ApplyResources(Me.txtRackL, "txtRackL")
        Me.txtRackL.Name = "txtRackL"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Name = "Label16"
        '
        'txtRackB
        '
        resources.ApplyResources(Me.txtRackB, "txtRackB")
        Me.txtRackB.Name = "txtRackB"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Name = "Label17"
        '
        'txtRackHd
        '
        resources.ApplyResources(Me.txtRackHd, "txtRackHd")
        Me.txtRackHd.Name = "txtRackHd"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Name = "Label18"
        '
        'txtRackA
        '
        resources.ApplyResources(Me.txtRackA, "txtRackA")
        Me.txtRackA.Name = "txtRackA"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Name = "Label19"
        '
        'txtRackHo
        '
        resources.ApplyResources(Me.txtRackHo, "txtRackHo")
        Me.txtRackHo.Name = "txtRackHo"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Name = "Label20"
        '
        'txtRackZ
        '
        resources.ApplyResources(Me.txtRackZ, "txtRackZ")
        Me.txtRackZ.Name = "txtRackZ"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Name = "Label21"
        '
        'txtRackLength
        '
        resources.ApplyResources(Me.txtRackLength, "txtRackLength")
        Me.txtRackLength.Name = "txtRackLength"
        '
        'ComboRackMaterial
        '
        Me.ComboRackMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRackMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRackMaterial, "ComboRackMaterial")
        Me.ComboRackMaterial.Name = "ComboRackMaterial"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Name = "Label14"
        '
        'ComboRackDIM
        '
        Me.ComboRackDIM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRackDIM.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRackDIM, "ComboRackDIM")
        Me.ComboRackDIM.Name = "ComboRackDIM"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        '
        'ComboRackM
        '
        Me.ComboRackM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRackM.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRackM, "ComboRackM")
        Me.ComboRackM.Name = "ComboRackM"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        '
        'ComboRackType
        '
        Me.ComboRackType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRackType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRackType, "ComboRackType")
        Me.ComboRackType.Name = "ComboRackType"
        '
        'PicRackPreview
        '
        Me.PicRackPreview.BackColor = System.Drawing.Color.White
        Me.PicRackPreview.Image = Global.PROGears.My.Resources.Resources.cremagliere
        resources.ApplyResources(Me.PicRackPreview, "PicRackPreview")
        Me.PicRackPreview.Name = "PicRackPreview"
        Me.PicRackPreview.TabStop = False
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.lblUOM3)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboBevelMaterial)
        Me.UltraTabPageControl3.Controls.Add(Me.ToggleAuthoredBevel)
        Me.UltraTabPageControl3.Controls.Add(Me.ToggleFastBevel)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelF)
        Me.UltraTabPageControl3.Controls.Add(Me.Label26)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelA)
        Me.UltraTabPageControl3.Controls.Add(Me.Label27)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelLM)
        Me.UltraTabPageControl3.Controls.Add(Me.Label28)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelD1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label29)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelDM)
        Me.UltraTabPageControl3.Controls.Add(Me.Label30)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelDE)
        Me.UltraTabPageControl3.Controls.Add(Me.Label31)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelDP)
        Me.UltraTabPageControl3.Controls.Add(Me.Label32)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBevelZ)
        Me.UltraTabPageControl3.Controls.Add(Me.Label33)
        Me.UltraTabPageControl3.Controls.Add(Me.Label25)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboBevelZ)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboBevelRate)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboBevelM)
        Me.UltraTabPageControl3.Controls.Add(Me.Label24)
        Me.UltraTabPageControl3.Controls.Add(Me.Label22)
        Me.UltraTabPageControl3.Controls.Add(Me.Label23)
        Me.UltraTabPageControl3.Controls.Add(Me.ComboBevelType)
        Me.UltraTabPageControl3.Controls.Add(Me.PicBevelPreview)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'lblUOM3
        '
        resources.ApplyResources(Me.lblUOM3, "lblUOM3")
        Me.lblUOM3.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM3.Name = "lblUOM3"
        '
        'ComboBevelMaterial
        '
        Me.ComboBevelMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBevelMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBevelMaterial, "ComboBevelMaterial")
        Me.ComboBevelMaterial.Name = "ComboBevelMaterial"
        '
        'ToggleAuthoredBevel
        '
        resources.ApplyResources(Me.ToggleAuthoredBevel, "ToggleAuthoredBevel")
        Me.ToggleAuthoredBevel.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredBevel.Name = "ToggleAuthoredBevel"
        Me.ToggleAuthoredBevel.UseVisualStyleBackColor = False
        '
        'ToggleFastBevel
        '
        resources.ApplyResources(Me.ToggleFastBevel, "ToggleFastBevel")
        Me.ToggleFastBevel.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastBevel.Name = "ToggleFastBevel"
        Me.ToggleFastBevel.UseVisualStyleBackColor = False
        '
        'txtBevelF
        '
        resources.ApplyResources(Me.txtBevelF, "txtBevelF")
        Me.txtBevelF.Name = "txtBevelF"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Name = "Label26"
        '
        'txtBevelA
        '
        resources.ApplyResources(Me.txtBevelA, "txtBevelA")
        Me.txtBevelA.Name = "txtBevelA"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Name = "Label27"
        '
        'txtBevelLM
        '
        resources.ApplyResources(Me.txtBevelLM, "txtBevelLM")
        Me.txtBevelLM.Name = "txtBevelLM"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Name = "Label28"
        '
        'txtBevelD1
        '
        resources.ApplyResources(Me.txtBevelD1, "txtBevelD1")
        Me.txtBevelD1.Name = "txtBevelD1"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Name = "Label29"
        '
        'txtBevelDM
        '
        resources.ApplyResources(Me.txtBevelDM, "txtBevelDM")
        Me.txtBevelDM.Name = "txtBevelDM"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Name = "Label30"
        '
        'txtBevelDE
        '
        resources.ApplyResources(Me.txtBevelDE, "txtBevelDE")
        Me.txtBevelDE.Name = "txtBevelDE"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Name = "Label31"
        '
        'txtBevelDP
        '
        resources.ApplyResources(Me.txtBevelDP, "txtBevelDP")
        Me.txtBevelDP.Name = "txtBevelDP"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Name = "Label32"
        '
        'txtBevelZ
        '
        resources.ApplyResources(Me.txtBevelZ, "txtBevelZ")
        Me.txtBevelZ.Name = "txtBevelZ"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Name = "Label33"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Name = "Label25"
        '
        'ComboBevelZ
        '
        Me.ComboBevelZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBevelZ.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBevelZ, "ComboBevelZ")
        Me.ComboBevelZ.Name = "ComboBevelZ"
        '
        'ComboBevelRate
        '
        Me.ComboBevelRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBevelRate.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBevelRate, "ComboBevelRate")
        Me.ComboBevelRate.Name = "ComboBevelRate"
        '
        'ComboBevelM
        '
        Me.ComboBevelM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBevelM.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBevelM, "ComboBevelM")
        Me.ComboBevelM.Name = "ComboBevelM"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Name = "Label24"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Name = "Label22"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Name = "Label23"
        '
        'ComboBevelType
        '
        Me.ComboBevelType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBevelType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBevelType, "ComboBevelType")
        Me.ComboBevelType.Name = "ComboBevelType"
        '
        'PicBevelPreview
        '
        Me.PicBevelPreview.BackColor = System.Drawing.Color.White
        Me.PicBevelPreview.Image = Global.PROGears.My.Resources.Resources.coppieconiche
        resources.ApplyResources(Me.PicBevelPreview, "PicBevelPreview")
        Me.PicBevelPreview.Name = "PicBevelPreview"
        Me.PicBevelPreview.TabStop = False
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.lblUOM4)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboSprocketType)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleAuthoredSprocket)
        Me.UltraTabPageControl4.Controls.Add(Me.ToggleFastSprocket)
        Me.UltraTabPageControl4.Controls.Add(Me.Label47)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketDr)
        Me.UltraTabPageControl4.Controls.Add(Me.Label46)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketA)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketLi)
        Me.UltraTabPageControl4.Controls.Add(Me.Label37)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboSprocketModel)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboNumCorone)
        Me.UltraTabPageControl4.Controls.Add(Me.Label45)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketB)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketP)
        Me.UltraTabPageControl4.Controls.Add(Me.Label39)
        Me.UltraTabPageControl4.Controls.Add(Me.Label44)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketD1)
        Me.UltraTabPageControl4.Controls.Add(Me.Label40)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketDM)
        Me.UltraTabPageControl4.Controls.Add(Me.Label41)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketDP)
        Me.UltraTabPageControl4.Controls.Add(Me.Label42)
        Me.UltraTabPageControl4.Controls.Add(Me.txtSprocketDe)
        Me.UltraTabPageControl4.Controls.Add(Me.Label43)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboSprocketMaterial)
        Me.UltraTabPageControl4.Controls.Add(Me.Label34)
        Me.UltraTabPageControl4.Controls.Add(Me.ComboSprocketZ)
        Me.UltraTabPageControl4.Controls.Add(Me.Label36)
        Me.UltraTabPageControl4.Controls.Add(Me.Label38)
        Me.UltraTabPageControl4.Controls.Add(Me.PicSprocketPreview)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'lblUOM4
        '
        resources.ApplyResources(Me.lblUOM4, "lblUOM4")
        Me.lblUOM4.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM4.Name = "lblUOM4"
        '
        'ComboSprocketType
        '
        Me.ComboSprocketType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSprocketType.DropDownWidth = 400
        Me.ComboSprocketType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSprocketType, "ComboSprocketType")
        Me.ComboSprocketType.Name = "ComboSprocketType"
        '
        'ToggleAuthoredSprocket
        '
        resources.ApplyResources(Me.ToggleAuthoredSprocket, "ToggleAuthoredSprocket")
        Me.ToggleAuthoredSprocket.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredSprocket.Name = "ToggleAuthoredSprocket"
        Me.ToggleAuthoredSprocket.UseVisualStyleBackColor = False
        '
        'ToggleFastSprocket
        '
        resources.ApplyResources(Me.ToggleFastSprocket, "ToggleFastSprocket")
        Me.ToggleFastSprocket.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastSprocket.Name = "ToggleFastSprocket"
        Me.ToggleFastSprocket.UseVisualStyleBackColor = False
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Name = "Label47"
        '
        'txtSprocketDr
        '
        resources.ApplyResources(Me.txtSprocketDr, "txtSprocketDr")
        Me.txtSprocketDr.Name = "txtSprocketDr"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Name = "Label46"
        '
        'txtSprocketA
        '
        resources.ApplyResources(Me.txtSprocketA, "txtSprocketA")
        Me.txtSprocketA.Name = "txtSprocketA"
        '
        'txtSprocketLi
        '
        resources.ApplyResources(Me.txtSprocketLi, "txtSprocketLi")
        Me.txtSprocketLi.Name = "txtSprocketLi"
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Name = "Label37"
        '
        'ComboSprocketModel
        '
        Me.ComboSprocketModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSprocketModel.FormattingEnabled = True
        Me.ComboSprocketModel.Items.AddRange(New Object() {resources.GetString("ComboSprocketModel.Items"), resources.GetString("ComboSprocketModel.Items1")})
        resources.ApplyResources(Me.ComboSprocketModel, "ComboSprocketModel")
        Me.ComboSprocketModel.Name = "ComboSprocketModel"
        '
        'ComboNumCorone
        '
        Me.ComboNumCorone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNumCorone.FormattingEnabled = True
        Me.ComboNumCorone.Items.AddRange(New Object() {resources.GetString("ComboNumCorone.Items"), resources.GetString("ComboNumCorone.Items1"), resources.GetString("ComboNumCorone.Items2")})
        resources.ApplyResources(Me.ComboNumCorone, "ComboNumCorone")
        Me.ComboNumCorone.Name = "ComboNumCorone"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Name = "Label45"
        '
        'txtSprocketB
        '
        resources.ApplyResources(Me.txtSprocketB, "txtSprocketB")
        Me.txtSprocketB.Name = "txtSprocketB"
        '
        'txtSprocketP
        '
        resources.ApplyResources(Me.txtSprocketP, "txtSprocketP")
        Me.txtSprocketP.Name = "txtSprocketP"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Name = "Label39"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Name = "Label44"
        '
        'txtSprocketD1
        '
        resources.ApplyResources(Me.txtSprocketD1, "txtSprocketD1")
        Me.txtSprocketD1.Name = "txtSprocketD1"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Name = "Label40"
        '
        'txtSprocketDM
        '
        resources.ApplyResources(Me.txtSprocketDM, "txtSprocketDM")
        Me.txtSprocketDM.Name = "txtSprocketDM"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Name = "Label41"
        '
        'txtSprocketDP
        '
        resources.ApplyResources(Me.txtSprocketDP, "txtSprocketDP")
        Me.txtSprocketDP.Name = "txtSprocketDP"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Name = "Label42"
        '
        'txtSprocketDe
        '
        resources.ApplyResources(Me.txtSprocketDe, "txtSprocketDe")
        Me.txtSprocketDe.Name = "txtSprocketDe"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Name = "Label43"
        '
        'ComboSprocketMaterial
        '
        Me.ComboSprocketMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSprocketMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSprocketMaterial, "ComboSprocketMaterial")
        Me.ComboSprocketMaterial.Name = "ComboSprocketMaterial"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Name = "Label34"
        '
        'ComboSprocketZ
        '
        Me.ComboSprocketZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSprocketZ.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSprocketZ, "ComboSprocketZ")
        Me.ComboSprocketZ.Name = "ComboSprocketZ"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Name = "Label36"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Name = "Label38"
        '
        'PicSprocketPreview
        '
        Me.PicSprocketPreview.BackColor = System.Drawing.Color.White
        Me.PicSprocketPreview.Image = Global.PROGears.My.Resources.Resources.corona01
        resources.ApplyResources(Me.PicSprocketPreview, "PicSprocketPreview")
        Me.PicSprocketPreview.Name = "PicSprocketPreview"
        Me.PicSprocketPreview.TabStop = False
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.ComboPulleyFamily)
        Me.UltraTabPageControl5.Controls.Add(Me.lblUOM5)
        Me.UltraTabPageControl5.Controls.Add(Me.lblType)
        Me.UltraTabPageControl5.Controls.Add(Me.ToggleAuthoredPulley)
        Me.UltraTabPageControl5.Controls.Add(Me.ToggleFastPulley)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyNF)
        Me.UltraTabPageControl5.Controls.Add(Me.Label50)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyL)
        Me.UltraTabPageControl5.Controls.Add(Me.Label51)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyF)
        Me.UltraTabPageControl5.Controls.Add(Me.Label52)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyD)
        Me.UltraTabPageControl5.Controls.Add(Me.Label53)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyDM)
        Me.UltraTabPageControl5.Controls.Add(Me.Label54)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyDF)
        Me.UltraTabPageControl5.Controls.Add(Me.Label55)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyDE)
        Me.UltraTabPageControl5.Controls.Add(Me.Label56)
        Me.UltraTabPageControl5.Controls.Add(Me.txtPulleyDP)
        Me.UltraTabPageControl5.Controls.Add(Me.Label57)
        Me.UltraTabPageControl5.Controls.Add(Me.ComboPulleyMaterial)
        Me.UltraTabPageControl5.Controls.Add(Me.Label48)
        Me.UltraTabPageControl5.Controls.Add(Me.ComboPulleyZ)
        Me.UltraTabPageControl5.Controls.Add(Me.Label3)
        Me.UltraTabPageControl5.Controls.Add(Me.Label49)
        Me.UltraTabPageControl5.Controls.Add(Me.ComboPulleyType)
        Me.UltraTabPageControl5.Controls.Add(Me.PicPulleyPreview)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'ComboPulleyFamily
        '
        Me.ComboPulleyFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPulleyFamily.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPulleyFamily, "ComboPulleyFamily")
        Me.ComboPulleyFamily.Name = "ComboPulleyFamily"
        '
        'lblUOM5
        '
        resources.ApplyResources(Me.lblUOM5, "lblUOM5")
        Me.lblUOM5.BackColor = System.Drawing.Color.Transparent
        Me.lblUOM5.Name = "lblUOM5"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.BackColor = System.Drawing.Color.Transparent
        Me.lblType.Name = "lblType"
        '
        'ToggleAuthoredPulley
        '
        resources.ApplyResources(Me.ToggleAuthoredPulley, "ToggleAuthoredPulley")
        Me.ToggleAuthoredPulley.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthoredPulley.Name = "ToggleAuthoredPulley"
        Me.ToggleAuthoredPulley.UseVisualStyleBackColor = False
        '
        'ToggleFastPulley
        '
        resources.ApplyResources(Me.ToggleFastPulley, "ToggleFastPulley")
        Me.ToggleFastPulley.BackColor = System.Drawing.Color.Transparent
        Me.ToggleFastPulley.Name = "ToggleFastPulley"
        Me.ToggleFastPulley.UseVisualStyleBackColor = False
        '
        'txtPulleyNF
        '
        resources.ApplyResources(Me.txtPulleyNF, "txtPulleyNF")
        Me.txtPulleyNF.Name = "txtPulleyNF"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Name = "Label50"
        '
        'txtPulleyL
        '
        resources.ApplyResources(Me.txtPulleyL, "txtPulleyL")
        Me.txtPulleyL.Name = "txtPulleyL"
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Name = "Label51"
        '
        'txtPulleyF
        '
        resources.ApplyResources(Me.txtPulleyF, "txtPulleyF")
        Me.txtPulleyF.Name = "txtPulleyF"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Name = "Label52"
        '
        'txtPulleyD
        '
        resources.ApplyResources(Me.txtPulleyD, "txtPulleyD")
        Me.txtPulleyD.Name = "txtPulleyD"
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Name = "Label53"
        '
        'txtPulleyDM
        '
        resources.ApplyResources(Me.txtPulleyDM, "txtPulleyDM")
        Me.txtPulleyDM.Name = "txtPulleyDM"
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Name = "Label54"
        '
        'txtPulleyDF
        '
        resources.ApplyResources(Me.txtPulleyDF, "txtPulleyDF")
        Me.txtPulleyDF.Name = "txtPulleyDF"
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Name = "Label55"
        '
        'txtPulleyDE
        '
        resources.ApplyResources(Me.txtPulleyDE, "txtPulleyDE")
        Me.txtPulleyDE.Name = "txtPulleyDE"
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.Name = "Label56"
        '
        'txtPulleyDP
        '
        resources.ApplyResources(Me.txtPulleyDP, "txtPulleyDP")
        Me.txtPulleyDP.Name = "txtPulleyDP"
        '
        'Label57
        '
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Name = "Label57"
        '
        'ComboPulleyMaterial
        '
        Me.ComboPulleyMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPulleyMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPulleyMaterial, "ComboPulleyMaterial")
        Me.ComboPulleyMaterial.Name = "ComboPulleyMaterial"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Name = "Label48"
        '
        'ComboPulleyZ
        '
        Me.ComboPulleyZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPulleyZ.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPulleyZ, "ComboPulleyZ")
        Me.ComboPulleyZ.Name = "ComboPulleyZ"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Name = "Label49"
        '
        'ComboPulleyType
        '
        Me.ComboPulleyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPulleyType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPulleyType, "ComboPulleyType")
        Me.ComboPulleyType.Name = "ComboPulleyType"
        '
        'PicPulleyPreview
        '
        Me.PicPulleyPreview.BackColor = System.Drawing.Color.White
        Me.PicPulleyPreview.Image = Global.PROGears.My.Resources.Resources.puleggia
        resources.ApplyResources(Me.PicPulleyPreview, "PicPulleyPreview")
        Me.PicPulleyPreview.Name = "PicPulleyPreview"
        Me.PicPulleyPreview.TabStop = False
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
        Me.ComboPNMode.DropDownWidth = 250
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
        Me.TabTypes.Controls.Add(Me.PageSpur)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl3)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl4)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl5)
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab1.TabPage = Me.PageSpur
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab5.TabPage = Me.UltraTabPageControl5
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'ImageListSpur
        '
        Me.ImageListSpur.ImageStream = CType(resources.GetObject("ImageListSpur.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSpur.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSpur.Images.SetKeyName(0, "foro.bmp")
        Me.ImageListSpur.Images.SetKeyName(1, "NO foro.bmp")
        Me.ImageListSpur.Images.SetKeyName(2, "mozzo NO foro.bmp")
        Me.ImageListSpur.Images.SetKeyName(3, "mozzo foro.bmp")
        Me.ImageListSpur.Images.SetKeyName(4, "ghisa.bmp")
        '
        'ImageListSprocket
        '
        Me.ImageListSprocket.ImageStream = CType(resources.GetObject("ImageListSprocket.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSprocket.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSprocket.Images.SetKeyName(0, "corona01.bmp")
        Me.ImageListSprocket.Images.SetKeyName(1, "corona02.bmp")
        Me.ImageListSprocket.Images.SetKeyName(2, "corona03.bmp")
        Me.ImageListSprocket.Images.SetKeyName(3, "pignone01.bmp")
        Me.ImageListSprocket.Images.SetKeyName(4, "pignone02.bmp")
        Me.ImageListSprocket.Images.SetKeyName(5, "pignone03.bmp")
        '
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = Global.PROGears.My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Image = Global.PROGears.My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Image = Global.PROGears.My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = Global.PROGears.My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = Global.PROGears.My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'ImageListPulley
        '
        Me.ImageListPulley.ImageStream = CType(resources.GetObject("ImageListPulley.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListPulley.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListPulley.Images.SetKeyName(0, "06 puleggia pic bordi.bmp")
        Me.ImageListPulley.Images.SetKeyName(1, "01 puleggia bordi mozzo.bmp")
        Me.ImageListPulley.Images.SetKeyName(2, "02 puleggia mozzo.bmp")
        Me.ImageListPulley.Images.SetKeyName(3, "03 puleggia.bmp")
        Me.ImageListPulley.Images.SetKeyName(4, "04 puleggia bordi.bmp")
        Me.ImageListPulley.Images.SetKeyName(5, "05 puleggia pic.bmp")
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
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
        Me.StatusLabel.Image = Global.PROGears.My.Resources.Resources.EditTable
        Me.StatusLabel.Name = "StatusLabel"
        '
        'StatusLabelDatFile
        '
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.StatusLabelDatFile.Image = Global.PROGears.My.Resources.Resources.EditTable
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        Me.StatusLabelDatFile.Spring = True
        '
        'dlgGears
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.TabTypes)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgGears"
        Me.ShowInTaskbar = False
        Me.PageSpur.ResumeLayout(False)
        Me.PageSpur.PerformLayout()
        CType(Me.PicSpurPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        CType(Me.PicRackPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        CType(Me.PicBevelPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        CType(Me.PicSprocketPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        CType(Me.PicPulleyPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypes.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
