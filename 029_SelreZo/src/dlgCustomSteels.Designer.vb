Partial Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCustomSteels))
        Dim UltraToolTipInfo4 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Calculate Length of the Steel", Infragistics.Win.ToolTipImage.Info, "SelreZo", Infragistics.Win.DefaultableBoolean.[Default])
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Enable/Disable Triball closing the dialog", Infragistics.Win.ToolTipImage.[Default], "TriBall State", Infragistics.Win.DefaultableBoolean.[True])
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("Set the parameter for cut ends", Infragistics.Win.ToolTipImage.Info, "Steel Cut Settings", Infragistics.Win.DefaultableBoolean.[Default])
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraToolTipInfo3 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.Info, "", Infragistics.Win.DefaultableBoolean.[Default])
        Me.ComboGroup = New System.Windows.Forms.ComboBox()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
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
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboRound = New System.Windows.Forms.ComboBox()
        Me.btnCalcLen = New System.Windows.Forms.Button()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.lblLen = New System.Windows.Forms.Label()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.dropBtnEnds = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerEnds = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupEnds = New System.Windows.Forms.GroupBox()
        Me.ToggleEnds = New System.Windows.Forms.CheckBox()
        Me.OptPosTop = New System.Windows.Forms.RadioButton()
        Me.OptPosLat = New System.Windows.Forms.RadioButton()
        Me.btnRot2 = New System.Windows.Forms.Button()
        Me.btnRot1 = New System.Windows.Forms.Button()
        Me.lblAngleE = New System.Windows.Forms.Label()
        Me.lblAngleS = New System.Windows.Forms.Label()
        Me.txtAngleEnd = New System.Windows.Forms.TextBox()
        Me.txtAngleStart = New System.Windows.Forms.TextBox()
        Me.ComboOrientEnd = New System.Windows.Forms.ComboBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
        Me.ToggleEndSection = New System.Windows.Forms.CheckBox()
        Me.ComboOrientStart = New System.Windows.Forms.ComboBox()
        Me.ToggleStartSection = New System.Windows.Forms.CheckBox()
        Me.ToggleCreateJTAttach = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.UltraListViewSteels = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.dropBtnSteels = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerSteels = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.ComboElement = New System.Windows.Forms.ComboBox()
        Me.ToolView = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownView = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsListDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListTiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboIShapeActive = New System.Windows.Forms.ComboBox()
        Me.tsApplyConfig = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsApplyConfPart = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsApplyConfAss = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsApplyConfScene = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnTop2 = New System.Windows.Forms.Button()
        Me.BtnTop1 = New System.Windows.Forms.Button()
        Me.btnTop = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupData.SuspendLayout()
        Me.GroupEnds.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraListViewSteels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolView.SuspendLayout()
        Me.tsApplyConfig.SuspendLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboGroup
        '
        Me.ComboGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboGroup.FormattingEnabled = True
        resources.ApplyResources(Me.ComboGroup, "ComboGroup")
        Me.ComboGroup.Name = "ComboGroup"
        '
        'StatusStrip
        '
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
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
        Me.TabPageBOM.BackColor = System.Drawing.SystemColors.ButtonFace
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
        Me.TogglePartNameUsingDescr.BackColor = System.Drawing.Color.Transparent
        Me.TogglePartNameUsingDescr.Name = "TogglePartNameUsingDescr"
        Me.TogglePartNameUsingDescr.UseVisualStyleBackColor = False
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
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Name = "lblDescription"
        '
        'lblPN
        '
        resources.ApplyResources(Me.lblPN, "lblPN")
        Me.lblPN.BackColor = System.Drawing.Color.Transparent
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
        Me.ToggleBOM.BackColor = System.Drawing.Color.Transparent
        Me.ToggleBOM.Name = "ToggleBOM"
        Me.ToggleBOM.UseVisualStyleBackColor = False
        '
        'TogglePNPrefix
        '
        resources.ApplyResources(Me.TogglePNPrefix, "TogglePNPrefix")
        Me.TogglePNPrefix.BackColor = System.Drawing.Color.Transparent
        Me.TogglePNPrefix.Name = "TogglePNPrefix"
        Me.TogglePNPrefix.UseVisualStyleBackColor = False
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
        'GroupData
        '
        Me.GroupData.Controls.Add(Me.Label3)
        Me.GroupData.Controls.Add(Me.ComboRound)
        Me.GroupData.Controls.Add(Me.btnCalcLen)
        Me.GroupData.Controls.Add(Me.txtLength)
        Me.GroupData.Controls.Add(Me.ComboMaterial)
        Me.GroupData.Controls.Add(Me.lblLen)
        Me.GroupData.Controls.Add(Me.lblMaterial)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboRound
        '
        Me.ComboRound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRound.FormattingEnabled = True
        Me.ComboRound.Items.AddRange(New Object() {resources.GetString("ComboRound.Items"), resources.GetString("ComboRound.Items1"), resources.GetString("ComboRound.Items2"), resources.GetString("ComboRound.Items3"), resources.GetString("ComboRound.Items4"), resources.GetString("ComboRound.Items5"), resources.GetString("ComboRound.Items6"), resources.GetString("ComboRound.Items7")})
        resources.ApplyResources(Me.ComboRound, "ComboRound")
        Me.ComboRound.Name = "ComboRound"
        '
        'btnCalcLen
        '
        Me.btnCalcLen.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCalcLen, "btnCalcLen")
        Me.btnCalcLen.Image = My.Resources.Resources.tb04b_wizard
        Me.btnCalcLen.Name = "btnCalcLen"
        UltraToolTipInfo4.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo4, "UltraToolTipInfo4")
        Me.UltraToolTipManager.SetUltraToolTip(Me.btnCalcLen, UltraToolTipInfo4)
        Me.btnCalcLen.UseVisualStyleBackColor = True
        '
        'txtLength
        '
        resources.ApplyResources(Me.txtLength, "txtLength")
        Me.txtLength.Name = "txtLength"
        '
        'ComboMaterial
        '
        Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
        Me.ComboMaterial.Name = "ComboMaterial"
        '
        'lblLen
        '
        resources.ApplyResources(Me.lblLen, "lblLen")
        Me.lblLen.Name = "lblLen"
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        '
        'UltraToolTipManager
        '
        Me.UltraToolTipManager.ContainingControl = Me
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        UltraToolTipInfo2.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        resources.ApplyResources(UltraToolTipInfo2, "UltraToolTipInfo2")
        Me.UltraToolTipManager.SetUltraToolTip(Me.ToggleTriBall, UltraToolTipInfo2)
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'dropBtnEnds
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackColor2 = System.Drawing.Color.Transparent
        Appearance2.ImageBackground = My.Resources.Resources.EndCut
        Me.dropBtnEnds.Appearance = Appearance2
        Me.dropBtnEnds.ButtonStyle = Infragistics.Win.UIElementButtonStyle.PopupSoftBorderless
        Me.dropBtnEnds.ImageSize = New System.Drawing.Size(60, 41)
        resources.ApplyResources(Me.dropBtnEnds, "dropBtnEnds")
        Me.dropBtnEnds.Name = "dropBtnEnds"
        Me.dropBtnEnds.PopupItemKey = "GroupEnds"
        Me.dropBtnEnds.PopupItemProvider = Me.PopupContainerEnds
        Me.dropBtnEnds.ShowOutline = False
        Me.dropBtnEnds.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnEnds.Tag = "1"
        UltraToolTipInfo1.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        resources.ApplyResources(UltraToolTipInfo1, "UltraToolTipInfo1")
        Me.UltraToolTipManager.SetUltraToolTip(Me.dropBtnEnds, UltraToolTipInfo1)
        Me.dropBtnEnds.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerEnds
        '
        Me.PopupContainerEnds.PopupControl = Me.GroupEnds
        '
        'GroupEnds
        '
        Me.GroupEnds.Controls.Add(Me.ToggleEnds)
        Me.GroupEnds.Controls.Add(Me.OptPosTop)
        Me.GroupEnds.Controls.Add(Me.OptPosLat)
        Me.GroupEnds.Controls.Add(Me.btnRot2)
        Me.GroupEnds.Controls.Add(Me.btnRot1)
        Me.GroupEnds.Controls.Add(Me.lblAngleE)
        Me.GroupEnds.Controls.Add(Me.lblAngleS)
        Me.GroupEnds.Controls.Add(Me.txtAngleEnd)
        Me.GroupEnds.Controls.Add(Me.txtAngleStart)
        Me.GroupEnds.Controls.Add(Me.ComboOrientEnd)
        Me.GroupEnds.Controls.Add(Me.ToggleAuthored)
        Me.GroupEnds.Controls.Add(Me.ToggleEndSection)
        Me.GroupEnds.Controls.Add(Me.ComboOrientStart)
        Me.GroupEnds.Controls.Add(Me.ToggleStartSection)
        resources.ApplyResources(Me.GroupEnds, "GroupEnds")
        Me.GroupEnds.Name = "GroupEnds"
        Me.GroupEnds.TabStop = False
        '
        'ToggleEnds
        '
        resources.ApplyResources(Me.ToggleEnds, "ToggleEnds")
        Me.ToggleEnds.FlatAppearance.BorderSize = 0
        Me.ToggleEnds.Name = "ToggleEnds"
        Me.ToggleEnds.UseVisualStyleBackColor = True
        '
        'OptPosTop
        '
        resources.ApplyResources(Me.OptPosTop, "OptPosTop")
        Me.OptPosTop.FlatAppearance.BorderSize = 0
        Me.OptPosTop.Name = "OptPosTop"
        Me.OptPosTop.Tag = "0"
        Me.OptPosTop.UseVisualStyleBackColor = True
        '
        'OptPosLat
        '
        resources.ApplyResources(Me.OptPosLat, "OptPosLat")
        Me.OptPosLat.Checked = True
        Me.OptPosLat.FlatAppearance.BorderSize = 0
        Me.OptPosLat.Name = "OptPosLat"
        Me.OptPosLat.TabStop = True
        Me.OptPosLat.Tag = "0"
        Me.OptPosLat.UseVisualStyleBackColor = True
        '
        'btnRot2
        '
        resources.ApplyResources(Me.btnRot2, "btnRot2")
        Me.btnRot2.FlatAppearance.BorderSize = 0
        Me.btnRot2.Name = "btnRot2"
        Me.btnRot2.UseVisualStyleBackColor = True
        '
        'btnRot1
        '
        resources.ApplyResources(Me.btnRot1, "btnRot1")
        Me.btnRot1.FlatAppearance.BorderSize = 0
        Me.btnRot1.Name = "btnRot1"
        Me.btnRot1.UseVisualStyleBackColor = True
        '
        'lblAngleE
        '
        resources.ApplyResources(Me.lblAngleE, "lblAngleE")
        Me.lblAngleE.Name = "lblAngleE"
        '
        'lblAngleS
        '
        resources.ApplyResources(Me.lblAngleS, "lblAngleS")
        Me.lblAngleS.Name = "lblAngleS"
        '
        'txtAngleEnd
        '
        resources.ApplyResources(Me.txtAngleEnd, "txtAngleEnd")
        Me.txtAngleEnd.Name = "txtAngleEnd"
        '
        'txtAngleStart
        '
        resources.ApplyResources(Me.txtAngleStart, "txtAngleStart")
        Me.txtAngleStart.Name = "txtAngleStart"
        '
        'ComboOrientEnd
        '
        Me.ComboOrientEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboOrientEnd, "ComboOrientEnd")
        Me.ComboOrientEnd.FormattingEnabled = True
        Me.ComboOrientEnd.Name = "ComboOrientEnd"
        '
        'ToggleAuthored
        '
        resources.ApplyResources(Me.ToggleAuthored, "ToggleAuthored")
        Me.ToggleAuthored.BackColor = System.Drawing.Color.Transparent
        Me.ToggleAuthored.Checked = True
        Me.ToggleAuthored.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleAuthored.Name = "ToggleAuthored"
        Me.ToggleAuthored.UseVisualStyleBackColor = False
        '
        'ToggleEndSection
        '
        resources.ApplyResources(Me.ToggleEndSection, "ToggleEndSection")
        Me.ToggleEndSection.Name = "ToggleEndSection"
        Me.ToggleEndSection.UseVisualStyleBackColor = True
        '
        'ComboOrientStart
        '
        Me.ComboOrientStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboOrientStart, "ComboOrientStart")
        Me.ComboOrientStart.FormattingEnabled = True
        Me.ComboOrientStart.Name = "ComboOrientStart"
        '
        'ToggleStartSection
        '
        resources.ApplyResources(Me.ToggleStartSection, "ToggleStartSection")
        Me.ToggleStartSection.Name = "ToggleStartSection"
        Me.ToggleStartSection.UseVisualStyleBackColor = True
        '
        'ToggleCreateJTAttach
        '
        resources.ApplyResources(Me.ToggleCreateJTAttach, "ToggleCreateJTAttach")
        Me.ToggleCreateJTAttach.Checked = True
        Me.ToggleCreateJTAttach.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleCreateJTAttach.Name = "ToggleCreateJTAttach"
        Me.ToggleCreateJTAttach.UseVisualStyleBackColor = True
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'UltraListViewSteels
        '
        Appearance5.BackColorAlpha = Infragistics.Win.Alpha.Opaque
        Appearance5.ForegroundAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraListViewSteels.Appearance = Appearance5
        Me.UltraListViewSteels.ItemSettings.HideSelection = False
        Me.UltraListViewSteels.ItemSettings.HotTracking = True
        Appearance6.ForeColor = System.Drawing.Color.Black
        Me.UltraListViewSteels.ItemSettings.SelectedAppearance = Appearance6
        Me.UltraListViewSteels.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.Single
        resources.ApplyResources(Me.UltraListViewSteels, "UltraListViewSteels")
        Me.UltraListViewSteels.Name = "UltraListViewSteels"
        Me.UltraListViewSteels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Thumbnails
        Me.UltraListViewSteels.ViewSettingsIcons.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewSteels.ViewSettingsIcons.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewSteels.ViewSettingsThumbnails.ImageSize = New System.Drawing.Size(65, 43)
        Me.UltraListViewSteels.ViewSettingsThumbnails.Spacing = New System.Drawing.Size(1, 1)
        '
        'dropBtnSteels
        '
        Me.dropBtnSteels.ImageSize = New System.Drawing.Size(0, 0)
        resources.ApplyResources(Me.dropBtnSteels, "dropBtnSteels")
        Me.dropBtnSteels.Name = "dropBtnSteels"
        Me.dropBtnSteels.PopupItemKey = "UltraListViewSteels"
        Me.dropBtnSteels.PopupItemProvider = Me.PopupContainerSteels
        Me.dropBtnSteels.Tag = "1"
        '
        'PopupContainerSteels
        '
        Me.PopupContainerSteels.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.DiagonalResize
        Me.PopupContainerSteels.PopupControl = Me.UltraListViewSteels
        '
        'ComboElement
        '
        Me.ComboElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboElement.FormattingEnabled = True
        resources.ApplyResources(Me.ComboElement, "ComboElement")
        Me.ComboElement.Name = "ComboElement"
        '
        'ToolView
        '
        resources.ApplyResources(Me.ToolView, "ToolView")
        Me.ToolView.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownView})
        Me.ToolView.Name = "ToolView"
        Me.ToolView.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripDropDownView
        '
        Me.ToolStripDropDownView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsListDetails, Me.tsListIcons, Me.tsListTiles})
        Me.ToolStripDropDownView.Image = My.Resources.Resources.attributes_display
        resources.ApplyResources(Me.ToolStripDropDownView, "ToolStripDropDownView")
        Me.ToolStripDropDownView.Name = "ToolStripDropDownView"
        '
        'tsListDetails
        '
        Me.tsListDetails.Image = My.Resources.Resources.application_view_detail
        Me.tsListDetails.Name = "tsListDetails"
        resources.ApplyResources(Me.tsListDetails, "tsListDetails")
        '
        'tsListIcons
        '
        Me.tsListIcons.Image = My.Resources.Resources.application_view_icons
        Me.tsListIcons.Name = "tsListIcons"
        resources.ApplyResources(Me.tsListIcons, "tsListIcons")
        '
        'tsListTiles
        '
        Me.tsListTiles.Image = My.Resources.Resources.application_view_tile
        Me.tsListTiles.Name = "tsListTiles"
        resources.ApplyResources(Me.tsListTiles, "tsListTiles")
        '
        'ComboIShapeActive
        '
        Me.ComboIShapeActive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboIShapeActive.FormattingEnabled = True
        resources.ApplyResources(Me.ComboIShapeActive, "ComboIShapeActive")
        Me.ComboIShapeActive.Name = "ComboIShapeActive"
        '
        'tsApplyConfig
        '
        resources.ApplyResources(Me.tsApplyConfig, "tsApplyConfig")
        Me.tsApplyConfig.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsApplyConfig.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1})
        Me.tsApplyConfig.Name = "tsApplyConfig"
        Me.tsApplyConfig.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsApplyConfPart, Me.tsApplyConfAss, Me.tsApplyConfScene})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.bullet_go
        resources.ApplyResources(Me.ToolStripDropDownButton1, "ToolStripDropDownButton1")
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        '
        'tsApplyConfPart
        '
        Me.tsApplyConfPart.Checked = True
        Me.tsApplyConfPart.CheckOnClick = True
        Me.tsApplyConfPart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsApplyConfPart.Name = "tsApplyConfPart"
        resources.ApplyResources(Me.tsApplyConfPart, "tsApplyConfPart")
        '
        'tsApplyConfAss
        '
        Me.tsApplyConfAss.Name = "tsApplyConfAss"
        resources.ApplyResources(Me.tsApplyConfAss, "tsApplyConfAss")
        '
        'tsApplyConfScene
        '
        Me.tsApplyConfScene.Name = "tsApplyConfScene"
        resources.ApplyResources(Me.tsApplyConfScene, "tsApplyConfScene")
        '
        'btnSettings
        '
        Me.btnSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Image = My.Resources.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.TabStop = False
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnTop2
        '
        Me.btnTop2.Image = My.Resources.Resources.Top2
        resources.ApplyResources(Me.btnTop2, "btnTop2")
        Me.btnTop2.Name = "btnTop2"
        Me.btnTop2.UseVisualStyleBackColor = True
        '
        'BtnTop1
        '
        Me.BtnTop1.Image = My.Resources.Resources.Top1
        resources.ApplyResources(Me.BtnTop1, "BtnTop1")
        Me.BtnTop1.Name = "BtnTop1"
        Me.BtnTop1.UseVisualStyleBackColor = True
        '
        'btnTop
        '
        Me.btnTop.Image = My.Resources.Resources.Top
        resources.ApplyResources(Me.btnTop, "btnTop")
        Me.btnTop.Name = "btnTop"
        Me.btnTop.UseVisualStyleBackColor = True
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
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        '
        'dlgCustomSteels
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.tsApplyConfig)
        Me.Controls.Add(Me.ComboIShapeActive)
        Me.Controls.Add(Me.ComboElement)
        Me.Controls.Add(Me.ToolView)
        Me.Controls.Add(Me.ToggleCreateJTAttach)
        Me.Controls.Add(Me.btnTop2)
        Me.Controls.Add(Me.BtnTop1)
        Me.Controls.Add(Me.btnTop)
        Me.Controls.Add(Me.dropBtnSteels)
        Me.Controls.Add(Me.UltraListViewSteels)
        Me.Controls.Add(Me.dropBtnEnds)
        Me.Controls.Add(Me.GroupEnds)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.ComboGroup)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCustomSteels"
        Me.ShowInTaskbar = False
        UltraToolTipInfo3.ToolTipImage = Infragistics.Win.ToolTipImage.Info
        Me.UltraToolTipManager.SetUltraToolTip(Me, UltraToolTipInfo3)
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.GroupEnds.ResumeLayout(False)
        Me.GroupEnds.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraListViewSteels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolView.ResumeLayout(False)
        Me.ToolView.PerformLayout()
        Me.tsApplyConfig.ResumeLayout(False)
        Me.tsApplyConfig.PerformLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
