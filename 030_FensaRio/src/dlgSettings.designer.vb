Partial Class dlgSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettings))
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel3 = New Infragistics.Win.Misc.UltraPanel()
        Me.ToggleColorElms = New System.Windows.Forms.CheckBox()
        Me.ColorPickerElms = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.ColorPickerBackground = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToggleCreateRoof = New System.Windows.Forms.CheckBox()
        Me.ToggleCreateFloor = New System.Windows.Forms.CheckBox()
        Me.ToggleEnableSnap = New System.Windows.Forms.CheckBox()
        Me.OptUnitOfMeasure = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel2 = New Infragistics.Win.Misc.UltraPanel()
        Me.ComboFloorTh = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.GroupWallReflection = New System.Windows.Forms.GroupBox()
        Me.OptFloorReflession3 = New System.Windows.Forms.RadioButton()
        Me.OptFloorReflession2 = New System.Windows.Forms.RadioButton()
        Me.OptFloorReflession1 = New System.Windows.Forms.RadioButton()
        Me.OptFloorReflession0 = New System.Windows.Forms.RadioButton()
        Me.LVFloorTexture = New System.Windows.Forms.ListView()
        Me.ImageListWallTextures = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupFloorSmartPaint = New System.Windows.Forms.GroupBox()
        Me.PanelFloorColors = New System.Windows.Forms.Panel()
        Me.btnFloorOtherColors = New System.Windows.Forms.Button()
        Me.PC1 = New System.Windows.Forms.Panel()
        Me.PC16 = New System.Windows.Forms.Panel()
        Me.PC18 = New System.Windows.Forms.Panel()
        Me.PC10 = New System.Windows.Forms.Panel()
        Me.PC3 = New System.Windows.Forms.Panel()
        Me.PC21 = New System.Windows.Forms.Panel()
        Me.PC25 = New System.Windows.Forms.Panel()
        Me.PC11 = New System.Windows.Forms.Panel()
        Me.PC9 = New System.Windows.Forms.Panel()
        Me.PC17 = New System.Windows.Forms.Panel()
        Me.PC6 = New System.Windows.Forms.Panel()
        Me.PC12 = New System.Windows.Forms.Panel()
        Me.PC20 = New System.Windows.Forms.Panel()
        Me.PC24 = New System.Windows.Forms.Panel()
        Me.PC2 = New System.Windows.Forms.Panel()
        Me.PC8 = New System.Windows.Forms.Panel()
        Me.PC5 = New System.Windows.Forms.Panel()
        Me.PC13 = New System.Windows.Forms.Panel()
        Me.PC23 = New System.Windows.Forms.Panel()
        Me.PC4 = New System.Windows.Forms.Panel()
        Me.PC14 = New System.Windows.Forms.Panel()
        Me.PC19 = New System.Windows.Forms.Panel()
        Me.PC7 = New System.Windows.Forms.Panel()
        Me.PC15 = New System.Windows.Forms.Panel()
        Me.PC22 = New System.Windows.Forms.Panel()
        Me.ComboFloorPaint = New System.Windows.Forms.ComboBox()
        Me.PicFloorPreview = New System.Windows.Forms.PictureBox()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.ComboRoofTh = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OptRoofReflession3 = New System.Windows.Forms.RadioButton()
        Me.OptRoofReflession2 = New System.Windows.Forms.RadioButton()
        Me.OptRoofReflession1 = New System.Windows.Forms.RadioButton()
        Me.OptRoofReflession0 = New System.Windows.Forms.RadioButton()
        Me.GroupRoofSmartPaint = New System.Windows.Forms.GroupBox()
        Me.PanelRoofColors = New System.Windows.Forms.Panel()
        Me.btnRoofOtherColors = New System.Windows.Forms.Button()
        Me.PR1 = New System.Windows.Forms.Panel()
        Me.PR16 = New System.Windows.Forms.Panel()
        Me.PR18 = New System.Windows.Forms.Panel()
        Me.PR10 = New System.Windows.Forms.Panel()
        Me.PR3 = New System.Windows.Forms.Panel()
        Me.PR21 = New System.Windows.Forms.Panel()
        Me.PR25 = New System.Windows.Forms.Panel()
        Me.PR11 = New System.Windows.Forms.Panel()
        Me.PR9 = New System.Windows.Forms.Panel()
        Me.PR17 = New System.Windows.Forms.Panel()
        Me.PR6 = New System.Windows.Forms.Panel()
        Me.PR12 = New System.Windows.Forms.Panel()
        Me.PR20 = New System.Windows.Forms.Panel()
        Me.PR24 = New System.Windows.Forms.Panel()
        Me.PR2 = New System.Windows.Forms.Panel()
        Me.PR8 = New System.Windows.Forms.Panel()
        Me.PR5 = New System.Windows.Forms.Panel()
        Me.PR13 = New System.Windows.Forms.Panel()
        Me.PR23 = New System.Windows.Forms.Panel()
        Me.PR4 = New System.Windows.Forms.Panel()
        Me.PR14 = New System.Windows.Forms.Panel()
        Me.PR19 = New System.Windows.Forms.Panel()
        Me.PR7 = New System.Windows.Forms.Panel()
        Me.PR15 = New System.Windows.Forms.Panel()
        Me.PR22 = New System.Windows.Forms.Panel()
        Me.ComboRoofPaint = New System.Windows.Forms.ComboBox()
        Me.PicRoofPreview = New System.Windows.Forms.PictureBox()
        Me.LVRoofTexture = New System.Windows.Forms.ListView()
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraPanel3.ClientArea.SuspendLayout()
        Me.UltraPanel3.SuspendLayout()
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickerBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraPanel2.ClientArea.SuspendLayout()
        Me.UltraPanel2.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWallReflection.SuspendLayout()
        Me.GroupFloorSmartPaint.SuspendLayout()
        Me.PanelFloorColors.SuspendLayout()
        CType(Me.PicFloorPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupRoofSmartPaint.SuspendLayout()
        Me.PanelRoofColors.SuspendLayout()
        CType(Me.PicRoofPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPanel3)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(344, 197)
        '
        'UltraPanel3
        '
        '
        'UltraPanel3.ClientArea
        '
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ToggleColorElms)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ColorPickerElms)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ColorPickerBackground)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.Label3)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ToggleCreateRoof)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ToggleCreateFloor)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.ToggleEnableSnap)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.OptUnitOfMeasure)
        Me.UltraPanel3.ClientArea.Controls.Add(Me.Label1)
        Me.UltraPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel3.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel3.Name = "UltraPanel3"
        Me.UltraPanel3.Size = New System.Drawing.Size(344, 197)
        Me.UltraPanel3.TabIndex = 0
        '
        'ToggleColorElms
        '
        Me.ToggleColorElms.AutoSize = True
        Me.ToggleColorElms.Location = New System.Drawing.Point(22, 77)
        Me.ToggleColorElms.Name = "ToggleColorElms"
        Me.ToggleColorElms.Size = New System.Drawing.Size(159, 17)
        Me.ToggleColorElms.TabIndex = 49
        Me.ToggleColorElms.Text = "Convert Color of Element To"
        Me.ToggleColorElms.UseVisualStyleBackColor = True
        '
        'ColorPickerElms
        '
        Me.ColorPickerElms.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorPickerElms.Location = New System.Drawing.Point(191, 74)
        Me.ColorPickerElms.Name = "ColorPickerElms"
        Me.ColorPickerElms.Size = New System.Drawing.Size(139, 21)
        Me.ColorPickerElms.TabIndex = 48
        Me.ColorPickerElms.Text = "Control"
        '
        'ColorPickerBackground
        '
        Me.ColorPickerBackground.Location = New System.Drawing.Point(191, 47)
        Me.ColorPickerBackground.Name = "ColorPickerBackground"
        Me.ColorPickerBackground.Size = New System.Drawing.Size(139, 21)
        Me.ColorPickerBackground.TabIndex = 44
        Me.ColorPickerBackground.Text = "Control"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Background Color"
        '
        'ToggleCreateRoof
        '
        Me.ToggleCreateRoof.AutoSize = True
        Me.ToggleCreateRoof.Location = New System.Drawing.Point(22, 146)
        Me.ToggleCreateRoof.Name = "ToggleCreateRoof"
        Me.ToggleCreateRoof.Size = New System.Drawing.Size(80, 17)
        Me.ToggleCreateRoof.TabIndex = 42
        Me.ToggleCreateRoof.Text = "CreateRoof"
        Me.ToggleCreateRoof.UseVisualStyleBackColor = True
        '
        'ToggleCreateFloor
        '
        Me.ToggleCreateFloor.AutoSize = True
        Me.ToggleCreateFloor.Location = New System.Drawing.Point(22, 123)
        Me.ToggleCreateFloor.Name = "ToggleCreateFloor"
        Me.ToggleCreateFloor.Size = New System.Drawing.Size(80, 17)
        Me.ToggleCreateFloor.TabIndex = 4
        Me.ToggleCreateFloor.Text = "CreateFloor"
        Me.ToggleCreateFloor.UseVisualStyleBackColor = True
        '
        'ToggleEnableSnap
        '
        Me.ToggleEnableSnap.AutoSize = True
        Me.ToggleEnableSnap.Location = New System.Drawing.Point(22, 100)
        Me.ToggleEnableSnap.Name = "ToggleEnableSnap"
        Me.ToggleEnableSnap.Size = New System.Drawing.Size(87, 17)
        Me.ToggleEnableSnap.TabIndex = 3
        Me.ToggleEnableSnap.Text = "Enable Snap"
        Me.ToggleEnableSnap.UseVisualStyleBackColor = True
        '
        'OptUnitOfMeasure
        '
        Me.OptUnitOfMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptUnitOfMeasure.FormattingEnabled = True
        Me.OptUnitOfMeasure.Items.AddRange(New Object() {"Millimeters", "Centimeters", "Meters", "Inches", "Feets", "Yards"})
        Me.OptUnitOfMeasure.Location = New System.Drawing.Point(191, 20)
        Me.OptUnitOfMeasure.Name = "OptUnitOfMeasure"
        Me.OptUnitOfMeasure.Size = New System.Drawing.Size(139, 21)
        Me.OptUnitOfMeasure.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Default Unit"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraPanel2)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(344, 197)
        '
        'UltraPanel2
        '
        '
        'UltraPanel2.ClientArea
        '
        Me.UltraPanel2.ClientArea.Controls.Add(Me.ComboFloorTh)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.Label9)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.PictureBox6)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.GroupWallReflection)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.LVFloorTexture)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.GroupFloorSmartPaint)
        Me.UltraPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel2.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel2.Name = "UltraPanel2"
        Me.UltraPanel2.Size = New System.Drawing.Size(344, 197)
        Me.UltraPanel2.TabIndex = 43
        '
        'ComboFloorTh
        '
        Me.ComboFloorTh.FormattingEnabled = True
        Me.ComboFloorTh.Location = New System.Drawing.Point(105, 168)
        Me.ComboFloorTh.Name = "ComboFloorTh"
        Me.ComboFloorTh.Size = New System.Drawing.Size(75, 21)
        Me.ComboFloorTh.TabIndex = 97
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 171)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 13)
        Me.Label9.TabIndex = 96
        Me.Label9.Text = "Thickness"
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = My.Resources.Resources.Sp_rialzo_24x24
        Me.PictureBox6.Location = New System.Drawing.Point(73, 166)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox6.TabIndex = 94
        Me.PictureBox6.TabStop = False
        '
        'GroupWallReflection
        '
        Me.GroupWallReflection.Controls.Add(Me.OptFloorReflession3)
        Me.GroupWallReflection.Controls.Add(Me.OptFloorReflession2)
        Me.GroupWallReflection.Controls.Add(Me.OptFloorReflession1)
        Me.GroupWallReflection.Controls.Add(Me.OptFloorReflession0)
        Me.GroupWallReflection.Location = New System.Drawing.Point(247, 3)
        Me.GroupWallReflection.Name = "GroupWallReflection"
        Me.GroupWallReflection.Size = New System.Drawing.Size(90, 156)
        Me.GroupWallReflection.TabIndex = 31
        Me.GroupWallReflection.TabStop = False
        Me.GroupWallReflection.Text = "Reflection"
        '
        'OptFloorReflession3
        '
        Me.OptFloorReflession3.AutoSize = True
        Me.OptFloorReflession3.Location = New System.Drawing.Point(10, 104)
        Me.OptFloorReflession3.Name = "OptFloorReflession3"
        Me.OptFloorReflession3.Size = New System.Drawing.Size(50, 17)
        Me.OptFloorReflession3.TabIndex = 38
        Me.OptFloorReflession3.Text = "Hight"
        Me.OptFloorReflession3.UseVisualStyleBackColor = True
        '
        'OptFloorReflession2
        '
        Me.OptFloorReflession2.AutoSize = True
        Me.OptFloorReflession2.Location = New System.Drawing.Point(10, 81)
        Me.OptFloorReflession2.Name = "OptFloorReflession2"
        Me.OptFloorReflession2.Size = New System.Drawing.Size(62, 17)
        Me.OptFloorReflession2.TabIndex = 37
        Me.OptFloorReflession2.Text = "Medium"
        Me.OptFloorReflession2.UseVisualStyleBackColor = True
        '
        'OptFloorReflession1
        '
        Me.OptFloorReflession1.AutoSize = True
        Me.OptFloorReflession1.Location = New System.Drawing.Point(10, 58)
        Me.OptFloorReflession1.Name = "OptFloorReflession1"
        Me.OptFloorReflession1.Size = New System.Drawing.Size(45, 17)
        Me.OptFloorReflession1.TabIndex = 36
        Me.OptFloorReflession1.Text = "Low"
        Me.OptFloorReflession1.UseVisualStyleBackColor = True
        '
        'OptFloorReflession0
        '
        Me.OptFloorReflession0.AutoSize = True
        Me.OptFloorReflession0.Checked = True
        Me.OptFloorReflession0.Location = New System.Drawing.Point(10, 35)
        Me.OptFloorReflession0.Name = "OptFloorReflession0"
        Me.OptFloorReflession0.Size = New System.Drawing.Size(51, 17)
        Me.OptFloorReflession0.TabIndex = 35
        Me.OptFloorReflession0.TabStop = True
        Me.OptFloorReflession0.Text = "None"
        Me.OptFloorReflession0.UseVisualStyleBackColor = True
        '
        'LVFloorTexture
        '
        Me.LVFloorTexture.AutoArrange = False
        Me.LVFloorTexture.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVFloorTexture.HideSelection = False
        Me.LVFloorTexture.LabelWrap = False
        Me.LVFloorTexture.LargeImageList = Me.ImageListWallTextures
        Me.LVFloorTexture.Location = New System.Drawing.Point(191, 161)
        Me.LVFloorTexture.MultiSelect = False
        Me.LVFloorTexture.Name = "LVFloorTexture"
        Me.LVFloorTexture.ShowGroups = False
        Me.LVFloorTexture.Size = New System.Drawing.Size(116, 136)
        Me.LVFloorTexture.TabIndex = 40
        Me.LVFloorTexture.UseCompatibleStateImageBehavior = False
        Me.LVFloorTexture.Visible = False
        '
        'ImageListWallTextures
        '
        Me.ImageListWallTextures.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWallTextures.ImageSize = New System.Drawing.Size(50, 50)
        Me.ImageListWallTextures.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupFloorSmartPaint
        '
        Me.GroupFloorSmartPaint.Controls.Add(Me.PanelFloorColors)
        Me.GroupFloorSmartPaint.Controls.Add(Me.ComboFloorPaint)
        Me.GroupFloorSmartPaint.Controls.Add(Me.PicFloorPreview)
        Me.GroupFloorSmartPaint.Location = New System.Drawing.Point(5, 3)
        Me.GroupFloorSmartPaint.Name = "GroupFloorSmartPaint"
        Me.GroupFloorSmartPaint.Size = New System.Drawing.Size(239, 158)
        Me.GroupFloorSmartPaint.TabIndex = 2
        Me.GroupFloorSmartPaint.TabStop = False
        Me.GroupFloorSmartPaint.Text = "SmartPaint"
        '
        'PanelFloorColors
        '
        Me.PanelFloorColors.Controls.Add(Me.btnFloorOtherColors)
        Me.PanelFloorColors.Controls.Add(Me.PC1)
        Me.PanelFloorColors.Controls.Add(Me.PC16)
        Me.PanelFloorColors.Controls.Add(Me.PC18)
        Me.PanelFloorColors.Controls.Add(Me.PC10)
        Me.PanelFloorColors.Controls.Add(Me.PC3)
        Me.PanelFloorColors.Controls.Add(Me.PC21)
        Me.PanelFloorColors.Controls.Add(Me.PC25)
        Me.PanelFloorColors.Controls.Add(Me.PC11)
        Me.PanelFloorColors.Controls.Add(Me.PC9)
        Me.PanelFloorColors.Controls.Add(Me.PC17)
        Me.PanelFloorColors.Controls.Add(Me.PC6)
        Me.PanelFloorColors.Controls.Add(Me.PC12)
        Me.PanelFloorColors.Controls.Add(Me.PC20)
        Me.PanelFloorColors.Controls.Add(Me.PC24)
        Me.PanelFloorColors.Controls.Add(Me.PC2)
        Me.PanelFloorColors.Controls.Add(Me.PC8)
        Me.PanelFloorColors.Controls.Add(Me.PC5)
        Me.PanelFloorColors.Controls.Add(Me.PC13)
        Me.PanelFloorColors.Controls.Add(Me.PC23)
        Me.PanelFloorColors.Controls.Add(Me.PC4)
        Me.PanelFloorColors.Controls.Add(Me.PC14)
        Me.PanelFloorColors.Controls.Add(Me.PC19)
        Me.PanelFloorColors.Controls.Add(Me.PC7)
        Me.PanelFloorColors.Controls.Add(Me.PC15)
        Me.PanelFloorColors.Controls.Add(Me.PC22)
        Me.PanelFloorColors.Location = New System.Drawing.Point(111, 20)
        Me.PanelFloorColors.Name = "PanelFloorColors"
        Me.PanelFloorColors.Size = New System.Drawing.Size(105, 128)
        Me.PanelFloorColors.TabIndex = 30
        '
        'btnFloorOtherColors
        '
        Me.btnFloorOtherColors.Location = New System.Drawing.Point(20, 98)
        Me.btnFloorOtherColors.Name = "btnFloorOtherColors"
        Me.btnFloorOtherColors.Size = New System.Drawing.Size(79, 21)
        Me.btnFloorOtherColors.TabIndex = 44
        Me.btnFloorOtherColors.Text = "More Colors.."
        Me.btnFloorOtherColors.UseVisualStyleBackColor = True
        '
        'PC1
        '
        Me.PC1.BackColor = System.Drawing.Color.White
        Me.PC1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC1.Location = New System.Drawing.Point(3, 3)
        Me.PC1.Margin = New System.Windows.Forms.Padding(1)
        Me.PC1.Name = "PC1"
        Me.PC1.Size = New System.Drawing.Size(18, 18)
        Me.PC1.TabIndex = 36
        '
        'PC16
        '
        Me.PC16.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PC16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC16.Location = New System.Drawing.Point(3, 57)
        Me.PC16.Margin = New System.Windows.Forms.Padding(1)
        Me.PC16.Name = "PC16"
        Me.PC16.Size = New System.Drawing.Size(18, 18)
        Me.PC16.TabIndex = 30
        '
        'PC18
        '
        Me.PC18.BackColor = System.Drawing.Color.Lime
        Me.PC18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC18.Location = New System.Drawing.Point(43, 57)
        Me.PC18.Name = "PC18"
        Me.PC18.Size = New System.Drawing.Size(18, 18)
        Me.PC18.TabIndex = 33
        '
        'PC10
        '
        Me.PC10.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PC10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC10.Location = New System.Drawing.Point(83, 22)
        Me.PC10.Name = "PC10"
        Me.PC10.Size = New System.Drawing.Size(18, 18)
        Me.PC10.TabIndex = 34
        '
        'PC3
        '
        Me.PC3.BackColor = System.Drawing.Color.LightGray
        Me.PC3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC3.Location = New System.Drawing.Point(43, 3)
        Me.PC3.Name = "PC3"
        Me.PC3.Size = New System.Drawing.Size(18, 18)
        Me.PC3.TabIndex = 32
        '
        'PC21
        '
        Me.PC21.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PC21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC21.Location = New System.Drawing.Point(3, 76)
        Me.PC21.Margin = New System.Windows.Forms.Padding(1)
        Me.PC21.Name = "PC21"
        Me.PC21.Size = New System.Drawing.Size(18, 18)
        Me.PC21.TabIndex = 31
        '
        'PC25
        '
        Me.PC25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PC25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC25.Location = New System.Drawing.Point(83, 76)
        Me.PC25.Name = "PC25"
        Me.PC25.Size = New System.Drawing.Size(18, 18)
        Me.PC25.TabIndex = 38
        '
        'PC11
        '
        Me.PC11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PC11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC11.Location = New System.Drawing.Point(3, 40)
        Me.PC11.Margin = New System.Windows.Forms.Padding(1)
        Me.PC11.Name = "PC11"
        Me.PC11.Size = New System.Drawing.Size(18, 18)
        Me.PC11.TabIndex = 39
        '
        'PC9
        '
        Me.PC9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PC9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC9.Location = New System.Drawing.Point(63, 22)
        Me.PC9.Name = "PC9"
        Me.PC9.Size = New System.Drawing.Size(18, 18)
        Me.PC9.TabIndex = 37
        '
        'PC17
        '
        Me.PC17.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PC17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC17.Location = New System.Drawing.Point(23, 57)
        Me.PC17.Name = "PC17"
        Me.PC17.Size = New System.Drawing.Size(18, 18)
        Me.PC17.TabIndex = 35
        '
        'PC6
        '
        Me.PC6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PC6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC6.Location = New System.Drawing.Point(3, 22)
        Me.PC6.Margin = New System.Windows.Forms.Padding(1)
        Me.PC6.Name = "PC6"
        Me.PC6.Size = New System.Drawing.Size(18, 18)
        Me.PC6.TabIndex = 29
        '
        'PC12
        '
        Me.PC12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PC12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC12.Location = New System.Drawing.Point(23, 40)
        Me.PC12.Name = "PC12"
        Me.PC12.Size = New System.Drawing.Size(18, 18)
        Me.PC12.TabIndex = 42
        '
        'PC20
        '
        Me.PC20.BackColor = System.Drawing.Color.Green
        Me.PC20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC20.Location = New System.Drawing.Point(83, 57)
        Me.PC20.Name = "PC20"
        Me.PC20.Size = New System.Drawing.Size(18, 18)
        Me.PC20.TabIndex = 22
        '
        'PC24
        '
        Me.PC24.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PC24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC24.Location = New System.Drawing.Point(63, 76)
        Me.PC24.Name = "PC24"
        Me.PC24.Size = New System.Drawing.Size(18, 18)
        Me.PC24.TabIndex = 23
        '
        'PC2
        '
        Me.PC2.BackColor = System.Drawing.Color.Gainsboro
        Me.PC2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC2.Location = New System.Drawing.Point(23, 3)
        Me.PC2.Name = "PC2"
        Me.PC2.Size = New System.Drawing.Size(18, 18)
        Me.PC2.TabIndex = 21
        '
        'PC8
        '
        Me.PC8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PC8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC8.Location = New System.Drawing.Point(43, 22)
        Me.PC8.Name = "PC8"
        Me.PC8.Size = New System.Drawing.Size(18, 18)
        Me.PC8.TabIndex = 19
        '
        'PC5
        '
        Me.PC5.BackColor = System.Drawing.Color.Gray
        Me.PC5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC5.Location = New System.Drawing.Point(83, 3)
        Me.PC5.Name = "PC5"
        Me.PC5.Size = New System.Drawing.Size(18, 18)
        Me.PC5.TabIndex = 20
        '
        'PC13
        '
        Me.PC13.BackColor = System.Drawing.Color.Yellow
        Me.PC13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC13.Location = New System.Drawing.Point(43, 40)
        Me.PC13.Name = "PC13"
        Me.PC13.Size = New System.Drawing.Size(18, 18)
        Me.PC13.TabIndex = 41
        '
        'PC23
        '
        Me.PC23.BackColor = System.Drawing.Color.Cyan
        Me.PC23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC23.Location = New System.Drawing.Point(43, 76)
        Me.PC23.Name = "PC23"
        Me.PC23.Size = New System.Drawing.Size(18, 18)
        Me.PC23.TabIndex = 27
        '
        'PC4
        '
        Me.PC4.BackColor = System.Drawing.Color.Silver
        Me.PC4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC4.Location = New System.Drawing.Point(63, 3)
        Me.PC4.Name = "PC4"
        Me.PC4.Size = New System.Drawing.Size(18, 18)
        Me.PC4.TabIndex = 28
        '
        'PC14
        '
        Me.PC14.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PC14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC14.Location = New System.Drawing.Point(63, 40)
        Me.PC14.Name = "PC14"
        Me.PC14.Size = New System.Drawing.Size(18, 18)
        Me.PC14.TabIndex = 40
        '
        'PC19
        '
        Me.PC19.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PC19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC19.Location = New System.Drawing.Point(63, 57)
        Me.PC19.Name = "PC19"
        Me.PC19.Size = New System.Drawing.Size(18, 18)
        Me.PC19.TabIndex = 26
        '
        'PC7
        '
        Me.PC7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PC7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC7.Location = New System.Drawing.Point(23, 22)
        Me.PC7.Name = "PC7"
        Me.PC7.Size = New System.Drawing.Size(18, 18)
        Me.PC7.TabIndex = 24
        '
        'PC15
        '
        Me.PC15.BackColor = System.Drawing.Color.Olive
        Me.PC15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC15.Location = New System.Drawing.Point(83, 40)
        Me.PC15.Name = "PC15"
        Me.PC15.Size = New System.Drawing.Size(18, 18)
        Me.PC15.TabIndex = 43
        '
        'PC22
        '
        Me.PC22.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PC22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PC22.Location = New System.Drawing.Point(23, 76)
        Me.PC22.Name = "PC22"
        Me.PC22.Size = New System.Drawing.Size(18, 18)
        Me.PC22.TabIndex = 25
        '
        'ComboFloorPaint
        '
        Me.ComboFloorPaint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFloorPaint.FormattingEnabled = True
        Me.ComboFloorPaint.Items.AddRange(New Object() {"Color", "Texture"})
        Me.ComboFloorPaint.Location = New System.Drawing.Point(4, 16)
        Me.ComboFloorPaint.Name = "ComboFloorPaint"
        Me.ComboFloorPaint.Size = New System.Drawing.Size(103, 21)
        Me.ComboFloorPaint.TabIndex = 3
        '
        'PicFloorPreview
        '
        Me.PicFloorPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicFloorPreview.Location = New System.Drawing.Point(4, 43)
        Me.PicFloorPreview.Name = "PicFloorPreview"
        Me.PicFloorPreview.Size = New System.Drawing.Size(102, 104)
        Me.PicFloorPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicFloorPreview.TabIndex = 2
        Me.PicFloorPreview.TabStop = False
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.UltraPanel1)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(344, 197)
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ComboRoofTh)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label2)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.PictureBox1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.GroupBox1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.GroupRoofSmartPaint)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.LVRoofTexture)
        Me.UltraPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel1.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel1.Name = "UltraPanel1"
        Me.UltraPanel1.Size = New System.Drawing.Size(344, 197)
        Me.UltraPanel1.TabIndex = 43
        '
        'ComboRoofTh
        '
        Me.ComboRoofTh.FormattingEnabled = True
        Me.ComboRoofTh.Location = New System.Drawing.Point(105, 168)
        Me.ComboRoofTh.Name = "ComboRoofTh"
        Me.ComboRoofTh.Size = New System.Drawing.Size(75, 21)
        Me.ComboRoofTh.TabIndex = 100
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 171)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 99
        Me.Label2.Text = "Thickness"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Sp_rialzo_24x24
        Me.PictureBox1.Location = New System.Drawing.Point(73, 166)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox1.TabIndex = 97
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptRoofReflession3)
        Me.GroupBox1.Controls.Add(Me.OptRoofReflession2)
        Me.GroupBox1.Controls.Add(Me.OptRoofReflession1)
        Me.GroupBox1.Controls.Add(Me.OptRoofReflession0)
        Me.GroupBox1.Location = New System.Drawing.Point(247, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(90, 156)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Reflection"
        '
        'OptRoofReflession3
        '
        Me.OptRoofReflession3.AutoSize = True
        Me.OptRoofReflession3.Location = New System.Drawing.Point(10, 104)
        Me.OptRoofReflession3.Name = "OptRoofReflession3"
        Me.OptRoofReflession3.Size = New System.Drawing.Size(50, 17)
        Me.OptRoofReflession3.TabIndex = 38
        Me.OptRoofReflession3.Text = "Hight"
        Me.OptRoofReflession3.UseVisualStyleBackColor = True
        '
        'OptRoofReflession2
        '
        Me.OptRoofReflession2.AutoSize = True
        Me.OptRoofReflession2.Location = New System.Drawing.Point(10, 81)
        Me.OptRoofReflession2.Name = "OptRoofReflession2"
        Me.OptRoofReflession2.Size = New System.Drawing.Size(62, 17)
        Me.OptRoofReflession2.TabIndex = 37
        Me.OptRoofReflession2.Text = "Medium"
        Me.OptRoofReflession2.UseVisualStyleBackColor = True
        '
        'OptRoofReflession1
        '
        Me.OptRoofReflession1.AutoSize = True
        Me.OptRoofReflession1.Location = New System.Drawing.Point(10, 58)
        Me.OptRoofReflession1.Name = "OptRoofReflession1"
        Me.OptRoofReflession1.Size = New System.Drawing.Size(45, 17)
        Me.OptRoofReflession1.TabIndex = 36
        Me.OptRoofReflession1.Text = "Low"
        Me.OptRoofReflession1.UseVisualStyleBackColor = True
        '
        'OptRoofReflession0
        '
        Me.OptRoofReflession0.AutoSize = True
        Me.OptRoofReflession0.Checked = True
        Me.OptRoofReflession0.Location = New System.Drawing.Point(10, 35)
        Me.OptRoofReflession0.Name = "OptRoofReflession0"
        Me.OptRoofReflession0.Size = New System.Drawing.Size(51, 17)
        Me.OptRoofReflession0.TabIndex = 35
        Me.OptRoofReflession0.TabStop = True
        Me.OptRoofReflession0.Text = "None"
        Me.OptRoofReflession0.UseVisualStyleBackColor = True
        '
        'GroupRoofSmartPaint
        '
        Me.GroupRoofSmartPaint.Controls.Add(Me.PanelRoofColors)
        Me.GroupRoofSmartPaint.Controls.Add(Me.ComboRoofPaint)
        Me.GroupRoofSmartPaint.Controls.Add(Me.PicRoofPreview)
        Me.GroupRoofSmartPaint.Location = New System.Drawing.Point(5, 3)
        Me.GroupRoofSmartPaint.Name = "GroupRoofSmartPaint"
        Me.GroupRoofSmartPaint.Size = New System.Drawing.Size(239, 158)
        Me.GroupRoofSmartPaint.TabIndex = 2
        Me.GroupRoofSmartPaint.TabStop = False
        Me.GroupRoofSmartPaint.Text = "SmartPaint"
        '
        'PanelRoofColors
        '
        Me.PanelRoofColors.Controls.Add(Me.btnRoofOtherColors)
        Me.PanelRoofColors.Controls.Add(Me.PR1)
        Me.PanelRoofColors.Controls.Add(Me.PR16)
        Me.PanelRoofColors.Controls.Add(Me.PR18)
        Me.PanelRoofColors.Controls.Add(Me.PR10)
        Me.PanelRoofColors.Controls.Add(Me.PR3)
        Me.PanelRoofColors.Controls.Add(Me.PR21)
        Me.PanelRoofColors.Controls.Add(Me.PR25)
        Me.PanelRoofColors.Controls.Add(Me.PR11)
        Me.PanelRoofColors.Controls.Add(Me.PR9)
        Me.PanelRoofColors.Controls.Add(Me.PR17)
        Me.PanelRoofColors.Controls.Add(Me.PR6)
        Me.PanelRoofColors.Controls.Add(Me.PR12)
        Me.PanelRoofColors.Controls.Add(Me.PR20)
        Me.PanelRoofColors.Controls.Add(Me.PR24)
        Me.PanelRoofColors.Controls.Add(Me.PR2)
        Me.PanelRoofColors.Controls.Add(Me.PR8)
        Me.PanelRoofColors.Controls.Add(Me.PR5)
        Me.PanelRoofColors.Controls.Add(Me.PR13)
        Me.PanelRoofColors.Controls.Add(Me.PR23)
        Me.PanelRoofColors.Controls.Add(Me.PR4)
        Me.PanelRoofColors.Controls.Add(Me.PR14)
        Me.PanelRoofColors.Controls.Add(Me.PR19)
        Me.PanelRoofColors.Controls.Add(Me.PR7)
        Me.PanelRoofColors.Controls.Add(Me.PR15)
        Me.PanelRoofColors.Controls.Add(Me.PR22)
        Me.PanelRoofColors.Location = New System.Drawing.Point(111, 20)
        Me.PanelRoofColors.Name = "PanelRoofColors"
        Me.PanelRoofColors.Size = New System.Drawing.Size(105, 128)
        Me.PanelRoofColors.TabIndex = 30
        '
        'btnRoofOtherColors
        '
        Me.btnRoofOtherColors.Location = New System.Drawing.Point(20, 98)
        Me.btnRoofOtherColors.Name = "btnRoofOtherColors"
        Me.btnRoofOtherColors.Size = New System.Drawing.Size(79, 21)
        Me.btnRoofOtherColors.TabIndex = 44
        Me.btnRoofOtherColors.Text = "More Colors.."
        Me.btnRoofOtherColors.UseVisualStyleBackColor = True
        '
        'PR1
        '
        Me.PR1.BackColor = System.Drawing.Color.White
        Me.PR1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR1.Location = New System.Drawing.Point(3, 3)
        Me.PR1.Margin = New System.Windows.Forms.Padding(1)
        Me.PR1.Name = "PR1"
        Me.PR1.Size = New System.Drawing.Size(18, 18)
        Me.PR1.TabIndex = 36
        '
        'PR16
        '
        Me.PR16.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PR16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR16.Location = New System.Drawing.Point(3, 57)
        Me.PR16.Margin = New System.Windows.Forms.Padding(1)
        Me.PR16.Name = "PR16"
        Me.PR16.Size = New System.Drawing.Size(18, 18)
        Me.PR16.TabIndex = 30
        '
        'PR18
        '
        Me.PR18.BackColor = System.Drawing.Color.Lime
        Me.PR18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR18.Location = New System.Drawing.Point(43, 57)
        Me.PR18.Name = "PR18"
        Me.PR18.Size = New System.Drawing.Size(18, 18)
        Me.PR18.TabIndex = 33
        '
        'PR10
        '
        Me.PR10.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PR10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR10.Location = New System.Drawing.Point(83, 22)
        Me.PR10.Name = "PR10"
        Me.PR10.Size = New System.Drawing.Size(18, 18)
        Me.PR10.TabIndex = 34
        '
        'PR3
        '
        Me.PR3.BackColor = System.Drawing.Color.LightGray
        Me.PR3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR3.Location = New System.Drawing.Point(43, 3)
        Me.PR3.Name = "PR3"
        Me.PR3.Size = New System.Drawing.Size(18, 18)
        Me.PR3.TabIndex = 32
        '
        'PR21
        '
        Me.PR21.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PR21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR21.Location = New System.Drawing.Point(3, 76)
        Me.PR21.Margin = New System.Windows.Forms.Padding(1)
        Me.PR21.Name = "PR21"
        Me.PR21.Size = New System.Drawing.Size(18, 18)
        Me.PR21.TabIndex = 31
        '
        'PR25
        '
        Me.PR25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PR25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR25.Location = New System.Drawing.Point(83, 76)
        Me.PR25.Name = "PR25"
        Me.PR25.Size = New System.Drawing.Size(18, 18)
        Me.PR25.TabIndex = 38
        '
        'PR11
        '
        Me.PR11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PR11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR11.Location = New System.Drawing.Point(3, 40)
        Me.PR11.Margin = New System.Windows.Forms.Padding(1)
        Me.PR11.Name = "PR11"
        Me.PR11.Size = New System.Drawing.Size(18, 18)
        Me.PR11.TabIndex = 39
        '
        'PR9
        '
        Me.PR9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PR9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR9.Location = New System.Drawing.Point(63, 22)
        Me.PR9.Name = "PR9"
        Me.PR9.Size = New System.Drawing.Size(18, 18)
        Me.PR9.TabIndex = 37
        '
        'PR17
        '
        Me.PR17.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PR17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR17.Location = New System.Drawing.Point(23, 57)
        Me.PR17.Name = "PR17"
        Me.PR17.Size = New System.Drawing.Size(18, 18)
        Me.PR17.TabIndex = 35
        '
        'PR6
        '
        Me.PR6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PR6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR6.Location = New System.Drawing.Point(3, 22)
        Me.PR6.Margin = New System.Windows.Forms.Padding(1)
        Me.PR6.Name = "PR6"
        Me.PR6.Size = New System.Drawing.Size(18, 18)
        Me.PR6.TabIndex = 29
        '
        'PR12
        '
        Me.PR12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PR12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR12.Location = New System.Drawing.Point(23, 40)
        Me.PR12.Name = "PR12"
        Me.PR12.Size = New System.Drawing.Size(18, 18)
        Me.PR12.TabIndex = 42
        '
        'PR20
        '
        Me.PR20.BackColor = System.Drawing.Color.Green
        Me.PR20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR20.Location = New System.Drawing.Point(83, 57)
        Me.PR20.Name = "PR20"
        Me.PR20.Size = New System.Drawing.Size(18, 18)
        Me.PR20.TabIndex = 22
        '
        'PR24
        '
        Me.PR24.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PR24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR24.Location = New System.Drawing.Point(63, 76)
        Me.PR24.Name = "PR24"
        Me.PR24.Size = New System.Drawing.Size(18, 18)
        Me.PR24.TabIndex = 23
        '
        'PR2
        '
        Me.PR2.BackColor = System.Drawing.Color.Gainsboro
        Me.PR2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR2.Location = New System.Drawing.Point(23, 3)
        Me.PR2.Name = "PR2"
        Me.PR2.Size = New System.Drawing.Size(18, 18)
        Me.PR2.TabIndex = 21
        '
        'PR8
        '
        Me.PR8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR8.Location = New System.Drawing.Point(43, 22)
        Me.PR8.Name = "PR8"
        Me.PR8.Size = New System.Drawing.Size(18, 18)
        Me.PR8.TabIndex = 19
        '
        'PR5
        '
        Me.PR5.BackColor = System.Drawing.Color.Gray
        Me.PR5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR5.Location = New System.Drawing.Point(83, 3)
        Me.PR5.Name = "PR5"
        Me.PR5.Size = New System.Drawing.Size(18, 18)
        Me.PR5.TabIndex = 20
        '
        'PR13
        '
        Me.PR13.BackColor = System.Drawing.Color.Yellow
        Me.PR13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR13.Location = New System.Drawing.Point(43, 40)
        Me.PR13.Name = "PR13"
        Me.PR13.Size = New System.Drawing.Size(18, 18)
        Me.PR13.TabIndex = 41
        '
        'PR23
        '
        Me.PR23.BackColor = System.Drawing.Color.Cyan
        Me.PR23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR23.Location = New System.Drawing.Point(43, 76)
        Me.PR23.Name = "PR23"
        Me.PR23.Size = New System.Drawing.Size(18, 18)
        Me.PR23.TabIndex = 27
        '
        'PR4
        '
        Me.PR4.BackColor = System.Drawing.Color.Silver
        Me.PR4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR4.Location = New System.Drawing.Point(63, 3)
        Me.PR4.Name = "PR4"
        Me.PR4.Size = New System.Drawing.Size(18, 18)
        Me.PR4.TabIndex = 28
        '
        'PR14
        '
        Me.PR14.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PR14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR14.Location = New System.Drawing.Point(63, 40)
        Me.PR14.Name = "PR14"
        Me.PR14.Size = New System.Drawing.Size(18, 18)
        Me.PR14.TabIndex = 40
        '
        'PR19
        '
        Me.PR19.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PR19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR19.Location = New System.Drawing.Point(63, 57)
        Me.PR19.Name = "PR19"
        Me.PR19.Size = New System.Drawing.Size(18, 18)
        Me.PR19.TabIndex = 26
        '
        'PR7
        '
        Me.PR7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PR7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR7.Location = New System.Drawing.Point(23, 22)
        Me.PR7.Name = "PR7"
        Me.PR7.Size = New System.Drawing.Size(18, 18)
        Me.PR7.TabIndex = 24
        '
        'PR15
        '
        Me.PR15.BackColor = System.Drawing.Color.Olive
        Me.PR15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR15.Location = New System.Drawing.Point(83, 40)
        Me.PR15.Name = "PR15"
        Me.PR15.Size = New System.Drawing.Size(18, 18)
        Me.PR15.TabIndex = 43
        '
        'PR22
        '
        Me.PR22.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PR22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PR22.Location = New System.Drawing.Point(23, 76)
        Me.PR22.Name = "PR22"
        Me.PR22.Size = New System.Drawing.Size(18, 18)
        Me.PR22.TabIndex = 25
        '
        'ComboRoofPaint
        '
        Me.ComboRoofPaint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRoofPaint.FormattingEnabled = True
        Me.ComboRoofPaint.Items.AddRange(New Object() {"Color", "Texture"})
        Me.ComboRoofPaint.Location = New System.Drawing.Point(4, 16)
        Me.ComboRoofPaint.Name = "ComboRoofPaint"
        Me.ComboRoofPaint.Size = New System.Drawing.Size(103, 21)
        Me.ComboRoofPaint.TabIndex = 3
        '
        'PicRoofPreview
        '
        Me.PicRoofPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicRoofPreview.Location = New System.Drawing.Point(4, 43)
        Me.PicRoofPreview.Name = "PicRoofPreview"
        Me.PicRoofPreview.Size = New System.Drawing.Size(102, 104)
        Me.PicRoofPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicRoofPreview.TabIndex = 2
        Me.PicRoofPreview.TabStop = False
        '
        'LVRoofTexture
        '
        Me.LVRoofTexture.AutoArrange = False
        Me.LVRoofTexture.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVRoofTexture.HideSelection = False
        Me.LVRoofTexture.LabelWrap = False
        Me.LVRoofTexture.LargeImageList = Me.ImageListWallTextures
        Me.LVRoofTexture.Location = New System.Drawing.Point(199, 145)
        Me.LVRoofTexture.MultiSelect = False
        Me.LVRoofTexture.Name = "LVRoofTexture"
        Me.LVRoofTexture.ShowGroups = False
        Me.LVRoofTexture.Size = New System.Drawing.Size(116, 136)
        Me.LVRoofTexture.TabIndex = 40
        Me.LVRoofTexture.UseCompatibleStateImageBehavior = False
        Me.LVRoofTexture.Visible = False
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Location = New System.Drawing.Point(0, 20)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(348, 223)
        Me.UltraTabControl1.TabIndex = 0
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "General"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Floor"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Roof"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(344, 197)
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Image = CType(resources.GetObject("btnApply.Image"), System.Drawing.Image)
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(232, 3)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(33, 37)
        Me.btnApply.TabIndex = 93
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(271, 3)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 36)
        Me.btnOk.TabIndex = 92
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(309, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(34, 37)
        Me.btnCancel.TabIndex = 91
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(345, 242)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSettings"
        Me.Text = "Oikema Settings"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraPanel3.ClientArea.ResumeLayout(False)
        Me.UltraPanel3.ClientArea.PerformLayout()
        Me.UltraPanel3.ResumeLayout(False)
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickerBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraPanel2.ClientArea.ResumeLayout(False)
        Me.UltraPanel2.ClientArea.PerformLayout()
        Me.UltraPanel2.ResumeLayout(False)
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWallReflection.ResumeLayout(False)
        Me.GroupWallReflection.PerformLayout()
        Me.GroupFloorSmartPaint.ResumeLayout(False)
        Me.PanelFloorColors.ResumeLayout(False)
        CType(Me.PicFloorPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.PerformLayout()
        Me.UltraPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupRoofSmartPaint.ResumeLayout(False)
        Me.PanelRoofColors.ResumeLayout(False)
        CType(Me.PicRoofPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
