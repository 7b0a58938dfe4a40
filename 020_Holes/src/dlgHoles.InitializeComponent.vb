Partial Class dlgHoles
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim treeElaborator As Infragistics.Win.UltraWinTree.Override
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHoles))
        treeElaborator = New Infragistics.Win.UltraWinTree.Override()
        Dim UltraToolTipInfo34 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Enable/Disable Triball closing the dialog", Infragistics.Win.ToolTipImage.[Default], "TriBall State", Infragistics.Win.DefaultableBoolean.[True])
        Dim UltraToolTipInfo35 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Delete Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo36 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Apply Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo37 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Save Settings", Infragistics.Win.ToolTipImage.Info, "Custom Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo31 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Load Standard Values", Infragistics.Win.ToolTipImage.Info, "Csink/CBore Holes", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo24 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Show List of Holes in the Part", Infragistics.Win.ToolTipImage.Info, "IronPRO Holes", Infragistics.Win.DefaultableBoolean.[Default])
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelTreeView = New System.Windows.Forms.Panel()
        Me.btnReduceDialog = New System.Windows.Forms.Button()
        Me.TreeViewHoles = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelHole = New System.Windows.Forms.Panel()
        Me.ComboUOM = New System.Windows.Forms.ComboBox()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.GroupSettings = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSetting = New System.Windows.Forms.Button()
        Me.btnApplySetting = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.ComboSettings = New System.Windows.Forms.ComboBox()
        Me.GroupThread = New System.Windows.Forms.GroupBox()
        Me.ToggleCalloutC = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutD1 = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutH = New System.Windows.Forms.CheckBox()
        Me.ToggleCalloutTD = New System.Windows.Forms.CheckBox()
        Me.toggleCalloutP = New System.Windows.Forms.CheckBox()
        Me.txtCallout = New System.Windows.Forms.TextBox()
        Me.ToggleCallout = New System.Windows.Forms.CheckBox()
        Me.PicThreadPreview = New System.Windows.Forms.PictureBox()
        Me.txtPitch = New System.Windows.Forms.TextBox()
        Me.lblP = New System.Windows.Forms.Label()
        Me.lblThreadPitch = New System.Windows.Forms.Label()
        Me.txtThreadDepth = New System.Windows.Forms.TextBox()
        Me.lblTD = New System.Windows.Forms.Label()
        Me.lblThreadDepth = New System.Windows.Forms.Label()
        Me.GroupCounter = New System.Windows.Forms.GroupBox()
        Me.ToggleLoadStandardAuto = New System.Windows.Forms.CheckBox()
        Me.btnLoadSettings = New System.Windows.Forms.Button()
        Me.ToggleSetC = New System.Windows.Forms.CheckBox()
        Me.PicCountertPreview = New System.Windows.Forms.PictureBox()
        Me.lblB = New System.Windows.Forms.Label()
        Me.ComboCounterAngle = New System.Windows.Forms.ComboBox()
        Me.lblCounterAngle = New System.Windows.Forms.Label()
        Me.lblC = New System.Windows.Forms.Label()
        Me.ComboCounterDepth = New System.Windows.Forms.ComboBox()
        Me.lblD1 = New System.Windows.Forms.Label()
        Me.lblCounterDepth = New System.Windows.Forms.Label()
        Me.ComboCounterDiameter = New System.Windows.Forms.ComboBox()
        Me.lblCouterDiam = New System.Windows.Forms.Label()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.lblThreadPerInch = New System.Windows.Forms.Label()
        Me.ComboPitch = New System.Windows.Forms.ComboBox()
        Me.lblDReal = New System.Windows.Forms.Label()
        Me.ToggleDrillParts = New System.Windows.Forms.CheckBox()
        Me.ComboDrillParts = New System.Windows.Forms.ComboBox()
        Me.lblDrillParts = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.ToggleApplyTaper = New System.Windows.Forms.CheckBox()
        Me.ToggleBottomFlat = New System.Windows.Forms.CheckBox()
        Me.ToggleThrough = New System.Windows.Forms.CheckBox()
        Me.lblTaperAngle = New System.Windows.Forms.Label()
        Me.lblBottom = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.ComboTaperAngle = New System.Windows.Forms.ComboBox()
        Me.ComboBottomAngle = New System.Windows.Forms.ComboBox()
        Me.ComboLength = New System.Windows.Forms.ComboBox()
        Me.ComboSTDDim = New System.Windows.Forms.ComboBox()
        Me.ComboToll = New System.Windows.Forms.ComboBox()
        Me.comboGasDim = New System.Windows.Forms.ComboBox()
        Me.lblA = New System.Windows.Forms.Label()
        Me.lblL = New System.Windows.Forms.Label()
        Me.lblDiam = New System.Windows.Forms.Label()
        Me.ToggleGas = New System.Windows.Forms.CheckBox()
        Me.ToggleToll = New System.Windows.Forms.CheckBox()
        Me.lblActualD = New System.Windows.Forms.Label()
        Me.OptHoleCDrill = New System.Windows.Forms.RadioButton()
        Me.ImageListCBoreSinkHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleCSink = New System.Windows.Forms.RadioButton()
        Me.ImageListCSinkHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleCBore = New System.Windows.Forms.RadioButton()
        Me.ImageListCBoreHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.OptHoleSimple = New System.Windows.Forms.RadioButton()
        Me.ImageListSimpleHoles = New System.Windows.Forms.ImageList(Me.components)
        Me.btnBigDialog = New System.Windows.Forms.Button()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.TabType = New System.Windows.Forms.TabControl()
        Me.TabSimple = New System.Windows.Forms.TabPage()
        Me.TabThread = New System.Windows.Forms.TabPage()
        Me.ImageListHead = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ErrCBore = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.PanelTreeView.SuspendLayout()
        CType(Me.TreeViewHoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelHole.SuspendLayout()
        Me.GroupSettings.SuspendLayout()
        Me.GroupThread.SuspendLayout()
        CType(Me.PicThreadPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupCounter.SuspendLayout()
        CType(Me.PicCountertPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupData.SuspendLayout()
        Me.TabType.SuspendLayout()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrCBore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Spring = True
        '
        'PanelTreeView
        '
        Me.PanelTreeView.Controls.Add(Me.btnReduceDialog)
        Me.PanelTreeView.Controls.Add(Me.TreeViewHoles)
        resources.ApplyResources(Me.PanelTreeView, "PanelTreeView")
        Me.PanelTreeView.Name = "PanelTreeView"
        '
        'btnReduceDialog
        '
        Me.btnReduceDialog.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnReduceDialog, "btnReduceDialog")
        Me.btnReduceDialog.Image = My.Resources.Resources.cancel_16
        Me.btnReduceDialog.Name = "btnReduceDialog"
        Me.btnReduceDialog.UseVisualStyleBackColor = True
        '
        'TreeViewHoles
        '
        resources.ApplyResources(Me.TreeViewHoles, "TreeViewHoles")
        Me.TreeViewHoles.HideSelection = False
        Me.TreeViewHoles.ImageList = Me.ImageListTreeView
        Me.TreeViewHoles.Name = "TreeViewHoles"
        treeElaborator.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        treeElaborator.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single
        Me.TreeViewHoles.Override = treeElaborator
        '
        'ImageListTreeView
        '
        Me.ImageListTreeView.ImageStream = CType(resources.GetObject("ImageListTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTreeView.Images.SetKeyName(0, "holeA.ico")
        Me.ImageListTreeView.Images.SetKeyName(1, "holeB.ico")
        Me.ImageListTreeView.Images.SetKeyName(2, "holeC.ico")
        Me.ImageListTreeView.Images.SetKeyName(3, "holeD.ico")
        Me.ImageListTreeView.Images.SetKeyName(4, "holeAF.ico")
        Me.ImageListTreeView.Images.SetKeyName(5, "holeBF.ico")
        Me.ImageListTreeView.Images.SetKeyName(6, "holeCF.ico")
        Me.ImageListTreeView.Images.SetKeyName(7, "holeDF.ico")
        '
        'PanelHole
        '
        Me.PanelHole.Controls.Add(Me.ComboUOM)
        Me.PanelHole.Controls.Add(Me.ToggleTriBall)
        Me.PanelHole.Controls.Add(Me.GroupSettings)
        Me.PanelHole.Controls.Add(Me.GroupThread)
        Me.PanelHole.Controls.Add(Me.GroupCounter)
        Me.PanelHole.Controls.Add(Me.GroupData)
        Me.PanelHole.Controls.Add(Me.OptHoleCDrill)
        Me.PanelHole.Controls.Add(Me.OptHoleCSink)
        Me.PanelHole.Controls.Add(Me.OptHoleCBore)
        Me.PanelHole.Controls.Add(Me.OptHoleSimple)
        Me.PanelHole.Controls.Add(Me.btnBigDialog)
        Me.PanelHole.Controls.Add(Me.btnTriBall)
        Me.PanelHole.Controls.Add(Me.btnApply)
        Me.PanelHole.Controls.Add(Me.btnOk)
        Me.PanelHole.Controls.Add(Me.btnCancel)
        Me.PanelHole.Controls.Add(Me.btnInfo)
        Me.PanelHole.Controls.Add(Me.TabType)
        resources.ApplyResources(Me.PanelHole, "PanelHole")
        Me.PanelHole.Name = "PanelHole"
        '
        'ComboUOM
        '
        Me.ComboUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboUOM.FormattingEnabled = True
        Me.ComboUOM.Items.AddRange(New Object() {resources.GetString("ComboUOM.Items"), resources.GetString("ComboUOM.Items1")})
        resources.ApplyResources(Me.ComboUOM, "ComboUOM")
        Me.ComboUOM.Name = "ComboUOM"
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        UltraToolTipInfo34.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo34, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo34)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'GroupSettings
        '
        Me.GroupSettings.Controls.Add(Me.btnDeleteSetting)
        Me.GroupSettings.Controls.Add(Me.btnApplySetting)
        Me.GroupSettings.Controls.Add(Me.BtnSaveSettings)
        Me.GroupSettings.Controls.Add(Me.ComboSettings)
        resources.ApplyResources(Me.GroupSettings, "GroupSettings")
        Me.GroupSettings.Name = "GroupSettings"
        Me.GroupSettings.TabStop = False
        '
        'btnDeleteSetting
        '
        resources.ApplyResources(Me.btnDeleteSetting, "btnDeleteSetting")
        Me.btnDeleteSetting.FlatAppearance.BorderSize = 0
        Me.btnDeleteSetting.Image = My.Resources.Resources._02_del_imp
        Me.btnDeleteSetting.Name = "btnDeleteSetting"
        UltraToolTipInfo35.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo35, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnDeleteSetting, UltraToolTipInfo35)
        Me.btnDeleteSetting.UseVisualStyleBackColor = True
        '
        'btnApplySetting
        '
        resources.ApplyResources(Me.btnApplySetting, "btnApplySetting")
        Me.btnApplySetting.FlatAppearance.BorderSize = 0
        Me.btnApplySetting.Image = My.Resources.Resources._03_appl_imp
        Me.btnApplySetting.Name = "btnApplySetting"
        UltraToolTipInfo36.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo36, "UltraToolTipInfo3")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnApplySetting, UltraToolTipInfo36)
        Me.btnApplySetting.UseVisualStyleBackColor = True
        '
        'BtnSaveSettings
        '
        Me.BtnSaveSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.BtnSaveSettings, "BtnSaveSettings")
        Me.BtnSaveSettings.Image = My.Resources.Resources._01_add_imp
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        UltraToolTipInfo37.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo37, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.BtnSaveSettings, UltraToolTipInfo37)
        Me.BtnSaveSettings.UseVisualStyleBackColor = True
        '
        'ComboSettings
        '
        Me.ComboSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSettings.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSettings, "ComboSettings")
        Me.ComboSettings.Name = "ComboSettings"
        '
        'GroupThread
        '
        Me.GroupThread.Controls.Add(Me.ToggleCalloutC)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutD1)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutH)
        Me.GroupThread.Controls.Add(Me.ToggleCalloutTD)
        Me.GroupThread.Controls.Add(Me.toggleCalloutP)
        Me.GroupThread.Controls.Add(Me.txtCallout)
        Me.GroupThread.Controls.Add(Me.ToggleCallout)
        Me.GroupThread.Controls.Add(Me.PicThreadPreview)
        Me.GroupThread.Controls.Add(Me.txtPitch)
        Me.GroupThread.Controls.Add(Me.lblP)
        Me.GroupThread.Controls.Add(Me.lblThreadPitch)
        Me.GroupThread.Controls.Add(Me.txtThreadDepth)
        Me.GroupThread.Controls.Add(Me.lblTD)
        Me.GroupThread.Controls.Add(Me.lblThreadDepth)
        resources.ApplyResources(Me.GroupThread, "GroupThread")
        Me.GroupThread.Name = "GroupThread"
        Me.GroupThread.TabStop = False
        '
        'ToggleCalloutC
        '
        resources.ApplyResources(Me.ToggleCalloutC, "ToggleCalloutC")
        Me.ToggleCalloutC.Name = "ToggleCalloutC"
        Me.ToggleCalloutC.UseVisualStyleBackColor = True
        '
        'ToggleCalloutD1
        '
        resources.ApplyResources(Me.ToggleCalloutD1, "ToggleCalloutD1")
        Me.ToggleCalloutD1.Name = "ToggleCalloutD1"
        Me.ToggleCalloutD1.UseVisualStyleBackColor = True
        '
        'ToggleCalloutH
        '
        resources.ApplyResources(Me.ToggleCalloutH, "ToggleCalloutH")
        Me.ToggleCalloutH.Name = "ToggleCalloutH"
        Me.ToggleCalloutH.UseVisualStyleBackColor = True
        '
        'ToggleCalloutTD
        '
        resources.ApplyResources(Me.ToggleCalloutTD, "ToggleCalloutTD")
        Me.ToggleCalloutTD.Name = "ToggleCalloutTD"
        Me.ToggleCalloutTD.UseVisualStyleBackColor = True
        '
        'toggleCalloutP
        '
        resources.ApplyResources(Me.toggleCalloutP, "toggleCalloutP")
        Me.toggleCalloutP.Name = "toggleCalloutP"
        Me.toggleCalloutP.UseVisualStyleBackColor = True
        '
        'txtCallout
        '
        resources.ApplyResources(Me.txtCallout, "txtCallout")
        Me.txtCallout.Name = "txtCallout"
        '
        'ToggleCallout
        '
        resources.ApplyResources(Me.ToggleCallout, "ToggleCallout")
        Me.ToggleCallout.Name = "ToggleCallout"
        Me.ToggleCallout.UseVisualStyleBackColor = True
        '
        'PicThreadPreview
        '
        resources.ApplyResources(Me.PicThreadPreview, "PicThreadPreview")
        Me.PicThreadPreview.Image = My.Resources.Resources.Filetto
        Me.PicThreadPreview.Name = "PicThreadPreview"
        Me.PicThreadPreview.TabStop = False
        '
        'txtPitch
        '
        resources.ApplyResources(Me.txtPitch, "txtPitch")
        Me.txtPitch.Name = "txtPitch"
        '
        'lblP
        '
        resources.ApplyResources(Me.lblP, "lblP")
        Me.lblP.Name = "lblP"
        '
        'lblThreadPitch
        '
        resources.ApplyResources(Me.lblThreadPitch, "lblThreadPitch")
        Me.lblThreadPitch.Name = "lblThreadPitch"
        '
        'txtThreadDepth
        '
        resources.ApplyResources(Me.txtThreadDepth, "txtThreadDepth")
        Me.txtThreadDepth.Name = "txtThreadDepth"
        '
        'lblTD
        '
        resources.ApplyResources(Me.lblTD, "lblTD")
        Me.lblTD.Name = "lblTD"
        '
        'lblThreadDepth
        '
        resources.ApplyResources(Me.lblThreadDepth, "lblThreadDepth")
        Me.lblThreadDepth.Name = "lblThreadDepth"
        '
        'GroupCounter
        '
        Me.GroupCounter.Controls.Add(Me.ToggleLoadStandardAuto)
        Me.GroupCounter.Controls.Add(Me.btnLoadSettings)
        Me.GroupCounter.Controls.Add(Me.ToggleSetC)
        Me.GroupCounter.Controls.Add(Me.PicCountertPreview)
        Me.GroupCounter.Controls.Add(Me.lblB)
        Me.GroupCounter.Controls.Add(Me.ComboCounterAngle)
        Me.GroupCounter.Controls.Add(Me.lblCounterAngle)
        Me.GroupCounter.Controls.Add(Me.lblC)
        Me.GroupCounter.Controls.Add(Me.ComboCounterDepth)
        Me.GroupCounter.Controls.Add(Me.lblD1)
        Me.GroupCounter.Controls.Add(Me.lblCounterDepth)
        Me.GroupCounter.Controls.Add(Me.ComboCounterDiameter)
        Me.GroupCounter.Controls.Add(Me.lblCouterDiam)
        resources.ApplyResources(Me.GroupCounter, "GroupCounter")
        Me.GroupCounter.Name = "GroupCounter"
        Me.GroupCounter.TabStop = False
        '
        'ToggleLoadStandardAuto
        '
        resources.ApplyResources(Me.ToggleLoadStandardAuto, "ToggleLoadStandardAuto")
        Me.ToggleLoadStandardAuto.Name = "ToggleLoadStandardAuto"
        Me.ToggleLoadStandardAuto.UseVisualStyleBackColor = True
        '
        'btnLoadSettings
        '
        Me.btnLoadSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnLoadSettings, "btnLoadSettings")
        Me.btnLoadSettings.Image = My.Resources.Resources._01_add_imp
        Me.btnLoadSettings.Name = "btnLoadSettings"
        UltraToolTipInfo31.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo31, "UltraToolTipInfo5")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnLoadSettings, UltraToolTipInfo31)
        Me.btnLoadSettings.UseVisualStyleBackColor = True
        '
        'ToggleSetC
        '
        resources.ApplyResources(Me.ToggleSetC, "ToggleSetC")
        Me.ToggleSetC.Name = "ToggleSetC"
        Me.ToggleSetC.UseVisualStyleBackColor = True
        '
        'PicCountertPreview
        '
        Me.PicCountertPreview.Image = My.Resources.Resources.TestaIncassSva
        resources.ApplyResources(Me.PicCountertPreview, "PicCountertPreview")
        Me.PicCountertPreview.Name = "PicCountertPreview"
        Me.PicCountertPreview.TabStop = False
        '
        'lblB
        '
        resources.ApplyResources(Me.lblB, "lblB")
        Me.lblB.Name = "lblB"
        '
        'ComboCounterAngle
        '
        Me.ComboCounterAngle.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCounterAngle, "ComboCounterAngle")
        Me.ComboCounterAngle.Name = "ComboCounterAngle"
        '
        'lblCounterAngle
        '
        resources.ApplyResources(Me.lblCounterAngle, "lblCounterAngle")
        Me.lblCounterAngle.Name = "lblCounterAngle"
        '
        'lblC
        '
        resources.ApplyResources(Me.lblC, "lblC")
        Me.lblC.Name = "lblC"
        '
        'ComboCounterDepth
        '
        Me.ComboCounterDepth.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCounterDepth, "ComboCounterDepth")
        Me.ComboCounterDepth.Name = "ComboCounterDepth"
        '
        'lblD1
        '
        resources.ApplyResources(Me.lblD1, "lblD1")
        Me.lblD1.Name = "lblD1"
        '
        'lblCounterDepth
        '
        resources.ApplyResources(Me.lblCounterDepth, "lblCounterDepth")
        Me.lblCounterDepth.Name = "lblCounterDepth"
        '
        'ComboCounterDiameter
        '
        Me.ComboCounterDiameter.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCounterDiameter, "ComboCounterDiameter")
        Me.ComboCounterDiameter.Name = "ComboCounterDiameter"
        '
        'lblCouterDiam
        '
        resources.ApplyResources(Me.lblCouterDiam, "lblCouterDiam")
        Me.lblCouterDiam.Name = "lblCouterDiam"
        '
        'GroupData
        '
        Me.GroupData.Controls.Add(Me.lblThreadPerInch)
        Me.GroupData.Controls.Add(Me.ComboPitch)
        Me.GroupData.Controls.Add(Me.lblDReal)
        Me.GroupData.Controls.Add(Me.ToggleDrillParts)
        Me.GroupData.Controls.Add(Me.ComboDrillParts)
        Me.GroupData.Controls.Add(Me.lblDrillParts)
        Me.GroupData.Controls.Add(Me.lblG)
        Me.GroupData.Controls.Add(Me.ToggleApplyTaper)
        Me.GroupData.Controls.Add(Me.ToggleBottomFlat)
        Me.GroupData.Controls.Add(Me.ToggleThrough)
        Me.GroupData.Controls.Add(Me.lblTaperAngle)
        Me.GroupData.Controls.Add(Me.lblBottom)
        Me.GroupData.Controls.Add(Me.lblLength)
        Me.GroupData.Controls.Add(Me.ComboTaperAngle)
        Me.GroupData.Controls.Add(Me.ComboBottomAngle)
        Me.GroupData.Controls.Add(Me.ComboLength)
        Me.GroupData.Controls.Add(Me.ComboSTDDim)
        Me.GroupData.Controls.Add(Me.ComboToll)
        Me.GroupData.Controls.Add(Me.comboGasDim)
        Me.GroupData.Controls.Add(Me.lblA)
        Me.GroupData.Controls.Add(Me.lblL)
        Me.GroupData.Controls.Add(Me.lblDiam)
        Me.GroupData.Controls.Add(Me.ToggleGas)
        Me.GroupData.Controls.Add(Me.ToggleToll)
        Me.GroupData.Controls.Add(Me.lblActualD)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'lblThreadPerInch
        '
        resources.ApplyResources(Me.lblThreadPerInch, "lblThreadPerInch")
        Me.lblThreadPerInch.Name = "lblThreadPerInch"
        '
        'ComboPitch
        '
        Me.ComboPitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPitch.FormattingEnabled = True
        resources.ApplyResources(Me.ComboPitch, "ComboPitch")
        Me.ComboPitch.Name = "ComboPitch"
        '
        'lblDReal
        '
        resources.ApplyResources(Me.lblDReal, "lblDReal")
        Me.lblDReal.Name = "lblDReal"
        '
        'ToggleDrillParts
        '
        resources.ApplyResources(Me.ToggleDrillParts, "ToggleDrillParts")
        Me.ToggleDrillParts.Name = "ToggleDrillParts"
        Me.ToggleDrillParts.UseVisualStyleBackColor = True
        '
        'ComboDrillParts
        '
        Me.ComboDrillParts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDrillParts.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDrillParts, "ComboDrillParts")
        Me.ComboDrillParts.Name = "ComboDrillParts"
        '
        'lblDrillParts
        '
        resources.ApplyResources(Me.lblDrillParts, "lblDrillParts")
        Me.lblDrillParts.Name = "lblDrillParts"
        '
        'lblG
        '
        resources.ApplyResources(Me.lblG, "lblG")
        Me.lblG.Name = "lblG"
        '
        'ToggleApplyTaper
        '
        resources.ApplyResources(Me.ToggleApplyTaper, "ToggleApplyTaper")
        Me.ToggleApplyTaper.Name = "ToggleApplyTaper"
        Me.ToggleApplyTaper.UseVisualStyleBackColor = True
        '
        'ToggleBottomFlat
        '
        resources.ApplyResources(Me.ToggleBottomFlat, "ToggleBottomFlat")
        Me.ToggleBottomFlat.Name = "ToggleBottomFlat"
        Me.ToggleBottomFlat.UseVisualStyleBackColor = True
        '
        'ToggleThrough
        '
        resources.ApplyResources(Me.ToggleThrough, "ToggleThrough")
        Me.ToggleThrough.Name = "ToggleThrough"
        Me.ToggleThrough.UseVisualStyleBackColor = True
        '
        'lblTaperAngle
        '
        resources.ApplyResources(Me.lblTaperAngle, "lblTaperAngle")
        Me.lblTaperAngle.Name = "lblTaperAngle"
        '
        'lblBottom
        '
        resources.ApplyResources(Me.lblBottom, "lblBottom")
        Me.lblBottom.Name = "lblBottom"
        '
        'lblLength
        '
        resources.ApplyResources(Me.lblLength, "lblLength")
        Me.lblLength.Name = "lblLength"
        '
        'ComboTaperAngle
        '
        Me.ComboTaperAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboTaperAngle, "ComboTaperAngle")
        Me.ComboTaperAngle.FormattingEnabled = True
        Me.ComboTaperAngle.Items.AddRange(New Object() {resources.GetString("ComboTaperAngle.Items"), resources.GetString("ComboTaperAngle.Items1"), resources.GetString("ComboTaperAngle.Items2"), resources.GetString("ComboTaperAngle.Items3"), resources.GetString("ComboTaperAngle.Items4"), resources.GetString("ComboTaperAngle.Items5"), resources.GetString("ComboTaperAngle.Items6")})
        Me.ComboTaperAngle.Name = "ComboTaperAngle"
        '
        'ComboBottomAngle
        '
        Me.ComboBottomAngle.FormattingEnabled = True
        Me.ComboBottomAngle.Items.AddRange(New Object() {resources.GetString("ComboBottomAngle.Items"), resources.GetString("ComboBottomAngle.Items1"), resources.GetString("ComboBottomAngle.Items2"), resources.GetString("ComboBottomAngle.Items3"), resources.GetString("ComboBottomAngle.Items4"), resources.GetString("ComboBottomAngle.Items5")})
        resources.ApplyResources(Me.ComboBottomAngle, "ComboBottomAngle")
        Me.ComboBottomAngle.Name = "ComboBottomAngle"
        '
        'ComboLength
        '
        Me.ComboLength.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLength, "ComboLength")
        Me.ComboLength.Name = "ComboLength"
        '
        'ComboSTDDim
        '
        Me.ComboSTDDim.DropDownWidth = 76
        Me.ComboSTDDim.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSTDDim, "ComboSTDDim")
        Me.ComboSTDDim.Name = "ComboSTDDim"
        '
        'ComboToll
        '
        Me.ComboToll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboToll.FormattingEnabled = True
        Me.ComboToll.Items.AddRange(New Object() {resources.GetString("ComboToll.Items"), resources.GetString("ComboToll.Items1"), resources.GetString("ComboToll.Items2")})
        resources.ApplyResources(Me.ComboToll, "ComboToll")
        Me.ComboToll.Name = "ComboToll"
        '
        'comboGasDim
        '
        Me.comboGasDim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboGasDim.FormattingEnabled = True
        resources.ApplyResources(Me.comboGasDim, "comboGasDim")
        Me.comboGasDim.Name = "comboGasDim"
        '
        'lblA
        '
        resources.ApplyResources(Me.lblA, "lblA")
        Me.lblA.Name = "lblA"
        '
        'lblL
        '
        resources.ApplyResources(Me.lblL, "lblL")
        Me.lblL.Name = "lblL"
        '
        'lblDiam
        '
        resources.ApplyResources(Me.lblDiam, "lblDiam")
        Me.lblDiam.Name = "lblDiam"
        '
        'ToggleGas
        '
        resources.ApplyResources(Me.ToggleGas, "ToggleGas")
        Me.ToggleGas.Name = "ToggleGas"
        Me.ToggleGas.UseVisualStyleBackColor = True
        '
        'ToggleToll
        '
        resources.ApplyResources(Me.ToggleToll, "ToggleToll")
        Me.ToggleToll.Name = "ToggleToll"
        Me.ToggleToll.UseVisualStyleBackColor = True
        '
        'lblActualD
        '
        resources.ApplyResources(Me.lblActualD, "lblActualD")
        Me.lblActualD.Name = "lblActualD"
        '
        'OptHoleCDrill
        '
        resources.ApplyResources(Me.OptHoleCDrill, "OptHoleCDrill")
        Me.OptHoleCDrill.FlatAppearance.BorderSize = 0
        Me.OptHoleCDrill.ImageList = Me.ImageListCBoreSinkHoles
        Me.OptHoleCDrill.Name = "OptHoleCDrill"
        Me.OptHoleCDrill.UseVisualStyleBackColor = True
        '
        'ImageListCBoreSinkHoles
        '
        Me.ImageListCBoreSinkHoles.ImageStream = CType(resources.GetObject("ImageListCBoreSinkHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCBoreSinkHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(0, "A foro incas svas.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(1, "B foro incas svas pass.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(2, "C foro incas svas punta.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(3, "D foro incas svas fil.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(4, "E foro incas svas fil pass.ico")
        Me.ImageListCBoreSinkHoles.Images.SetKeyName(5, "F foro incas svas fil punta.ico")
        '
        'OptHoleCSink
        '
        resources.ApplyResources(Me.OptHoleCSink, "OptHoleCSink")
        Me.OptHoleCSink.FlatAppearance.BorderSize = 0
        Me.OptHoleCSink.ImageList = Me.ImageListCSinkHoles
        Me.OptHoleCSink.Name = "OptHoleCSink"
        Me.OptHoleCSink.UseVisualStyleBackColor = True
        '
        'ImageListCSinkHoles
        '
        Me.ImageListCSinkHoles.ImageStream = CType(resources.GetObject("ImageListCSinkHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCSinkHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCSinkHoles.Images.SetKeyName(0, "A foro svas.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(1, "B foro svas pass.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(2, "C foro svas punta.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(3, "D foro svas fil.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(4, "E foro svas fil pass.ico")
        Me.ImageListCSinkHoles.Images.SetKeyName(5, "F foro svas fil punta.ico")
        '
        'OptHoleCBore
        '
        resources.ApplyResources(Me.OptHoleCBore, "OptHoleCBore")
        Me.OptHoleCBore.FlatAppearance.BorderSize = 0
        Me.OptHoleCBore.ImageList = Me.ImageListCBoreHoles
        Me.OptHoleCBore.Name = "OptHoleCBore"
        Me.OptHoleCBore.UseVisualStyleBackColor = True
        '
        'ImageListCBoreHoles
        '
        Me.ImageListCBoreHoles.ImageStream = CType(resources.GetObject("ImageListCBoreHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListCBoreHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListCBoreHoles.Images.SetKeyName(0, "A foro incas.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(1, "B foro incas pass.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(2, "C foro incas punta.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(3, "D foro incas fil.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(4, "E foro incas fil pass.ico")
        Me.ImageListCBoreHoles.Images.SetKeyName(5, "F foro incas fil punta.ico")
        '
        'OptHoleSimple
        '
        resources.ApplyResources(Me.OptHoleSimple, "OptHoleSimple")
        Me.OptHoleSimple.Checked = True
        Me.OptHoleSimple.FlatAppearance.BorderSize = 0
        Me.OptHoleSimple.ImageList = Me.ImageListSimpleHoles
        Me.OptHoleSimple.Name = "OptHoleSimple"
        Me.OptHoleSimple.TabStop = True
        Me.OptHoleSimple.UseVisualStyleBackColor = True
        '
        'ImageListSimpleHoles
        '
        Me.ImageListSimpleHoles.ImageStream = CType(resources.GetObject("ImageListSimpleHoles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSimpleHoles.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSimpleHoles.Images.SetKeyName(0, "A foro simple.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(1, "B foro pass.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(2, "C foro punta.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(3, "D foro fil.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(4, "E foro fil pass.ico")
        Me.ImageListSimpleHoles.Images.SetKeyName(5, "F foro fil punta.ico")
        '
        'btnBigDialog
        '
        Me.btnBigDialog.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnBigDialog, "btnBigDialog")
        Me.btnBigDialog.Name = "btnBigDialog"
        UltraToolTipInfo24.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo24, "UltraToolTipInfo6")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnBigDialog, UltraToolTipInfo24)
        Me.btnBigDialog.UseVisualStyleBackColor = True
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
        'TabType
        '
        Me.TabType.Controls.Add(Me.TabSimple)
        Me.TabType.Controls.Add(Me.TabThread)
        resources.ApplyResources(Me.TabType, "TabType")
        Me.TabType.Name = "TabType"
        Me.TabType.SelectedIndex = 0
        '
        'TabSimple
        '
        resources.ApplyResources(Me.TabSimple, "TabSimple")
        Me.TabSimple.Name = "TabSimple"
        Me.TabSimple.UseVisualStyleBackColor = True
        '
        'TabThread
        '
        resources.ApplyResources(Me.TabThread, "TabThread")
        Me.TabThread.Name = "TabThread"
        Me.TabThread.UseVisualStyleBackColor = True
        '
        'ImageListHead
        '
        Me.ImageListHead.ImageStream = CType(resources.GetObject("ImageListHead.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListHead.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListHead.Images.SetKeyName(0, "TestaIncass.ico")
        Me.ImageListHead.Images.SetKeyName(1, "TestaIncassSva.ico")
        Me.ImageListHead.Images.SetKeyName(2, "TestaSvasata.ico")
        Me.ImageListHead.Images.SetKeyName(3, "TestaSvasata1.ico")
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'PanelLicExpired
        '
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Name = "PanelLicExpired"
        '
        'lblLicExpired
        '
        resources.ApplyResources(Me.lblLicExpired, "lblLicExpired")
        Me.lblLicExpired.Name = "lblLicExpired"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.Warning16
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.AlwaysBlink
        Me.ErrorProvider.ContainerControl = Me
        '
        'ErrCBore
        '
        Me.ErrCBore.ContainerControl = Me
        resources.ApplyResources(Me.ErrCBore, "ErrCBore")
        '
        'dlgHoles
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.PanelHole)
        Me.Controls.Add(Me.PanelTreeView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHoles"
        Me.ShowInTaskbar = False
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelTreeView.ResumeLayout(False)
        CType(Me.TreeViewHoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelHole.ResumeLayout(False)
        Me.PanelHole.PerformLayout()
        Me.GroupSettings.ResumeLayout(False)
        Me.GroupThread.ResumeLayout(False)
        Me.GroupThread.PerformLayout()
        CType(Me.PicThreadPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupCounter.ResumeLayout(False)
        Me.GroupCounter.PerformLayout()
        CType(Me.PicCountertPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.TabType.ResumeLayout(False)
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrCBore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
