Partial Class dlgSketch
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSketch))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ToolMain = New System.Windows.Forms.ToolStrip()
        Me.tsBtnNewFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnFileOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSaveFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnOpenCADFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnHideCADFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnShowCADFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnCADLevels = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.tsZoomWin = New System.Windows.Forms.ToolStripButton()
        Me.tsZoomFit = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnZoomDown = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnZoomUp = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnOpenImageRefFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnHideImageRefFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnShowImageRefFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsTogglePrjSnap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnSettings = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSetUnit1 = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSetUnit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnCrea3D = New System.Windows.Forms.ToolStripButton()
        Me.PanelWall = New System.Windows.Forms.Panel()
        Me.LVWallTexture = New System.Windows.Forms.ListView()
        Me.ImageListWallTextures = New System.Windows.Forms.ImageList(Me.components)
        Me.btnExpandWall = New Infragistics.Win.Misc.UltraButton()
        Me.GroupWallReflection = New System.Windows.Forms.GroupBox()
        Me.OptWallReflession3 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession2 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession1 = New System.Windows.Forms.RadioButton()
        Me.OptWallReflession0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OptWallInt = New System.Windows.Forms.RadioButton()
        Me.OptWallExt = New System.Windows.Forms.RadioButton()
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboWallH = New System.Windows.Forms.ComboBox()
        Me.ComboWallTh = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblAngle = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.btnWall = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.btnDoor = New System.Windows.Forms.Button()
        Me.btnLigth = New System.Windows.Forms.Button()
        Me.btnCamera = New System.Windows.Forms.Button()
        Me.PanelCamera = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboCameraHeight = New System.Windows.Forms.ComboBox()
        Me.ComboCameraAngle = New System.Windows.Forms.ComboBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.lblHeigth = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelWinDoor = New System.Windows.Forms.Panel()
        Me.btnExpandDoor = New Infragistics.Win.Misc.UltraButton()
        Me.PicPreviewWinDoor = New System.Windows.Forms.PictureBox()
        Me.LVWinDoor3 = New System.Windows.Forms.ListView()
        Me.ImageListWinDoor3 = New System.Windows.Forms.ImageList(Me.components)
        Me.LVWinDoor2 = New System.Windows.Forms.ListView()
        Me.ImageListWinDoor2 = New System.Windows.Forms.ImageList(Me.components)
        Me.LVWinDoor1 = New System.Windows.Forms.ListView()
        Me.ImageListWinDoor1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.OptWinDoor5 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor4 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor2 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor3 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.ComboWinDoorDist = New System.Windows.Forms.ComboBox()
        Me.ComboWinDoorW = New System.Windows.Forms.ComboBox()
        Me.ComboWinDoorH = New System.Windows.Forms.ComboBox()
        Me.PicWinW = New System.Windows.Forms.PictureBox()
        Me.PicWinH = New System.Windows.Forms.PictureBox()
        Me.lblWinD = New System.Windows.Forms.Label()
        Me.PicWinD = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PicDoorW = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PicDoorH = New System.Windows.Forms.PictureBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.PanelPoly = New System.Windows.Forms.Panel()
        Me.LVPolyTexture = New System.Windows.Forms.ListView()
        Me.btnExpandPoly = New Infragistics.Win.Misc.UltraButton()
        Me.GroupPolyReflection = New System.Windows.Forms.GroupBox()
        Me.OptPolyReflession3 = New System.Windows.Forms.RadioButton()
        Me.OptPolyReflession2 = New System.Windows.Forms.RadioButton()
        Me.OptPolyReflession1 = New System.Windows.Forms.RadioButton()
        Me.OptPolyReflession0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.OptPoly3 = New System.Windows.Forms.RadioButton()
        Me.OptPoly2 = New System.Windows.Forms.RadioButton()
        Me.OptPoly1 = New System.Windows.Forms.RadioButton()
        Me.GroupPolySmartPaint = New System.Windows.Forms.GroupBox()
        Me.PanelPolyColors = New System.Windows.Forms.Panel()
        Me.btnPolyOtherColors = New System.Windows.Forms.Button()
        Me.PP1 = New System.Windows.Forms.Panel()
        Me.PP16 = New System.Windows.Forms.Panel()
        Me.PP18 = New System.Windows.Forms.Panel()
        Me.PP10 = New System.Windows.Forms.Panel()
        Me.PP3 = New System.Windows.Forms.Panel()
        Me.PP21 = New System.Windows.Forms.Panel()
        Me.PP25 = New System.Windows.Forms.Panel()
        Me.PP11 = New System.Windows.Forms.Panel()
        Me.PP9 = New System.Windows.Forms.Panel()
        Me.PP17 = New System.Windows.Forms.Panel()
        Me.PP6 = New System.Windows.Forms.Panel()
        Me.PP12 = New System.Windows.Forms.Panel()
        Me.PP20 = New System.Windows.Forms.Panel()
        Me.PP24 = New System.Windows.Forms.Panel()
        Me.PP2 = New System.Windows.Forms.Panel()
        Me.PP8 = New System.Windows.Forms.Panel()
        Me.PP5 = New System.Windows.Forms.Panel()
        Me.PP13 = New System.Windows.Forms.Panel()
        Me.PP23 = New System.Windows.Forms.Panel()
        Me.PP4 = New System.Windows.Forms.Panel()
        Me.PP14 = New System.Windows.Forms.Panel()
        Me.PP19 = New System.Windows.Forms.Panel()
        Me.PP7 = New System.Windows.Forms.Panel()
        Me.PP15 = New System.Windows.Forms.Panel()
        Me.PP22 = New System.Windows.Forms.Panel()
        Me.ComboPolyPaint = New System.Windows.Forms.ComboBox()
        Me.PicPolyPreview = New System.Windows.Forms.PictureBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.ComboPolyH = New System.Windows.Forms.ComboBox()
        Me.ComboPolyTh = New System.Windows.Forms.ComboBox()
        Me.PicPolyPosZ = New System.Windows.Forms.PictureBox()
        Me.lblPolyTh = New System.Windows.Forms.Label()
        Me.lblPolyPosZ = New System.Windows.Forms.Label()
        Me.PicPolyTh = New System.Windows.Forms.PictureBox()
        Me.btnPoly = New System.Windows.Forms.Button()
        Me.ToggleProJSnap = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PanelLigth = New System.Windows.Forms.Panel()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.ComboLigthConf = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.UDLampPower = New System.Windows.Forms.NumericUpDown()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OptLamp4 = New System.Windows.Forms.RadioButton()
        Me.OptLamp3 = New System.Windows.Forms.RadioButton()
        Me.OptLamp2 = New System.Windows.Forms.RadioButton()
        Me.OptLamp1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ComboLigthDist = New System.Windows.Forms.ComboBox()
        Me.picDist2 = New System.Windows.Forms.PictureBox()
        Me.picDist1 = New System.Windows.Forms.PictureBox()
        Me.lblDistLigth = New System.Windows.Forms.Label()
        Me.OptDir2 = New System.Windows.Forms.RadioButton()
        Me.OptDir1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.OptLight3 = New System.Windows.Forms.RadioButton()
        Me.OptLight2 = New System.Windows.Forms.RadioButton()
        Me.OptLight1 = New System.Windows.Forms.RadioButton()
        Me.PanelSplash = New System.Windows.Forms.Panel()
        Me.SketcherCtrl = New SketcherCtrl()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsLblActiveCmd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblPrompt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsLbl2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblActiveUnit = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblSnapInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsLblPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsLblActiveCoord = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnMeasure = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolMain.SuspendLayout()
        Me.PanelWall.SuspendLayout()
        Me.GroupWallReflection.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupWallSmartPaint.SuspendLayout()
        Me.PanelWallColors.SuspendLayout()
        CType(Me.PicWallPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCamera.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWinDoor.SuspendLayout()
        CType(Me.PicPreviewWinDoor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PicWinW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDoorW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDoorH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPoly.SuspendLayout()
        Me.GroupPolyReflection.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupPolySmartPaint.SuspendLayout()
        Me.PanelPolyColors.SuspendLayout()
        CType(Me.PicPolyPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.PicPolyPosZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPolyTh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLigth.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.UDLampPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        CType(Me.picDist2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDist1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.PanelSplash.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'ToolMain
        '
        Me.ToolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolMain.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnNewFile, Me.tsBtnFileOpen, Me.tsBtnSaveFile, Me.tsBtnSaveAs, Me.ToolStripSeparator1, Me.tsBtnOpenCADFile, Me.tsBtnHideCADFile, Me.tsBtnShowCADFile, Me.tsBtnCADLevels, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.tsZoomWin, Me.tsZoomFit, Me.tsBtnZoomDown, Me.tsBtnZoomUp, Me.tsBtnOpenImageRefFile, Me.tsBtnHideImageRefFile, Me.tsBtnShowImageRefFile, Me.ToolStripSeparator5, Me.tsTogglePrjSnap, Me.ToolStripSeparator4, Me.tsBtnSettings, Me.tsBtnSetUnit1, Me.tsBtnSetUnit, Me.ToolStripSeparator3, Me.tsBtnCrea3D})
        Me.ToolMain.Location = New System.Drawing.Point(0, 0)
        Me.ToolMain.Name = "ToolMain"
        Me.ToolMain.Size = New System.Drawing.Size(1280, 39)
        Me.ToolMain.TabIndex = 27
        '
        'tsBtnNewFile
        '
        Me.tsBtnNewFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnNewFile.Image = My.Resources.Resources._002
        Me.tsBtnNewFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnNewFile.Name = "tsBtnNewFile"
        Me.tsBtnNewFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnNewFile.ToolTipText = "New File"
        '
        'tsBtnFileOpen
        '
        Me.tsBtnFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnFileOpen.Image = My.Resources.Resources._003
        Me.tsBtnFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnFileOpen.Name = "tsBtnFileOpen"
        Me.tsBtnFileOpen.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnFileOpen.ToolTipText = "Open Existing File"
        '
        'tsBtnSaveFile
        '
        Me.tsBtnSaveFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSaveFile.Image = My.Resources.Resources._004
        Me.tsBtnSaveFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSaveFile.Name = "tsBtnSaveFile"
        Me.tsBtnSaveFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnSaveFile.ToolTipText = "Save File"
        '
        'tsBtnSaveAs
        '
        Me.tsBtnSaveAs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSaveAs.Image = My.Resources.Resources._005
        Me.tsBtnSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSaveAs.Name = "tsBtnSaveAs"
        Me.tsBtnSaveAs.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnSaveAs.ToolTipText = "Save in a New File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'tsBtnOpenCADFile
        '
        Me.tsBtnOpenCADFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnOpenCADFile.Image = My.Resources.Resources._006
        Me.tsBtnOpenCADFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnOpenCADFile.Name = "tsBtnOpenCADFile"
        Me.tsBtnOpenCADFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnOpenCADFile.ToolTipText = "Open an Existing CAD File"
        '
        'tsBtnHideCADFile
        '
        Me.tsBtnHideCADFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnHideCADFile.Image = My.Resources.Resources._007
        Me.tsBtnHideCADFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnHideCADFile.Name = "tsBtnHideCADFile"
        Me.tsBtnHideCADFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnHideCADFile.ToolTipText = "Hide the CAD File"
        '
        'tsBtnShowCADFile
        '
        Me.tsBtnShowCADFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowCADFile.Image = My.Resources.Resources._008
        Me.tsBtnShowCADFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnShowCADFile.Name = "tsBtnShowCADFile"
        Me.tsBtnShowCADFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnShowCADFile.ToolTipText = "Show CAD File"
        '
        'tsBtnCADLevels
        '
        Me.tsBtnCADLevels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnCADLevels.Image = My.Resources.Resources._009
        Me.tsBtnCADLevels.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnCADLevels.Name = "tsBtnCADLevels"
        Me.tsBtnCADLevels.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnCADLevels.ToolTipText = "Show CAD Levels..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Info
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "About..."
        '
        'tsZoomWin
        '
        Me.tsZoomWin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsZoomWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomWin.Image = My.Resources.Resources._017
        Me.tsZoomWin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsZoomWin.Name = "tsZoomWin"
        Me.tsZoomWin.Size = New System.Drawing.Size(36, 36)
        Me.tsZoomWin.ToolTipText = "Zoom a Window"
        '
        'tsZoomFit
        '
        Me.tsZoomFit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsZoomFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomFit.Image = My.Resources.Resources._016
        Me.tsZoomFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsZoomFit.Name = "tsZoomFit"
        Me.tsZoomFit.Size = New System.Drawing.Size(36, 36)
        Me.tsZoomFit.ToolTipText = "Fit View"
        '
        'tsBtnZoomDown
        '
        Me.tsBtnZoomDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsBtnZoomDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnZoomDown.Image = My.Resources.Resources._015
        Me.tsBtnZoomDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnZoomDown.Name = "tsBtnZoomDown"
        Me.tsBtnZoomDown.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnZoomDown.Text = "Zoom Down"
        '
        'tsBtnZoomUp
        '
        Me.tsBtnZoomUp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsBtnZoomUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnZoomUp.Image = My.Resources.Resources._014
        Me.tsBtnZoomUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnZoomUp.Name = "tsBtnZoomUp"
        Me.tsBtnZoomUp.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnZoomUp.ToolTipText = "Zoom Up"
        '
        'tsBtnOpenImageRefFile
        '
        Me.tsBtnOpenImageRefFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnOpenImageRefFile.Image = My.Resources.Resources.ImportImg
        Me.tsBtnOpenImageRefFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnOpenImageRefFile.Name = "tsBtnOpenImageRefFile"
        Me.tsBtnOpenImageRefFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnOpenImageRefFile.ToolTipText = "Open an Existing Image File as Reference"
        '
        'tsBtnHideImageRefFile
        '
        Me.tsBtnHideImageRefFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnHideImageRefFile.Image = My.Resources.Resources.HIDEImage
        Me.tsBtnHideImageRefFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnHideImageRefFile.Name = "tsBtnHideImageRefFile"
        Me.tsBtnHideImageRefFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnHideImageRefFile.ToolTipText = "Hide the Image Reference File "
        '
        'tsBtnShowImageRefFile
        '
        Me.tsBtnShowImageRefFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnShowImageRefFile.Image = My.Resources.Resources.ShowImage
        Me.tsBtnShowImageRefFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnShowImageRefFile.Name = "tsBtnShowImageRefFile"
        Me.tsBtnShowImageRefFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnShowImageRefFile.ToolTipText = "Show the Image Reference File "
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'tsTogglePrjSnap
        '
        Me.tsTogglePrjSnap.CheckOnClick = True
        Me.tsTogglePrjSnap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTogglePrjSnap.Image = My.Resources.Resources._010
        Me.tsTogglePrjSnap.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTogglePrjSnap.Name = "tsTogglePrjSnap"
        Me.tsTogglePrjSnap.Size = New System.Drawing.Size(36, 36)
        Me.tsTogglePrjSnap.Text = "Projected Snaps"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'tsBtnSettings
        '
        Me.tsBtnSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSettings.Image = My.Resources.Resources._011
        Me.tsBtnSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSettings.Name = "tsBtnSettings"
        Me.tsBtnSettings.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnSettings.ToolTipText = "Open Dialog Settings..."
        '
        'tsBtnSetUnit1
        '
        Me.tsBtnSetUnit1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSetUnit1.Image = My.Resources.Resources.SetUOMByMisure
        Me.tsBtnSetUnit1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSetUnit1.Name = "tsBtnSetUnit1"
        Me.tsBtnSetUnit1.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnSetUnit1.ToolTipText = "Set Unit Of Measure Measuring a Distance"
        '
        'tsBtnSetUnit
        '
        Me.tsBtnSetUnit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSetUnit.Image = My.Resources.Resources._012
        Me.tsBtnSetUnit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSetUnit.Name = "tsBtnSetUnit"
        Me.tsBtnSetUnit.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnSetUnit.Text = "Set Unit Of Measure"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'tsBtnCrea3D
        '
        Me.tsBtnCrea3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnCrea3D.Image = My.Resources.Resources._013
        Me.tsBtnCrea3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnCrea3D.Name = "tsBtnCrea3D"
        Me.tsBtnCrea3D.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnCrea3D.ToolTipText = "Create 3D Model"
        '
        'PanelWall
        '
        Me.PanelWall.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelWall.Controls.Add(Me.LVWallTexture)
        Me.PanelWall.Controls.Add(Me.btnExpandWall)
        Me.PanelWall.Controls.Add(Me.GroupWallReflection)
        Me.PanelWall.Controls.Add(Me.GroupBox3)
        Me.PanelWall.Controls.Add(Me.GroupWallSmartPaint)
        Me.PanelWall.Controls.Add(Me.GroupBox1)
        Me.PanelWall.Location = New System.Drawing.Point(100, 43)
        Me.PanelWall.Name = "PanelWall"
        Me.PanelWall.Size = New System.Drawing.Size(208, 150)
        Me.PanelWall.TabIndex = 28
        Me.PanelWall.Visible = False
        '
        'LVWallTexture
        '
        Me.LVWallTexture.AutoArrange = False
        Me.LVWallTexture.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWallTexture.HideSelection = False
        Me.LVWallTexture.LabelWrap = False
        Me.LVWallTexture.LargeImageList = Me.ImageListWallTextures
        Me.LVWallTexture.Location = New System.Drawing.Point(515, 9)
        Me.LVWallTexture.MultiSelect = False
        Me.LVWallTexture.Name = "LVWallTexture"
        Me.LVWallTexture.ShowGroups = False
        Me.LVWallTexture.Size = New System.Drawing.Size(116, 136)
        Me.LVWallTexture.TabIndex = 39
        Me.LVWallTexture.UseCompatibleStateImageBehavior = False
        Me.LVWallTexture.Visible = False
        '
        'ImageListWallTextures
        '
        Me.ImageListWallTextures.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWallTextures.ImageSize = New System.Drawing.Size(50, 50)
        Me.ImageListWallTextures.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnExpandWall
        '
        Me.btnExpandWall.Location = New System.Drawing.Point(189, 8)
        Me.btnExpandWall.Name = "btnExpandWall"
        Me.btnExpandWall.Size = New System.Drawing.Size(13, 136)
        Me.btnExpandWall.TabIndex = 38
        Me.btnExpandWall.Text = ">"
        '
        'GroupWallReflection
        '
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession3)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession2)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession1)
        Me.GroupWallReflection.Controls.Add(Me.OptWallReflession0)
        Me.GroupWallReflection.Location = New System.Drawing.Point(431, 5)
        Me.GroupWallReflection.Name = "GroupWallReflection"
        Me.GroupWallReflection.Size = New System.Drawing.Size(78, 142)
        Me.GroupWallReflection.TabIndex = 30
        Me.GroupWallReflection.TabStop = False
        Me.GroupWallReflection.Text = "Reflection"
        '
        'OptWallReflession3
        '
        Me.OptWallReflession3.AutoSize = True
        Me.OptWallReflession3.Location = New System.Drawing.Point(10, 97)
        Me.OptWallReflession3.Name = "OptWallReflession3"
        Me.OptWallReflession3.Size = New System.Drawing.Size(50, 17)
        Me.OptWallReflession3.TabIndex = 38
        Me.OptWallReflession3.Text = "Hight"
        Me.OptWallReflession3.UseVisualStyleBackColor = True
        '
        'OptWallReflession2
        '
        Me.OptWallReflession2.AutoSize = True
        Me.OptWallReflession2.Location = New System.Drawing.Point(10, 74)
        Me.OptWallReflession2.Name = "OptWallReflession2"
        Me.OptWallReflession2.Size = New System.Drawing.Size(62, 17)
        Me.OptWallReflession2.TabIndex = 37
        Me.OptWallReflession2.Text = "Medium"
        Me.OptWallReflession2.UseVisualStyleBackColor = True
        '
        'OptWallReflession1
        '
        Me.OptWallReflession1.AutoSize = True
        Me.OptWallReflession1.Location = New System.Drawing.Point(10, 51)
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
        Me.OptWallReflession0.Location = New System.Drawing.Point(10, 28)
        Me.OptWallReflession0.Name = "OptWallReflession0"
        Me.OptWallReflession0.Size = New System.Drawing.Size(51, 17)
        Me.OptWallReflession0.TabIndex = 35
        Me.OptWallReflession0.TabStop = True
        Me.OptWallReflession0.Text = "None"
        Me.OptWallReflession0.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.OptWallInt)
        Me.GroupBox3.Controls.Add(Me.OptWallExt)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(51, 142)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Type"
        '
        'OptWallInt
        '
        Me.OptWallInt.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWallInt.AutoSize = True
        Me.OptWallInt.FlatAppearance.BorderSize = 0
        Me.OptWallInt.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWallInt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWallInt.Image = My.Resources.Resources.Muri_interni_24x24
        Me.OptWallInt.Location = New System.Drawing.Point(10, 57)
        Me.OptWallInt.Name = "OptWallInt"
        Me.OptWallInt.Size = New System.Drawing.Size(30, 30)
        Me.OptWallInt.TabIndex = 30
        Me.OptWallInt.UseVisualStyleBackColor = True
        '
        'OptWallExt
        '
        Me.OptWallExt.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWallExt.AutoSize = True
        Me.OptWallExt.Checked = True
        Me.OptWallExt.FlatAppearance.BorderSize = 0
        Me.OptWallExt.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWallExt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWallExt.Image = My.Resources.Resources.Muri_esterni_24x24
        Me.OptWallExt.Location = New System.Drawing.Point(10, 22)
        Me.OptWallExt.Name = "OptWallExt"
        Me.OptWallExt.Size = New System.Drawing.Size(30, 30)
        Me.OptWallExt.TabIndex = 29
        Me.OptWallExt.TabStop = True
        Me.OptWallExt.UseVisualStyleBackColor = True
        '
        'GroupWallSmartPaint
        '
        Me.GroupWallSmartPaint.Controls.Add(Me.PanelWallColors)
        Me.GroupWallSmartPaint.Controls.Add(Me.ComboWallPaint)
        Me.GroupWallSmartPaint.Controls.Add(Me.PicWallPreview)
        Me.GroupWallSmartPaint.Location = New System.Drawing.Point(204, 3)
        Me.GroupWallSmartPaint.Name = "GroupWallSmartPaint"
        Me.GroupWallSmartPaint.Size = New System.Drawing.Size(226, 144)
        Me.GroupWallSmartPaint.TabIndex = 1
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
        Me.PanelWallColors.Location = New System.Drawing.Point(111, 14)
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
        Me.ComboWallPaint.Location = New System.Drawing.Point(4, 13)
        Me.ComboWallPaint.Name = "ComboWallPaint"
        Me.ComboWallPaint.Size = New System.Drawing.Size(103, 21)
        Me.ComboWallPaint.TabIndex = 3
        '
        'PicWallPreview
        '
        Me.PicWallPreview.Location = New System.Drawing.Point(4, 37)
        Me.PicWallPreview.Name = "PicWallPreview"
        Me.PicWallPreview.Size = New System.Drawing.Size(102, 104)
        Me.PicWallPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicWallPreview.TabIndex = 2
        Me.PicWallPreview.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboWallH)
        Me.GroupBox1.Controls.Add(Me.ComboWallTh)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.lblAngle)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Location = New System.Drawing.Point(57, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(131, 142)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dimensions"
        '
        'ComboWallH
        '
        Me.ComboWallH.FormattingEnabled = True
        Me.ComboWallH.Location = New System.Drawing.Point(46, 97)
        Me.ComboWallH.Name = "ComboWallH"
        Me.ComboWallH.Size = New System.Drawing.Size(75, 21)
        Me.ComboWallH.TabIndex = 47
        '
        'ComboWallTh
        '
        Me.ComboWallTh.FormattingEnabled = True
        Me.ComboWallTh.Location = New System.Drawing.Point(47, 45)
        Me.ComboWallTh.Name = "ComboWallTh"
        Me.ComboWallTh.Size = New System.Drawing.Size(75, 21)
        Me.ComboWallTh.TabIndex = 46
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Height"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.H_muro_24x24
        Me.PictureBox1.Location = New System.Drawing.Point(14, 93)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(5, 26)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(56, 13)
        Me.lblAngle.TabIndex = 14
        Me.lblAngle.Text = "Thickness"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.Sp_muro_24x24
        Me.PictureBox4.Location = New System.Drawing.Point(14, 40)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox4.TabIndex = 13
        Me.PictureBox4.TabStop = False
        '
        'btnWall
        '
        Me.btnWall.FlatAppearance.BorderSize = 0
        Me.btnWall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWall.Image = My.Resources._019
        Me.btnWall.Location = New System.Drawing.Point(0, 87)
        Me.btnWall.Name = "btnWall"
        Me.btnWall.Size = New System.Drawing.Size(38, 32)
        Me.btnWall.TabIndex = 29
        Me.btnWall.UseVisualStyleBackColor = True
        '
        'btnDoor
        '
        Me.btnDoor.FlatAppearance.BorderSize = 0
        Me.btnDoor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDoor.Image = My.Resources._021
        Me.btnDoor.Location = New System.Drawing.Point(0, 163)
        Me.btnDoor.Name = "btnDoor"
        Me.btnDoor.Size = New System.Drawing.Size(38, 32)
        Me.btnDoor.TabIndex = 32
        Me.btnDoor.UseVisualStyleBackColor = True
        '
        'btnLigth
        '
        Me.btnLigth.FlatAppearance.BorderSize = 0
        Me.btnLigth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLigth.Image = My.Resources._022
        Me.btnLigth.Location = New System.Drawing.Point(0, 201)
        Me.btnLigth.Name = "btnLigth"
        Me.btnLigth.Size = New System.Drawing.Size(38, 32)
        Me.btnLigth.TabIndex = 33
        Me.btnLigth.UseVisualStyleBackColor = True
        '
        'btnCamera
        '
        Me.btnCamera.FlatAppearance.BorderSize = 0
        Me.btnCamera.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCamera.Image = My.Resources._023
        Me.btnCamera.Location = New System.Drawing.Point(0, 239)
        Me.btnCamera.Name = "btnCamera"
        Me.btnCamera.Size = New System.Drawing.Size(38, 32)
        Me.btnCamera.TabIndex = 34
        Me.btnCamera.UseVisualStyleBackColor = True
        '
        'PanelCamera
        '
        Me.PanelCamera.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCamera.Controls.Add(Me.GroupBox2)
        Me.PanelCamera.Location = New System.Drawing.Point(100, 218)
        Me.PanelCamera.Name = "PanelCamera"
        Me.PanelCamera.Size = New System.Drawing.Size(154, 135)
        Me.PanelCamera.TabIndex = 35
        Me.PanelCamera.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboCameraHeight)
        Me.GroupBox2.Controls.Add(Me.ComboCameraAngle)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox3)
        Me.GroupBox2.Controls.Add(Me.lblHeigth)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(146, 127)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set Camera"
        '
        'ComboCameraHeight
        '
        Me.ComboCameraHeight.FormattingEnabled = True
        Me.ComboCameraHeight.Location = New System.Drawing.Point(64, 88)
        Me.ComboCameraHeight.Name = "ComboCameraHeight"
        Me.ComboCameraHeight.Size = New System.Drawing.Size(75, 21)
        Me.ComboCameraHeight.TabIndex = 50
        '
        'ComboCameraAngle
        '
        Me.ComboCameraAngle.FormattingEnabled = True
        Me.ComboCameraAngle.Items.AddRange(New Object() {"30", "45", "60", "90", "120", "130"})
        Me.ComboCameraAngle.Location = New System.Drawing.Point(64, 41)
        Me.ComboCameraAngle.Name = "ComboCameraAngle"
        Me.ComboCameraAngle.Size = New System.Drawing.Size(75, 21)
        Me.ComboCameraAngle.TabIndex = 49
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.A_omino
        Me.PictureBox2.Location = New System.Drawing.Point(24, 37)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox2.TabIndex = 18
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.H_omino
        Me.PictureBox3.Location = New System.Drawing.Point(24, 86)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox3.TabIndex = 17
        Me.PictureBox3.TabStop = False
        '
        'lblHeigth
        '
        Me.lblHeigth.AutoSize = True
        Me.lblHeigth.Location = New System.Drawing.Point(7, 69)
        Me.lblHeigth.Name = "lblHeigth"
        Me.lblHeigth.Size = New System.Drawing.Size(38, 13)
        Me.lblHeigth.TabIndex = 16
        Me.lblHeigth.Text = "Heigth"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Angle"
        '
        'PanelWinDoor
        '
        Me.PanelWinDoor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelWinDoor.Controls.Add(Me.btnExpandDoor)
        Me.PanelWinDoor.Controls.Add(Me.PicPreviewWinDoor)
        Me.PanelWinDoor.Controls.Add(Me.LVWinDoor3)
        Me.PanelWinDoor.Controls.Add(Me.LVWinDoor2)
        Me.PanelWinDoor.Controls.Add(Me.LVWinDoor1)
        Me.PanelWinDoor.Controls.Add(Me.GroupBox6)
        Me.PanelWinDoor.Controls.Add(Me.GroupBox8)
        Me.PanelWinDoor.Location = New System.Drawing.Point(270, 211)
        Me.PanelWinDoor.Name = "PanelWinDoor"
        Me.PanelWinDoor.Size = New System.Drawing.Size(350, 152)
        Me.PanelWinDoor.TabIndex = 36
        Me.PanelWinDoor.Visible = False
        '
        'btnExpandDoor
        '
        Me.btnExpandDoor.Location = New System.Drawing.Point(330, 3)
        Me.btnExpandDoor.Name = "btnExpandDoor"
        Me.btnExpandDoor.Size = New System.Drawing.Size(13, 144)
        Me.btnExpandDoor.TabIndex = 41
        Me.btnExpandDoor.Text = ">"
        '
        'PicPreviewWinDoor
        '
        Me.PicPreviewWinDoor.Location = New System.Drawing.Point(233, 3)
        Me.PicPreviewWinDoor.Name = "PicPreviewWinDoor"
        Me.PicPreviewWinDoor.Size = New System.Drawing.Size(93, 144)
        Me.PicPreviewWinDoor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPreviewWinDoor.TabIndex = 40
        Me.PicPreviewWinDoor.TabStop = False
        '
        'LVWinDoor3
        '
        Me.LVWinDoor3.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor3.AutoArrange = False
        Me.LVWinDoor3.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor3.HideSelection = False
        Me.LVWinDoor3.LabelWrap = False
        Me.LVWinDoor3.LargeImageList = Me.ImageListWinDoor3
        Me.LVWinDoor3.Location = New System.Drawing.Point(350, 3)
        Me.LVWinDoor3.MultiSelect = False
        Me.LVWinDoor3.Name = "LVWinDoor3"
        Me.LVWinDoor3.ShowGroups = False
        Me.LVWinDoor3.Size = New System.Drawing.Size(270, 144)
        Me.LVWinDoor3.TabIndex = 39
        Me.LVWinDoor3.UseCompatibleStateImageBehavior = False
        '
        'ImageListWinDoor3
        '
        Me.ImageListWinDoor3.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor3.ImageSize = New System.Drawing.Size(50, 100)
        Me.ImageListWinDoor3.TransparentColor = System.Drawing.Color.Transparent
        '
        'LVWinDoor2
        '
        Me.LVWinDoor2.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor2.AutoArrange = False
        Me.LVWinDoor2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor2.HideSelection = False
        Me.LVWinDoor2.LabelWrap = False
        Me.LVWinDoor2.LargeImageList = Me.ImageListWinDoor2
        Me.LVWinDoor2.Location = New System.Drawing.Point(350, 3)
        Me.LVWinDoor2.MultiSelect = False
        Me.LVWinDoor2.Name = "LVWinDoor2"
        Me.LVWinDoor2.ShowGroups = False
        Me.LVWinDoor2.Size = New System.Drawing.Size(270, 144)
        Me.LVWinDoor2.TabIndex = 38
        Me.LVWinDoor2.UseCompatibleStateImageBehavior = False
        '
        'ImageListWinDoor2
        '
        Me.ImageListWinDoor2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor2.ImageSize = New System.Drawing.Size(50, 100)
        Me.ImageListWinDoor2.TransparentColor = System.Drawing.Color.Transparent
        '
        'LVWinDoor1
        '
        Me.LVWinDoor1.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor1.AutoArrange = False
        Me.LVWinDoor1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor1.HideSelection = False
        Me.LVWinDoor1.LabelWrap = False
        Me.LVWinDoor1.LargeImageList = Me.ImageListWinDoor1
        Me.LVWinDoor1.Location = New System.Drawing.Point(350, 3)
        Me.LVWinDoor1.MultiSelect = False
        Me.LVWinDoor1.Name = "LVWinDoor1"
        Me.LVWinDoor1.ShowGroups = False
        Me.LVWinDoor1.Size = New System.Drawing.Size(270, 144)
        Me.LVWinDoor1.TabIndex = 32
        Me.LVWinDoor1.UseCompatibleStateImageBehavior = False
        '
        'ImageListWinDoor1
        '
        Me.ImageListWinDoor1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor1.ImageSize = New System.Drawing.Size(50, 100)
        Me.ImageListWinDoor1.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.OptWinDoor5)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor4)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor2)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor3)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor1)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(89, 144)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Type"
        '
        'OptWinDoor5
        '
        Me.OptWinDoor5.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor5.AutoSize = True
        Me.OptWinDoor5.FlatAppearance.BorderSize = 0
        Me.OptWinDoor5.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor5.Image = My.Resources.Resources.Apertura_fin_24x24
        Me.OptWinDoor5.Location = New System.Drawing.Point(46, 58)
        Me.OptWinDoor5.Name = "OptWinDoor5"
        Me.OptWinDoor5.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor5.TabIndex = 35
        Me.OptWinDoor5.UseVisualStyleBackColor = True
        '
        'OptWinDoor4
        '
        Me.OptWinDoor4.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor4.AutoSize = True
        Me.OptWinDoor4.FlatAppearance.BorderSize = 0
        Me.OptWinDoor4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor4.Image = My.Resources.Resources.Aperture_24x24
        Me.OptWinDoor4.Location = New System.Drawing.Point(46, 22)
        Me.OptWinDoor4.Name = "OptWinDoor4"
        Me.OptWinDoor4.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor4.TabIndex = 34
        Me.OptWinDoor4.UseVisualStyleBackColor = True
        '
        'OptWinDoor2
        '
        Me.OptWinDoor2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor2.AutoSize = True
        Me.OptWinDoor2.FlatAppearance.BorderSize = 0
        Me.OptWinDoor2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor2.Image = My.Resources.Resources.Porte_fin_24x24
        Me.OptWinDoor2.Location = New System.Drawing.Point(10, 58)
        Me.OptWinDoor2.Name = "OptWinDoor2"
        Me.OptWinDoor2.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor2.TabIndex = 33
        Me.OptWinDoor2.UseVisualStyleBackColor = True
        '
        'OptWinDoor3
        '
        Me.OptWinDoor3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor3.AutoSize = True
        Me.OptWinDoor3.FlatAppearance.BorderSize = 0
        Me.OptWinDoor3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor3.Image = My.Resources.Resources.Finestre_24x24
        Me.OptWinDoor3.Location = New System.Drawing.Point(10, 94)
        Me.OptWinDoor3.Name = "OptWinDoor3"
        Me.OptWinDoor3.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor3.TabIndex = 32
        Me.OptWinDoor3.UseVisualStyleBackColor = True
        '
        'OptWinDoor1
        '
        Me.OptWinDoor1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor1.AutoSize = True
        Me.OptWinDoor1.Checked = True
        Me.OptWinDoor1.FlatAppearance.BorderSize = 0
        Me.OptWinDoor1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor1.Image = My.Resources.Resources.Porte_24x241
        Me.OptWinDoor1.Location = New System.Drawing.Point(10, 22)
        Me.OptWinDoor1.Name = "OptWinDoor1"
        Me.OptWinDoor1.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor1.TabIndex = 29
        Me.OptWinDoor1.TabStop = True
        Me.OptWinDoor1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorDist)
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorW)
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorH)
        Me.GroupBox8.Controls.Add(Me.PicWinW)
        Me.GroupBox8.Controls.Add(Me.PicWinH)
        Me.GroupBox8.Controls.Add(Me.lblWinD)
        Me.GroupBox8.Controls.Add(Me.PicWinD)
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.PicDoorW)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.PicDoorH)
        Me.GroupBox8.Location = New System.Drawing.Point(98, 2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(131, 144)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Dimensions"
        '
        'ComboWinDoorDist
        '
        Me.ComboWinDoorDist.FormattingEnabled = True
        Me.ComboWinDoorDist.Location = New System.Drawing.Point(50, 114)
        Me.ComboWinDoorDist.Name = "ComboWinDoorDist"
        Me.ComboWinDoorDist.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorDist.TabIndex = 50
        '
        'ComboWinDoorW
        '
        Me.ComboWinDoorW.FormattingEnabled = True
        Me.ComboWinDoorW.Location = New System.Drawing.Point(49, 77)
        Me.ComboWinDoorW.Name = "ComboWinDoorW"
        Me.ComboWinDoorW.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorW.TabIndex = 49
        '
        'ComboWinDoorH
        '
        Me.ComboWinDoorH.FormattingEnabled = True
        Me.ComboWinDoorH.Location = New System.Drawing.Point(49, 31)
        Me.ComboWinDoorH.Name = "ComboWinDoorH"
        Me.ComboWinDoorH.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorH.TabIndex = 48
        '
        'PicWinW
        '
        Me.PicWinW.Image = My.Resources.Resources.L_finestra_24x24
        Me.PicWinW.Location = New System.Drawing.Point(17, 72)
        Me.PicWinW.Name = "PicWinW"
        Me.PicWinW.Size = New System.Drawing.Size(26, 28)
        Me.PicWinW.TabIndex = 39
        Me.PicWinW.TabStop = False
        '
        'PicWinH
        '
        Me.PicWinH.Image = My.Resources.Resources.H_finestra_24x24
        Me.PicWinH.Location = New System.Drawing.Point(17, 28)
        Me.PicWinH.Name = "PicWinH"
        Me.PicWinH.Size = New System.Drawing.Size(26, 28)
        Me.PicWinH.TabIndex = 38
        Me.PicWinH.TabStop = False
        '
        'lblWinD
        '
        Me.lblWinD.AutoSize = True
        Me.lblWinD.Location = New System.Drawing.Point(3, 98)
        Me.lblWinD.Name = "lblWinD"
        Me.lblWinD.Size = New System.Drawing.Size(25, 13)
        Me.lblWinD.TabIndex = 20
        Me.lblWinD.Text = "Dist"
        '
        'PicWinD
        '
        Me.PicWinD.Image = My.Resources.Resources.D_finestra_24x24
        Me.PicWinD.Location = New System.Drawing.Point(18, 112)
        Me.PicWinD.Name = "PicWinD"
        Me.PicWinD.Size = New System.Drawing.Size(26, 28)
        Me.PicWinD.TabIndex = 19
        Me.PicWinD.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Width"
        '
        'PicDoorW
        '
        Me.PicDoorW.Image = My.Resources.Resources.L_porta_24x24
        Me.PicDoorW.Location = New System.Drawing.Point(17, 72)
        Me.PicDoorW.Name = "PicDoorW"
        Me.PicDoorW.Size = New System.Drawing.Size(26, 28)
        Me.PicDoorW.TabIndex = 16
        Me.PicDoorW.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Height"
        '
        'PicDoorH
        '
        Me.PicDoorH.Image = My.Resources.Resources.H_porta_24x24
        Me.PicDoorH.Location = New System.Drawing.Point(17, 28)
        Me.PicDoorH.Name = "PicDoorH"
        Me.PicDoorH.Size = New System.Drawing.Size(26, 28)
        Me.PicDoorH.TabIndex = 13
        Me.PicDoorH.TabStop = False
        '
        'btnSelect
        '
        Me.btnSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelect.FlatAppearance.BorderSize = 0
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelect.Image = My.Resources._018
        Me.btnSelect.Location = New System.Drawing.Point(0, 49)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(38, 32)
        Me.btnSelect.TabIndex = 37
        Me.btnSelect.UseVisualStyleBackColor = False
        '
        'PanelPoly
        '
        Me.PanelPoly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelPoly.Controls.Add(Me.LVPolyTexture)
        Me.PanelPoly.Controls.Add(Me.btnExpandPoly)
        Me.PanelPoly.Controls.Add(Me.GroupPolyReflection)
        Me.PanelPoly.Controls.Add(Me.GroupBox5)
        Me.PanelPoly.Controls.Add(Me.GroupPolySmartPaint)
        Me.PanelPoly.Controls.Add(Me.GroupBox9)
        Me.PanelPoly.Location = New System.Drawing.Point(158, 380)
        Me.PanelPoly.Name = "PanelPoly"
        Me.PanelPoly.Size = New System.Drawing.Size(206, 150)
        Me.PanelPoly.TabIndex = 38
        Me.PanelPoly.Visible = False
        '
        'LVPolyTexture
        '
        Me.LVPolyTexture.AutoArrange = False
        Me.LVPolyTexture.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVPolyTexture.HideSelection = False
        Me.LVPolyTexture.LabelWrap = False
        Me.LVPolyTexture.LargeImageList = Me.ImageListWallTextures
        Me.LVPolyTexture.Location = New System.Drawing.Point(515, 9)
        Me.LVPolyTexture.MultiSelect = False
        Me.LVPolyTexture.Name = "LVPolyTexture"
        Me.LVPolyTexture.ShowGroups = False
        Me.LVPolyTexture.Size = New System.Drawing.Size(116, 136)
        Me.LVPolyTexture.TabIndex = 39
        Me.LVPolyTexture.UseCompatibleStateImageBehavior = False
        Me.LVPolyTexture.Visible = False
        '
        'btnExpandPoly
        '
        Me.btnExpandPoly.Location = New System.Drawing.Point(189, 9)
        Me.btnExpandPoly.Name = "btnExpandPoly"
        Me.btnExpandPoly.Size = New System.Drawing.Size(13, 136)
        Me.btnExpandPoly.TabIndex = 38
        Me.btnExpandPoly.Text = ">"
        '
        'GroupPolyReflection
        '
        Me.GroupPolyReflection.Controls.Add(Me.OptPolyReflession3)
        Me.GroupPolyReflection.Controls.Add(Me.OptPolyReflession2)
        Me.GroupPolyReflection.Controls.Add(Me.OptPolyReflession1)
        Me.GroupPolyReflection.Controls.Add(Me.OptPolyReflession0)
        Me.GroupPolyReflection.Location = New System.Drawing.Point(431, 5)
        Me.GroupPolyReflection.Name = "GroupPolyReflection"
        Me.GroupPolyReflection.Size = New System.Drawing.Size(78, 142)
        Me.GroupPolyReflection.TabIndex = 30
        Me.GroupPolyReflection.TabStop = False
        Me.GroupPolyReflection.Text = "Reflection"
        '
        'OptPolyReflession3
        '
        Me.OptPolyReflession3.AutoSize = True
        Me.OptPolyReflession3.Location = New System.Drawing.Point(10, 97)
        Me.OptPolyReflession3.Name = "OptPolyReflession3"
        Me.OptPolyReflession3.Size = New System.Drawing.Size(50, 17)
        Me.OptPolyReflession3.TabIndex = 38
        Me.OptPolyReflession3.Text = "Hight"
        Me.OptPolyReflession3.UseVisualStyleBackColor = True
        '
        'OptPolyReflession2
        '
        Me.OptPolyReflession2.AutoSize = True
        Me.OptPolyReflession2.Location = New System.Drawing.Point(10, 74)
        Me.OptPolyReflession2.Name = "OptPolyReflession2"
        Me.OptPolyReflession2.Size = New System.Drawing.Size(62, 17)
        Me.OptPolyReflession2.TabIndex = 37
        Me.OptPolyReflession2.Text = "Medium"
        Me.OptPolyReflession2.UseVisualStyleBackColor = True
        '
        'OptPolyReflession1
        '
        Me.OptPolyReflession1.AutoSize = True
        Me.OptPolyReflession1.Location = New System.Drawing.Point(10, 51)
        Me.OptPolyReflession1.Name = "OptPolyReflession1"
        Me.OptPolyReflession1.Size = New System.Drawing.Size(45, 17)
        Me.OptPolyReflession1.TabIndex = 36
        Me.OptPolyReflession1.Text = "Low"
        Me.OptPolyReflession1.UseVisualStyleBackColor = True
        '
        'OptPolyReflession0
        '
        Me.OptPolyReflession0.AutoSize = True
        Me.OptPolyReflession0.Checked = True
        Me.OptPolyReflession0.Location = New System.Drawing.Point(10, 28)
        Me.OptPolyReflession0.Name = "OptPolyReflession0"
        Me.OptPolyReflession0.Size = New System.Drawing.Size(51, 17)
        Me.OptPolyReflession0.TabIndex = 35
        Me.OptPolyReflession0.TabStop = True
        Me.OptPolyReflession0.Text = "None"
        Me.OptPolyReflession0.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.OptPoly3)
        Me.GroupBox5.Controls.Add(Me.OptPoly2)
        Me.GroupBox5.Controls.Add(Me.OptPoly1)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(51, 142)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Type"
        '
        'OptPoly3
        '
        Me.OptPoly3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptPoly3.AutoSize = True
        Me.OptPoly3.FlatAppearance.BorderSize = 0
        Me.OptPoly3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptPoly3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptPoly3.Image = My.Resources.Resources.Muri_controsoffitto_24x24
        Me.OptPoly3.Location = New System.Drawing.Point(11, 94)
        Me.OptPoly3.Name = "OptPoly3"
        Me.OptPoly3.Size = New System.Drawing.Size(30, 30)
        Me.OptPoly3.TabIndex = 31
        Me.OptPoly3.UseVisualStyleBackColor = True
        '
        'OptPoly2
        '
        Me.OptPoly2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptPoly2.AutoSize = True
        Me.OptPoly2.FlatAppearance.BorderSize = 0
        Me.OptPoly2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptPoly2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptPoly2.Image = My.Resources.Resources.Muri_sopralzo_24x24
        Me.OptPoly2.Location = New System.Drawing.Point(10, 58)
        Me.OptPoly2.Name = "OptPoly2"
        Me.OptPoly2.Size = New System.Drawing.Size(30, 30)
        Me.OptPoly2.TabIndex = 30
        Me.OptPoly2.UseVisualStyleBackColor = True
        '
        'OptPoly1
        '
        Me.OptPoly1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptPoly1.AutoSize = True
        Me.OptPoly1.Checked = True
        Me.OptPoly1.FlatAppearance.BorderSize = 0
        Me.OptPoly1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptPoly1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptPoly1.Image = My.Resources.Resources.Muri_forma_libera_24x24
        Me.OptPoly1.Location = New System.Drawing.Point(10, 22)
        Me.OptPoly1.Name = "OptPoly1"
        Me.OptPoly1.Size = New System.Drawing.Size(30, 30)
        Me.OptPoly1.TabIndex = 29
        Me.OptPoly1.TabStop = True
        Me.OptPoly1.UseVisualStyleBackColor = True
        '
        'GroupPolySmartPaint
        '
        Me.GroupPolySmartPaint.Controls.Add(Me.PanelPolyColors)
        Me.GroupPolySmartPaint.Controls.Add(Me.ComboPolyPaint)
        Me.GroupPolySmartPaint.Controls.Add(Me.PicPolyPreview)
        Me.GroupPolySmartPaint.Location = New System.Drawing.Point(204, 3)
        Me.GroupPolySmartPaint.Name = "GroupPolySmartPaint"
        Me.GroupPolySmartPaint.Size = New System.Drawing.Size(226, 144)
        Me.GroupPolySmartPaint.TabIndex = 1
        Me.GroupPolySmartPaint.TabStop = False
        Me.GroupPolySmartPaint.Text = "SmartPaint"
        '
        'PanelPolyColors
        '
        Me.PanelPolyColors.Controls.Add(Me.btnPolyOtherColors)
        Me.PanelPolyColors.Controls.Add(Me.PP1)
        Me.PanelPolyColors.Controls.Add(Me.PP16)
        Me.PanelPolyColors.Controls.Add(Me.PP18)
        Me.PanelPolyColors.Controls.Add(Me.PP10)
        Me.PanelPolyColors.Controls.Add(Me.PP3)
        Me.PanelPolyColors.Controls.Add(Me.PP21)
        Me.PanelPolyColors.Controls.Add(Me.PP25)
        Me.PanelPolyColors.Controls.Add(Me.PP11)
        Me.PanelPolyColors.Controls.Add(Me.PP9)
        Me.PanelPolyColors.Controls.Add(Me.PP17)
        Me.PanelPolyColors.Controls.Add(Me.PP6)
        Me.PanelPolyColors.Controls.Add(Me.PP12)
        Me.PanelPolyColors.Controls.Add(Me.PP20)
        Me.PanelPolyColors.Controls.Add(Me.PP24)
        Me.PanelPolyColors.Controls.Add(Me.PP2)
        Me.PanelPolyColors.Controls.Add(Me.PP8)
        Me.PanelPolyColors.Controls.Add(Me.PP5)
        Me.PanelPolyColors.Controls.Add(Me.PP13)
        Me.PanelPolyColors.Controls.Add(Me.PP23)
        Me.PanelPolyColors.Controls.Add(Me.PP4)
        Me.PanelPolyColors.Controls.Add(Me.PP14)
        Me.PanelPolyColors.Controls.Add(Me.PP19)
        Me.PanelPolyColors.Controls.Add(Me.PP7)
        Me.PanelPolyColors.Controls.Add(Me.PP15)
        Me.PanelPolyColors.Controls.Add(Me.PP22)
        Me.PanelPolyColors.Location = New System.Drawing.Point(111, 14)
        Me.PanelPolyColors.Name = "PanelPolyColors"
        Me.PanelPolyColors.Size = New System.Drawing.Size(105, 128)
        Me.PanelPolyColors.TabIndex = 30
        '
        'btnPolyOtherColors
        '
        Me.btnPolyOtherColors.Location = New System.Drawing.Point(20, 98)
        Me.btnPolyOtherColors.Name = "btnPolyOtherColors"
        Me.btnPolyOtherColors.Size = New System.Drawing.Size(79, 21)
        Me.btnPolyOtherColors.TabIndex = 44
        Me.btnPolyOtherColors.Text = "More Colors.."
        Me.btnPolyOtherColors.UseVisualStyleBackColor = True
        '
        'PP1
        '
        Me.PP1.BackColor = System.Drawing.Color.White
        Me.PP1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP1.Location = New System.Drawing.Point(3, 3)
        Me.PP1.Margin = New System.Windows.Forms.Padding(1)
        Me.PP1.Name = "PP1"
        Me.PP1.Size = New System.Drawing.Size(18, 18)
        Me.PP1.TabIndex = 36
        '
        'PP16
        '
        Me.PP16.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PP16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP16.Location = New System.Drawing.Point(3, 57)
        Me.PP16.Margin = New System.Windows.Forms.Padding(1)
        Me.PP16.Name = "PP16"
        Me.PP16.Size = New System.Drawing.Size(18, 18)
        Me.PP16.TabIndex = 30
        '
        'PP18
        '
        Me.PP18.BackColor = System.Drawing.Color.Lime
        Me.PP18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP18.Location = New System.Drawing.Point(43, 57)
        Me.PP18.Name = "PP18"
        Me.PP18.Size = New System.Drawing.Size(18, 18)
        Me.PP18.TabIndex = 33
        '
        'PP10
        '
        Me.PP10.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PP10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP10.Location = New System.Drawing.Point(83, 22)
        Me.PP10.Name = "PP10"
        Me.PP10.Size = New System.Drawing.Size(18, 18)
        Me.PP10.TabIndex = 34
        '
        'PP3
        '
        Me.PP3.BackColor = System.Drawing.Color.LightGray
        Me.PP3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP3.Location = New System.Drawing.Point(43, 3)
        Me.PP3.Name = "PP3"
        Me.PP3.Size = New System.Drawing.Size(18, 18)
        Me.PP3.TabIndex = 32
        '
        'PP21
        '
        Me.PP21.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PP21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP21.Location = New System.Drawing.Point(3, 76)
        Me.PP21.Margin = New System.Windows.Forms.Padding(1)
        Me.PP21.Name = "PP21"
        Me.PP21.Size = New System.Drawing.Size(18, 18)
        Me.PP21.TabIndex = 31
        '
        'PP25
        '
        Me.PP25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PP25.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP25.Location = New System.Drawing.Point(83, 76)
        Me.PP25.Name = "PP25"
        Me.PP25.Size = New System.Drawing.Size(18, 18)
        Me.PP25.TabIndex = 38
        '
        'PP11
        '
        Me.PP11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PP11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP11.Location = New System.Drawing.Point(3, 40)
        Me.PP11.Margin = New System.Windows.Forms.Padding(1)
        Me.PP11.Name = "PP11"
        Me.PP11.Size = New System.Drawing.Size(18, 18)
        Me.PP11.TabIndex = 39
        '
        'PP9
        '
        Me.PP9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PP9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP9.Location = New System.Drawing.Point(63, 22)
        Me.PP9.Name = "PP9"
        Me.PP9.Size = New System.Drawing.Size(18, 18)
        Me.PP9.TabIndex = 37
        '
        'PP17
        '
        Me.PP17.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PP17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP17.Location = New System.Drawing.Point(23, 57)
        Me.PP17.Name = "PP17"
        Me.PP17.Size = New System.Drawing.Size(18, 18)
        Me.PP17.TabIndex = 35
        '
        'PP6
        '
        Me.PP6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PP6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP6.Location = New System.Drawing.Point(3, 22)
        Me.PP6.Margin = New System.Windows.Forms.Padding(1)
        Me.PP6.Name = "PP6"
        Me.PP6.Size = New System.Drawing.Size(18, 18)
        Me.PP6.TabIndex = 29
        '
        'PP12
        '
        Me.PP12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PP12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP12.Location = New System.Drawing.Point(23, 40)
        Me.PP12.Name = "PP12"
        Me.PP12.Size = New System.Drawing.Size(18, 18)
        Me.PP12.TabIndex = 42
        '
        'PP20
        '
        Me.PP20.BackColor = System.Drawing.Color.Green
        Me.PP20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP20.Location = New System.Drawing.Point(83, 57)
        Me.PP20.Name = "PP20"
        Me.PP20.Size = New System.Drawing.Size(18, 18)
        Me.PP20.TabIndex = 22
        '
        'PP24
        '
        Me.PP24.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PP24.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP24.Location = New System.Drawing.Point(63, 76)
        Me.PP24.Name = "PP24"
        Me.PP24.Size = New System.Drawing.Size(18, 18)
        Me.PP24.TabIndex = 23
        '
        'PP2
        '
        Me.PP2.BackColor = System.Drawing.Color.Gainsboro
        Me.PP2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP2.Location = New System.Drawing.Point(23, 3)
        Me.PP2.Name = "PP2"
        Me.PP2.Size = New System.Drawing.Size(18, 18)
        Me.PP2.TabIndex = 21
        '
        'PP8
        '
        Me.PP8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PP8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP8.Location = New System.Drawing.Point(43, 22)
        Me.PP8.Name = "PP8"
        Me.PP8.Size = New System.Drawing.Size(18, 18)
        Me.PP8.TabIndex = 19
        '
        'PP5
        '
        Me.PP5.BackColor = System.Drawing.Color.Gray
        Me.PP5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP5.Location = New System.Drawing.Point(83, 3)
        Me.PP5.Name = "PP5"
        Me.PP5.Size = New System.Drawing.Size(18, 18)
        Me.PP5.TabIndex = 20
        '
        'PP13
        '
        Me.PP13.BackColor = System.Drawing.Color.Yellow
        Me.PP13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP13.Location = New System.Drawing.Point(43, 40)
        Me.PP13.Name = "PP13"
        Me.PP13.Size = New System.Drawing.Size(18, 18)
        Me.PP13.TabIndex = 41
        '
        'PP23
        '
        Me.PP23.BackColor = System.Drawing.Color.Cyan
        Me.PP23.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP23.Location = New System.Drawing.Point(43, 76)
        Me.PP23.Name = "PP23"
        Me.PP23.Size = New System.Drawing.Size(18, 18)
        Me.PP23.TabIndex = 27
        '
        'PP4
        '
        Me.PP4.BackColor = System.Drawing.Color.Silver
        Me.PP4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP4.Location = New System.Drawing.Point(63, 3)
        Me.PP4.Name = "PP4"
        Me.PP4.Size = New System.Drawing.Size(18, 18)
        Me.PP4.TabIndex = 28
        '
        'PP14
        '
        Me.PP14.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PP14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP14.Location = New System.Drawing.Point(63, 40)
        Me.PP14.Name = "PP14"
        Me.PP14.Size = New System.Drawing.Size(18, 18)
        Me.PP14.TabIndex = 40
        '
        'PP19
        '
        Me.PP19.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PP19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP19.Location = New System.Drawing.Point(63, 57)
        Me.PP19.Name = "PP19"
        Me.PP19.Size = New System.Drawing.Size(18, 18)
        Me.PP19.TabIndex = 26
        '
        'PP7
        '
        Me.PP7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PP7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP7.Location = New System.Drawing.Point(23, 22)
        Me.PP7.Name = "PP7"
        Me.PP7.Size = New System.Drawing.Size(18, 18)
        Me.PP7.TabIndex = 24
        '
        'PP15
        '
        Me.PP15.BackColor = System.Drawing.Color.Olive
        Me.PP15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP15.Location = New System.Drawing.Point(83, 40)
        Me.PP15.Name = "PP15"
        Me.PP15.Size = New System.Drawing.Size(18, 18)
        Me.PP15.TabIndex = 43
        '
        'PP22
        '
        Me.PP22.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PP22.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PP22.Location = New System.Drawing.Point(23, 76)
        Me.PP22.Name = "PP22"
        Me.PP22.Size = New System.Drawing.Size(18, 18)
        Me.PP22.TabIndex = 25
        '
        'ComboPolyPaint
        '
        Me.ComboPolyPaint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPolyPaint.FormattingEnabled = True
        Me.ComboPolyPaint.Items.AddRange(New Object() {"Color", "Texture"})
        Me.ComboPolyPaint.Location = New System.Drawing.Point(4, 13)
        Me.ComboPolyPaint.Name = "ComboPolyPaint"
        Me.ComboPolyPaint.Size = New System.Drawing.Size(103, 21)
        Me.ComboPolyPaint.TabIndex = 3
        '
        'PicPolyPreview
        '
        Me.PicPolyPreview.Location = New System.Drawing.Point(4, 37)
        Me.PicPolyPreview.Name = "PicPolyPreview"
        Me.PicPolyPreview.Size = New System.Drawing.Size(102, 104)
        Me.PicPolyPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPolyPreview.TabIndex = 2
        Me.PicPolyPreview.TabStop = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.ComboPolyH)
        Me.GroupBox9.Controls.Add(Me.ComboPolyTh)
        Me.GroupBox9.Controls.Add(Me.PicPolyPosZ)
        Me.GroupBox9.Controls.Add(Me.lblPolyTh)
        Me.GroupBox9.Controls.Add(Me.lblPolyPosZ)
        Me.GroupBox9.Controls.Add(Me.PicPolyTh)
        Me.GroupBox9.Location = New System.Drawing.Point(57, 2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(131, 142)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Dimensions"
        '
        'ComboPolyH
        '
        Me.ComboPolyH.FormattingEnabled = True
        Me.ComboPolyH.Location = New System.Drawing.Point(47, 100)
        Me.ComboPolyH.Name = "ComboPolyH"
        Me.ComboPolyH.Size = New System.Drawing.Size(75, 21)
        Me.ComboPolyH.TabIndex = 48
        '
        'ComboPolyTh
        '
        Me.ComboPolyTh.FormattingEnabled = True
        Me.ComboPolyTh.Location = New System.Drawing.Point(47, 46)
        Me.ComboPolyTh.Name = "ComboPolyTh"
        Me.ComboPolyTh.Size = New System.Drawing.Size(75, 21)
        Me.ComboPolyTh.TabIndex = 47
        '
        'PicPolyPosZ
        '
        Me.PicPolyPosZ.Image = My.Resources.Resources.H_muro_24x24
        Me.PicPolyPosZ.Location = New System.Drawing.Point(15, 97)
        Me.PicPolyPosZ.Name = "PicPolyPosZ"
        Me.PicPolyPosZ.Size = New System.Drawing.Size(26, 28)
        Me.PicPolyPosZ.TabIndex = 20
        Me.PicPolyPosZ.TabStop = False
        '
        'lblPolyTh
        '
        Me.lblPolyTh.AutoSize = True
        Me.lblPolyTh.Location = New System.Drawing.Point(1, 26)
        Me.lblPolyTh.Name = "lblPolyTh"
        Me.lblPolyTh.Size = New System.Drawing.Size(56, 13)
        Me.lblPolyTh.TabIndex = 19
        Me.lblPolyTh.Text = "Thickness"
        '
        'lblPolyPosZ
        '
        Me.lblPolyPosZ.AutoSize = True
        Me.lblPolyPosZ.Location = New System.Drawing.Point(4, 81)
        Me.lblPolyPosZ.Name = "lblPolyPosZ"
        Me.lblPolyPosZ.Size = New System.Drawing.Size(38, 13)
        Me.lblPolyPosZ.TabIndex = 17
        Me.lblPolyPosZ.Text = "Height"
        '
        'PicPolyTh
        '
        Me.PicPolyTh.Image = My.Resources.Resources.Sp_rialzo_24x24
        Me.PicPolyTh.Location = New System.Drawing.Point(15, 42)
        Me.PicPolyTh.Name = "PicPolyTh"
        Me.PicPolyTh.Size = New System.Drawing.Size(26, 28)
        Me.PicPolyTh.TabIndex = 16
        Me.PicPolyTh.TabStop = False
        '
        'btnPoly
        '
        Me.btnPoly.FlatAppearance.BorderSize = 0
        Me.btnPoly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPoly.Image = My.Resources._020
        Me.btnPoly.Location = New System.Drawing.Point(0, 125)
        Me.btnPoly.Name = "btnPoly"
        Me.btnPoly.Size = New System.Drawing.Size(38, 32)
        Me.btnPoly.TabIndex = 39
        Me.btnPoly.UseVisualStyleBackColor = True
        '
        'ToggleProJSnap
        '
        Me.ToggleProJSnap.Appearance = System.Windows.Forms.Appearance.Button
        Me.ToggleProJSnap.FlatAppearance.BorderSize = 0
        Me.ToggleProJSnap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ToggleProJSnap.Image = My.Resources.Resources.Snap_n
        Me.ToggleProJSnap.Location = New System.Drawing.Point(0, 426)
        Me.ToggleProJSnap.Name = "ToggleProJSnap"
        Me.ToggleProJSnap.Size = New System.Drawing.Size(38, 24)
        Me.ToggleProJSnap.TabIndex = 40
        Me.ToggleProJSnap.UseVisualStyleBackColor = True
        Me.ToggleProJSnap.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 346)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(56, 29)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'PanelLigth
        '
        Me.PanelLigth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLigth.Controls.Add(Me.GroupBox10)
        Me.PanelLigth.Controls.Add(Me.GroupBox7)
        Me.PanelLigth.Controls.Add(Me.GroupBox4)
        Me.PanelLigth.Location = New System.Drawing.Point(641, 47)
        Me.PanelLigth.Name = "PanelLigth"
        Me.PanelLigth.Size = New System.Drawing.Size(315, 155)
        Me.PanelLigth.TabIndex = 42
        Me.PanelLigth.Visible = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.ComboLigthConf)
        Me.GroupBox10.Controls.Add(Me.Label6)
        Me.GroupBox10.Controls.Add(Me.UDLampPower)
        Me.GroupBox10.Controls.Add(Me.PictureBox7)
        Me.GroupBox10.Controls.Add(Me.Label8)
        Me.GroupBox10.Controls.Add(Me.OptLamp4)
        Me.GroupBox10.Controls.Add(Me.OptLamp3)
        Me.GroupBox10.Controls.Add(Me.OptLamp2)
        Me.GroupBox10.Controls.Add(Me.OptLamp1)
        Me.GroupBox10.Location = New System.Drawing.Point(159, 1)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(152, 148)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Properties"
        '
        'ComboLigthConf
        '
        Me.ComboLigthConf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLigthConf.FormattingEnabled = True
        Me.ComboLigthConf.Location = New System.Drawing.Point(10, 116)
        Me.ComboLigthConf.Name = "ComboLigthConf"
        Me.ComboLigthConf.Size = New System.Drawing.Size(134, 21)
        Me.ComboLigthConf.TabIndex = 45
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Configs"
        '
        'UDLampPower
        '
        Me.UDLampPower.Location = New System.Drawing.Point(54, 73)
        Me.UDLampPower.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.UDLampPower.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UDLampPower.Name = "UDLampPower"
        Me.UDLampPower.Size = New System.Drawing.Size(52, 20)
        Me.UDLampPower.TabIndex = 43
        Me.UDLampPower.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Resources._011_potenza
        Me.PictureBox7.Location = New System.Drawing.Point(10, 68)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(26, 28)
        Me.PictureBox7.TabIndex = 42
        Me.PictureBox7.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 53)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 13)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "Power  (Watt)"
        '
        'OptLamp4
        '
        Me.OptLamp4.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLamp4.AutoSize = True
        Me.OptLamp4.FlatAppearance.BorderSize = 0
        Me.OptLamp4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLamp4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLamp4.Image = My.Resources.Resources._010_alogena
        Me.OptLamp4.Location = New System.Drawing.Point(114, 18)
        Me.OptLamp4.Name = "OptLamp4"
        Me.OptLamp4.Size = New System.Drawing.Size(30, 30)
        Me.OptLamp4.TabIndex = 34
        Me.OptLamp4.UseVisualStyleBackColor = True
        '
        'OptLamp3
        '
        Me.OptLamp3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLamp3.AutoSize = True
        Me.OptLamp3.FlatAppearance.BorderSize = 0
        Me.OptLamp3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLamp3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLamp3.Image = My.Resources.Resources._009_neon
        Me.OptLamp3.Location = New System.Drawing.Point(78, 18)
        Me.OptLamp3.Name = "OptLamp3"
        Me.OptLamp3.Size = New System.Drawing.Size(30, 30)
        Me.OptLamp3.TabIndex = 33
        Me.OptLamp3.UseVisualStyleBackColor = True
        '
        'OptLamp2
        '
        Me.OptLamp2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLamp2.AutoSize = True
        Me.OptLamp2.FlatAppearance.BorderSize = 0
        Me.OptLamp2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLamp2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLamp2.Image = My.Resources.Resources._008_eco
        Me.OptLamp2.Location = New System.Drawing.Point(42, 18)
        Me.OptLamp2.Name = "OptLamp2"
        Me.OptLamp2.Size = New System.Drawing.Size(30, 30)
        Me.OptLamp2.TabIndex = 32
        Me.OptLamp2.UseVisualStyleBackColor = True
        '
        'OptLamp1
        '
        Me.OptLamp1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLamp1.AutoSize = True
        Me.OptLamp1.Checked = True
        Me.OptLamp1.FlatAppearance.BorderSize = 0
        Me.OptLamp1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLamp1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLamp1.Image = My.Resources.Resources._007_incandescenza
        Me.OptLamp1.Location = New System.Drawing.Point(6, 18)
        Me.OptLamp1.Name = "OptLamp1"
        Me.OptLamp1.Size = New System.Drawing.Size(30, 30)
        Me.OptLamp1.TabIndex = 31
        Me.OptLamp1.TabStop = True
        Me.OptLamp1.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ComboLigthDist)
        Me.GroupBox7.Controls.Add(Me.picDist2)
        Me.GroupBox7.Controls.Add(Me.picDist1)
        Me.GroupBox7.Controls.Add(Me.lblDistLigth)
        Me.GroupBox7.Controls.Add(Me.OptDir2)
        Me.GroupBox7.Controls.Add(Me.OptDir1)
        Me.GroupBox7.Location = New System.Drawing.Point(57, 1)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(99, 149)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Direction"
        '
        'ComboLigthDist
        '
        Me.ComboLigthDist.FormattingEnabled = True
        Me.ComboLigthDist.Location = New System.Drawing.Point(40, 104)
        Me.ComboLigthDist.Name = "ComboLigthDist"
        Me.ComboLigthDist.Size = New System.Drawing.Size(51, 21)
        Me.ComboLigthDist.TabIndex = 47
        '
        'picDist2
        '
        Me.picDist2.Image = My.Resources.Resources._015_dist_lamp
        Me.picDist2.Location = New System.Drawing.Point(6, 101)
        Me.picDist2.Name = "picDist2"
        Me.picDist2.Size = New System.Drawing.Size(26, 28)
        Me.picDist2.TabIndex = 41
        Me.picDist2.TabStop = False
        Me.picDist2.Visible = False
        '
        'picDist1
        '
        Me.picDist1.Image = My.Resources._006_dist
        Me.picDist1.Location = New System.Drawing.Point(5, 101)
        Me.picDist1.Name = "picDist1"
        Me.picDist1.Size = New System.Drawing.Size(26, 28)
        Me.picDist1.TabIndex = 39
        Me.picDist1.TabStop = False
        '
        'lblDistLigth
        '
        Me.lblDistLigth.AutoSize = True
        Me.lblDistLigth.Location = New System.Drawing.Point(6, 83)
        Me.lblDistLigth.Name = "lblDistLigth"
        Me.lblDistLigth.Size = New System.Drawing.Size(49, 13)
        Me.lblDistLigth.TabIndex = 32
        Me.lblDistLigth.Text = "Distance"
        '
        'OptDir2
        '
        Me.OptDir2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptDir2.AutoSize = True
        Me.OptDir2.FlatAppearance.BorderSize = 0
        Me.OptDir2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptDir2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptDir2.Image = My.Resources.Resources._004_dir_giu
        Me.OptDir2.Location = New System.Drawing.Point(63, 20)
        Me.OptDir2.Name = "OptDir2"
        Me.OptDir2.Size = New System.Drawing.Size(30, 30)
        Me.OptDir2.TabIndex = 31
        Me.OptDir2.UseVisualStyleBackColor = True
        '
        'OptDir1
        '
        Me.OptDir1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptDir1.AutoSize = True
        Me.OptDir1.Checked = True
        Me.OptDir1.FlatAppearance.BorderSize = 0
        Me.OptDir1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptDir1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptDir1.Image = My.Resources.Resources._005_dir_su
        Me.OptDir1.Location = New System.Drawing.Point(6, 21)
        Me.OptDir1.Name = "OptDir1"
        Me.OptDir1.Size = New System.Drawing.Size(30, 30)
        Me.OptDir1.TabIndex = 30
        Me.OptDir1.TabStop = True
        Me.OptDir1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.OptLight3)
        Me.GroupBox4.Controls.Add(Me.OptLight2)
        Me.GroupBox4.Controls.Add(Me.OptLight1)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(51, 148)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Type"
        '
        'OptLight3
        '
        Me.OptLight3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLight3.AutoSize = True
        Me.OptLight3.FlatAppearance.BorderSize = 0
        Me.OptLight3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLight3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLight3.Image = My.Resources.Resources._003_lamp
        Me.OptLight3.Location = New System.Drawing.Point(10, 109)
        Me.OptLight3.Name = "OptLight3"
        Me.OptLight3.Size = New System.Drawing.Size(30, 30)
        Me.OptLight3.TabIndex = 31
        Me.OptLight3.UseVisualStyleBackColor = True
        '
        'OptLight2
        '
        Me.OptLight2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLight2.AutoSize = True
        Me.OptLight2.FlatAppearance.BorderSize = 0
        Me.OptLight2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLight2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLight2.Image = My.Resources.Resources._002_lamp
        Me.OptLight2.Location = New System.Drawing.Point(10, 66)
        Me.OptLight2.Name = "OptLight2"
        Me.OptLight2.Size = New System.Drawing.Size(30, 30)
        Me.OptLight2.TabIndex = 30
        Me.OptLight2.UseVisualStyleBackColor = True
        '
        'OptLight1
        '
        Me.OptLight1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptLight1.AutoSize = True
        Me.OptLight1.Checked = True
        Me.OptLight1.FlatAppearance.BorderSize = 0
        Me.OptLight1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptLight1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptLight1.Image = My.Resources.Resources._001_lamp
        Me.OptLight1.Location = New System.Drawing.Point(10, 22)
        Me.OptLight1.Name = "OptLight1"
        Me.OptLight1.Size = New System.Drawing.Size(30, 30)
        Me.OptLight1.TabIndex = 29
        Me.OptLight1.TabStop = True
        Me.OptLight1.UseVisualStyleBackColor = True
        '
        'PanelSplash
        '
        Me.PanelSplash.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSplash.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.PanelSplash.BackgroundImage = My.Resources.Resources.Splash
        Me.PanelSplash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PanelSplash.Controls.Add(Me.SketcherCtrl)
        Me.PanelSplash.Location = New System.Drawing.Point(44, 34)
        Me.PanelSplash.Name = "PanelSplash"
        Me.PanelSplash.Size = New System.Drawing.Size(1236, 601)
        Me.PanelSplash.TabIndex = 43
        '
        'SketcherCtrl
        '
        Me.SketcherCtrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SketcherCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.SketcherCtrl.CADFile = Nothing
        Me.SketcherCtrl.ImageReferenceFile = Nothing
        Me.SketcherCtrl.Location = New System.Drawing.Point(2, 5)
        Me.SketcherCtrl.Name = "SketcherCtrl"
        Me.SketcherCtrl.Size = New System.Drawing.Size(1232, 596)
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.SnapEnabled = False
        Me.SketcherCtrl.TabIndex = 5
        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
        Me.SketcherCtrl.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLblActiveCmd, Me.tsLblPrompt, Me.TsLbl2, Me.tsLblActiveUnit, Me.tsLblSnapInfo, Me.tsLblPos, Me.TsLblActiveCoord})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 635)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1280, 22)
        Me.StatusStrip1.TabIndex = 44
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsLblActiveCmd
        '
        Me.tsLblActiveCmd.AutoSize = False
        Me.tsLblActiveCmd.Name = "tsLblActiveCmd"
        Me.tsLblActiveCmd.Size = New System.Drawing.Size(300, 17)
        Me.tsLblActiveCmd.Text = "     "
        Me.tsLblActiveCmd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsLblPrompt
        '
        Me.tsLblPrompt.AutoSize = False
        Me.tsLblPrompt.Name = "tsLblPrompt"
        Me.tsLblPrompt.Size = New System.Drawing.Size(649, 17)
        Me.tsLblPrompt.Text = "    "
        Me.tsLblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TsLbl2
        '
        Me.TsLbl2.Name = "TsLbl2"
        Me.TsLbl2.Size = New System.Drawing.Size(83, 17)
        Me.TsLbl2.Text = "Current Units: "
        '
        'tsLblActiveUnit
        '
        Me.tsLblActiveUnit.AutoSize = False
        Me.tsLblActiveUnit.Name = "tsLblActiveUnit"
        Me.tsLblActiveUnit.Size = New System.Drawing.Size(50, 17)
        Me.tsLblActiveUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsLblSnapInfo
        '
        Me.tsLblSnapInfo.Name = "tsLblSnapInfo"
        Me.tsLblSnapInfo.Size = New System.Drawing.Size(19, 17)
        Me.tsLblSnapInfo.Text = "    "
        '
        'tsLblPos
        '
        Me.tsLblPos.Name = "tsLblPos"
        Me.tsLblPos.Size = New System.Drawing.Size(86, 17)
        Me.tsLblPos.Text = "Active Position"
        '
        'TsLblActiveCoord
        '
        Me.TsLblActiveCoord.Name = "TsLblActiveCoord"
        Me.TsLblActiveCoord.Size = New System.Drawing.Size(16, 17)
        Me.TsLblActiveCoord.Text = "   "
        '
        'btnMeasure
        '
        Me.btnMeasure.FlatAppearance.BorderSize = 0
        Me.btnMeasure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMeasure.Image = My.Resources._024
        Me.btnMeasure.Location = New System.Drawing.Point(0, 277)
        Me.btnMeasure.Name = "btnMeasure"
        Me.btnMeasure.Size = New System.Drawing.Size(38, 32)
        Me.btnMeasure.TabIndex = 45
        Me.btnMeasure.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 700
        '
        'dlgSketch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(1280, 657)
        Me.Controls.Add(Me.btnMeasure)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PanelLigth)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ToggleProJSnap)
        Me.Controls.Add(Me.btnPoly)
        Me.Controls.Add(Me.PanelPoly)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.PanelWinDoor)
        Me.Controls.Add(Me.PanelCamera)
        Me.Controls.Add(Me.btnCamera)
        Me.Controls.Add(Me.btnLigth)
        Me.Controls.Add(Me.btnDoor)
        Me.Controls.Add(Me.btnWall)
        Me.Controls.Add(Me.PanelWall)
        Me.Controls.Add(Me.ToolMain)
        Me.Controls.Add(Me.PanelSplash)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "dlgSketch"
        Me.Text = "Jalsario Sketcher"
        Me.ToolMain.ResumeLayout(False)
        Me.ToolMain.PerformLayout()
        Me.PanelWall.ResumeLayout(False)
        Me.GroupWallReflection.ResumeLayout(False)
        Me.GroupWallReflection.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupWallSmartPaint.ResumeLayout(False)
        Me.PanelWallColors.ResumeLayout(False)
        CType(Me.PicWallPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCamera.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWinDoor.ResumeLayout(False)
        CType(Me.PicPreviewWinDoor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PicWinW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDoorW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDoorH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPoly.ResumeLayout(False)
        Me.GroupPolyReflection.ResumeLayout(False)
        Me.GroupPolyReflection.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupPolySmartPaint.ResumeLayout(False)
        Me.PanelPolyColors.ResumeLayout(False)
        CType(Me.PicPolyPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.PicPolyPosZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPolyTh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLigth.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.UDLampPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.picDist2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDist1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.PanelSplash.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
