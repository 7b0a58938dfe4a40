<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgWall
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgWall))
        Dim UltraTabControl1_Tab0 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTabControl1_Tab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.ComboWallH = New System.Windows.Forms.ComboBox()
        Me.ComboWallTh = New System.Windows.Forms.ComboBox()
        Me.ToggleApplyToAll = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblAngle = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.txtPrevWallKey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNextWallKey = New System.Windows.Forms.TextBox()
        Me.txtWallKey = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraPanel2 = New Infragistics.Win.Misc.UltraPanel()
        Me.GroupWallReflection = New System.Windows.Forms.GroupBox()
        Me.OptWallReflession3 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession2 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession1 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession0 = New System.Windows.Forms.RadioButton()
        Me.GroupWallSmartPaint = New System.Windows.Forms.GroupBox()
        Me.PanelWallColors = New System.Windows.Forms.Panel()
        Me.btnWallOtherColors = New System.Windows.Forms.Button()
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
        Me.ComboWallPaint = New System.Windows.Forms.ComboBox()
        Me.PicWallPreview = New System.Windows.Forms.PictureBox()
        Me.LVWallTexture = New System.Windows.Forms.ListView()
        Me.ImageListWallTextures = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraPanel2.ClientArea.SuspendLayout()
        Me.UltraPanel2.SuspendLayout()
        Me.GroupWallReflection.SuspendLayout()
        Me.GroupWallSmartPaint.SuspendLayout()
        Me.PanelWallColors.SuspendLayout()
        CType(Me.PicWallPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraPanel1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(351, 165)
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ComboWallH)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ComboWallTh)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.ToggleApplyToAll)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label5)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.PictureBox2)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.PictureBox1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.lblAngle)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.PictureBox4)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtLength)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtPrevWallKey)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.Label2)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtNextWallKey)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.txtWallKey)
        Me.UltraPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel1.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel1.Name = "UltraPanel1"
        Me.UltraPanel1.Size = New System.Drawing.Size(351, 165)
        Me.UltraPanel1.TabIndex = 0
        '
        'ComboWallH
        '
        Me.ComboWallH.FormattingEnabled = True
        Me.ComboWallH.Location = New System.Drawing.Point(52, 79)
        Me.ComboWallH.Name = "ComboWallH"
        Me.ComboWallH.Size = New System.Drawing.Size(75, 21)
        Me.ComboWallH.TabIndex = 65
        '
        'ComboWallTh
        '
        Me.ComboWallTh.FormattingEnabled = True
        Me.ComboWallTh.Location = New System.Drawing.Point(53, 27)
        Me.ComboWallTh.Name = "ComboWallTh"
        Me.ComboWallTh.Size = New System.Drawing.Size(75, 21)
        Me.ComboWallTh.TabIndex = 64
        '
        'ToggleApplyToAll
        '
        Me.ToggleApplyToAll.AutoSize = True
        Me.ToggleApplyToAll.Location = New System.Drawing.Point(149, 28)
        Me.ToggleApplyToAll.Name = "ToggleApplyToAll"
        Me.ToggleApplyToAll.Size = New System.Drawing.Size(162, 17)
        Me.ToggleApplyToAll.TabIndex = 63
        Me.ToggleApplyToAll.Text = "Apply to All Connected Walls"
        Me.ToggleApplyToAll.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(1, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Length"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.H_muro_24x24
        Me.PictureBox2.Location = New System.Drawing.Point(21, 123)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox2.TabIndex = 60
        Me.PictureBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Height"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.H_muro_24x24
        Me.PictureBox1.Location = New System.Drawing.Point(21, 74)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox1.TabIndex = 57
        Me.PictureBox1.TabStop = False
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(1, 9)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(56, 13)
        Me.lblAngle.TabIndex = 55
        Me.lblAngle.Text = "Thickness"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.Sp_muro_24x24
        Me.PictureBox4.Location = New System.Drawing.Point(21, 23)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox4.TabIndex = 54
        Me.PictureBox4.TabStop = False
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(58, 127)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.ReadOnly = True
        Me.txtLength.Size = New System.Drawing.Size(52, 20)
        Me.txtLength.TabIndex = 62
        '
        'txtPrevWallKey
        '
        Me.txtPrevWallKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPrevWallKey.Location = New System.Drawing.Point(117, 101)
        Me.txtPrevWallKey.Name = "txtPrevWallKey"
        Me.txtPrevWallKey.ReadOnly = True
        Me.txtPrevWallKey.Size = New System.Drawing.Size(229, 20)
        Me.txtPrevWallKey.TabIndex = 52
        Me.txtPrevWallKey.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(116, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Wall ID"
        Me.Label2.Visible = False
        '
        'txtNextWallKey
        '
        Me.txtNextWallKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNextWallKey.Location = New System.Drawing.Point(117, 127)
        Me.txtNextWallKey.Name = "txtNextWallKey"
        Me.txtNextWallKey.ReadOnly = True
        Me.txtNextWallKey.Size = New System.Drawing.Size(229, 20)
        Me.txtNextWallKey.TabIndex = 50
        Me.txtNextWallKey.Visible = False
        '
        'txtWallKey
        '
        Me.txtWallKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWallKey.Location = New System.Drawing.Point(117, 77)
        Me.txtWallKey.Name = "txtWallKey"
        Me.txtWallKey.ReadOnly = True
        Me.txtWallKey.Size = New System.Drawing.Size(229, 20)
        Me.txtWallKey.TabIndex = 49
        Me.txtWallKey.Visible = False
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraPanel2)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(351, 165)
        '
        'UltraPanel2
        '
        '
        'UltraPanel2.ClientArea
        '
        Me.UltraPanel2.ClientArea.Controls.Add(Me.GroupWallReflection)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.GroupWallSmartPaint)
        Me.UltraPanel2.ClientArea.Controls.Add(Me.LVWallTexture)
        Me.UltraPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel2.Location = New System.Drawing.Point(0, 0)
        Me.UltraPanel2.Name = "UltraPanel2"
        Me.UltraPanel2.Size = New System.Drawing.Size(351, 165)
        Me.UltraPanel2.TabIndex = 42
        '
        'GroupWallReflection
        '
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession3)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession2)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession1)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession0)
        Me.GroupWallReflection.Location = New System.Drawing.Point(247, 6)
        Me.GroupWallReflection.Name = "GroupWallReflection"
        Me.GroupWallReflection.Size = New System.Drawing.Size(90, 156)
        Me.GroupWallReflection.TabIndex = 31
        Me.GroupWallReflection.TabStop = False
        Me.GroupWallReflection.Text = "Reflection"
        '
        'OptWallReflession3
        '
        Me.OptWallReflession3.AutoSize = True
        Me.OptWallReflession3.Location = New System.Drawing.Point(10, 104)
        Me.OptWallReflession3.Name = "OptWallReflession3"
        Me.OptWallReflession3.Size = New System.Drawing.Size(50, 17)
        Me.OptWallReflession3.TabIndex = 38
        Me.OptWallReflession3.Text = "Hight"
        Me.OptWallReflession3.UseVisualStyleBackColor = True
        '
        'OptWallReflession2
        '
        Me.OptWallReflession2.AutoSize = True
        Me.OptWallReflession2.Location = New System.Drawing.Point(10, 81)
        Me.OptWallReflession2.Name = "OptWallReflession2"
        Me.OptWallReflession2.Size = New System.Drawing.Size(62, 17)
        Me.OptWallReflession2.TabIndex = 37
        Me.OptWallReflession2.Text = "Medium"
        Me.OptWallReflession2.UseVisualStyleBackColor = True
        '
        'OptWallReflession1
        '
        Me.OptWallReflession1.AutoSize = True
        Me.OptWallReflession1.Location = New System.Drawing.Point(10, 58)
        Me.OptWallReflession1.Name = "OptWallReflession1"
        Me.OptWallReflession1.Size = New System.Drawing.Size(45, 17)
        Me.OptWallReflession1.TabIndex = 36
        Me.OptWallReflession1.Text = "Low"
        Me.OptWallReflession1.UseVisualStyleBackColor = True
        '
        'OptWallReflession0
        '
        Me.OptWallReflession0.AutoSize = True
        Me.OptWallReflession0.Checked = True
        Me.OptWallReflession0.Location = New System.Drawing.Point(10, 35)
        Me.OptWallReflession0.Name = "OptWallReflession0"
        Me.OptWallReflession0.Size = New System.Drawing.Size(51, 17)
        Me.OptWallReflession0.TabIndex = 35
        Me.OptWallReflession0.TabStop = True
        Me.OptWallReflession0.Text = "None"
        Me.OptWallReflession0.UseVisualStyleBackColor = True
        '
        'GroupWallSmartPaint
        '
        Me.GroupWallSmartPaint.Controls.Add(Me.PanelWallColors)
        Me.GroupWallSmartPaint.Controls.Add(Me.ComboWallPaint)
        Me.GroupWallSmartPaint.Controls.Add(Me.PicWallPreview)
        Me.GroupWallSmartPaint.Location = New System.Drawing.Point(5, 6)
        Me.GroupWallSmartPaint.Name = "GroupWallSmartPaint"
        Me.GroupWallSmartPaint.Size = New System.Drawing.Size(239, 158)
        Me.GroupWallSmartPaint.TabIndex = 2
        Me.GroupWallSmartPaint.TabStop = False
        Me.GroupWallSmartPaint.Text = "SmartPaint"
        '
        'PanelWallColors
        '
        Me.PanelWallColors.Controls.Add(Me.btnWallOtherColors)
        Me.PanelWallColors.Controls.Add(Me.PC1)
        Me.PanelWallColors.Controls.Add(Me.PC16)
        Me.PanelWallColors.Controls.Add(Me.PC18)
        Me.PanelWallColors.Controls.Add(Me.PC10)
        Me.PanelWallColors.Controls.Add(Me.PC3)
        Me.PanelWallColors.Controls.Add(Me.PC21)
        Me.PanelWallColors.Controls.Add(Me.PC25)
        Me.PanelWallColors.Controls.Add(Me.PC11)
        Me.PanelWallColors.Controls.Add(Me.PC9)
        Me.PanelWallColors.Controls.Add(Me.PC17)
        Me.PanelWallColors.Controls.Add(Me.PC6)
        Me.PanelWallColors.Controls.Add(Me.PC12)
        Me.PanelWallColors.Controls.Add(Me.PC20)
        Me.PanelWallColors.Controls.Add(Me.PC24)
        Me.PanelWallColors.Controls.Add(Me.PC2)
        Me.PanelWallColors.Controls.Add(Me.PC8)
        Me.PanelWallColors.Controls.Add(Me.PC5)
        Me.PanelWallColors.Controls.Add(Me.PC13)
        Me.PanelWallColors.Controls.Add(Me.PC23)
        Me.PanelWallColors.Controls.Add(Me.PC4)
        Me.PanelWallColors.Controls.Add(Me.PC14)
        Me.PanelWallColors.Controls.Add(Me.PC19)
        Me.PanelWallColors.Controls.Add(Me.PC7)
        Me.PanelWallColors.Controls.Add(Me.PC15)
        Me.PanelWallColors.Controls.Add(Me.PC22)
        Me.PanelWallColors.Location = New System.Drawing.Point(111, 20)
        Me.PanelWallColors.Name = "PanelWallColors"
        Me.PanelWallColors.Size = New System.Drawing.Size(105, 128)
        Me.PanelWallColors.TabIndex = 30
        '
        'btnWallOtherColors
        '
        Me.btnWallOtherColors.Location = New System.Drawing.Point(20, 98)
        Me.btnWallOtherColors.Name = "btnWallOtherColors"
        Me.btnWallOtherColors.Size = New System.Drawing.Size(79, 21)
        Me.btnWallOtherColors.TabIndex = 44
        Me.btnWallOtherColors.Text = "More Colors.."
        Me.btnWallOtherColors.UseVisualStyleBackColor = True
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
        'ComboWallPaint
        '
        Me.ComboWallPaint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboWallPaint.FormattingEnabled = True
        Me.ComboWallPaint.Items.AddRange(New Object() {"Color", "Texture"})
        Me.ComboWallPaint.Location = New System.Drawing.Point(4, 16)
        Me.ComboWallPaint.Name = "ComboWallPaint"
        Me.ComboWallPaint.Size = New System.Drawing.Size(103, 21)
        Me.ComboWallPaint.TabIndex = 3
        '
        'PicWallPreview
        '
        Me.PicWallPreview.Location = New System.Drawing.Point(4, 43)
        Me.PicWallPreview.Name = "PicWallPreview"
        Me.PicWallPreview.Size = New System.Drawing.Size(102, 104)
        Me.PicWallPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicWallPreview.TabIndex = 2
        Me.PicWallPreview.TabStop = False
        '
        'LVWallTexture
        '
        Me.LVWallTexture.AutoArrange = False
        Me.LVWallTexture.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWallTexture.HideSelection = False
        Me.LVWallTexture.LabelWrap = False
        Me.LVWallTexture.LargeImageList = Me.ImageListWallTextures
        Me.LVWallTexture.Location = New System.Drawing.Point(199, 145)
        Me.LVWallTexture.MultiSelect = False
        Me.LVWallTexture.Name = "LVWallTexture"
        Me.LVWallTexture.ShowGroups = False
        Me.LVWallTexture.Size = New System.Drawing.Size(116, 136)
        Me.LVWallTexture.TabIndex = 40
        Me.LVWallTexture.UseCompatibleStateImageBehavior = False
        Me.LVWallTexture.Visible = False
        '
        'ImageListWallTextures
        '
        Me.ImageListWallTextures.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWallTextures.ImageSize = New System.Drawing.Size(50, 50)
        Me.ImageListWallTextures.TransparentColor = System.Drawing.Color.Transparent
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Location = New System.Drawing.Point(1, 18)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(355, 191)
        Me.UltraTabControl1.TabIndex = 41
        UltraTabControl1_Tab0.TabPage = Me.UltraTabPageControl1
        UltraTabControl1_Tab0.Text = "General"
        UltraTabControl1_Tab1.TabPage = Me.UltraTabPageControl2
        UltraTabControl1_Tab1.Text = "Appareance"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTabControl1_Tab0, UltraTabControl1_Tab1})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(351, 165)
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(278, 2)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 36)
        Me.btnOk.TabIndex = 61
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(316, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(34, 37)
        Me.btnCancel.TabIndex = 60
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Image = CType(resources.GetObject("btnApply.Image"), System.Drawing.Image)
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(239, 2)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(33, 37)
        Me.btnApply.TabIndex = 90
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'dlgWall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(357, 207)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgWall"
        Me.Text = "Oikema Wall"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ClientArea.PerformLayout()
        Me.UltraPanel1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraPanel2.ClientArea.ResumeLayout(False)
        Me.UltraPanel2.ResumeLayout(False)
        Me.GroupWallReflection.ResumeLayout(False)
        Me.GroupWallReflection.PerformLayout()
        Me.GroupWallSmartPaint.ResumeLayout(False)
        Me.PanelWallColors.ResumeLayout(False)
        CType(Me.PicWallPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupWallSmartPaint As System.Windows.Forms.GroupBox
    Friend WithEvents PanelWallColors As System.Windows.Forms.Panel
    Friend WithEvents btnWallOtherColors As System.Windows.Forms.Button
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
    Friend WithEvents ComboWallPaint As System.Windows.Forms.ComboBox
    Friend WithEvents PicWallPreview As System.Windows.Forms.PictureBox
    Friend WithEvents GroupWallReflection As System.Windows.Forms.GroupBox
    Friend WithEvents OptWallReflession3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession1 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWallReflession0 As System.Windows.Forms.RadioButton
    Friend WithEvents LVWallTexture As System.Windows.Forms.ListView
    Friend WithEvents txtNextWallKey As System.Windows.Forms.TextBox
    Friend WithEvents txtWallKey As System.Windows.Forms.TextBox
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraPanel2 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPrevWallKey As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents ImageListWallTextures As System.Windows.Forms.ImageList
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents ToggleApplyToAll As System.Windows.Forms.CheckBox
    Friend WithEvents ComboWallH As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWallTh As System.Windows.Forms.ComboBox
End Class
