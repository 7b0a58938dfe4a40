<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgORings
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgORings))
        Appearance2 = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnOringShaft = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.ImgListOrings = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupContainerShaft = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupShaft = New System.Windows.Forms.GroupBox()
        Me.OptOring1 = New System.Windows.Forms.RadioButton()
        Me.OptOring2 = New System.Windows.Forms.RadioButton()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.dropBtnOringHole = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerHole = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupHole = New System.Windows.Forms.GroupBox()
        Me.OptOring3 = New System.Windows.Forms.RadioButton()
        Me.OptOring4 = New System.Windows.Forms.RadioButton()
        Me.OptOring6 = New System.Windows.Forms.RadioButton()
        Me.OptOring5 = New System.Windows.Forms.RadioButton()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.ComboCode = New System.Windows.Forms.ComboBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.ComboHollowMode = New System.Windows.Forms.ComboBox()
        Me.ComboDiamTorus = New System.Windows.Forms.ComboBox()
        Me.ComboDiamShaft = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.lblHollowMode = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblTorus = New System.Windows.Forms.Label()
        Me.lblDiamShaft = New System.Windows.Forms.Label()
        Me.lblNorme = New System.Windows.Forms.Label()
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
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.TabTypes = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupShaft.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupHole.SuspendLayout()
        Me.GroupData.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabTypes.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.dropBtnOringShaft)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'dropBtnOringShaft
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackColor2 = System.Drawing.Color.Transparent
        Appearance1.Image = "oring1.ico"
        Me.dropBtnOringShaft.Appearance = Appearance1
        Me.dropBtnOringShaft.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.dropBtnOringShaft.ImageList = Me.ImgListOrings
        Me.dropBtnOringShaft.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnOringShaft, "dropBtnOringShaft")
        Me.dropBtnOringShaft.Name = "dropBtnOringShaft"
        Me.dropBtnOringShaft.PopupItemKey = "GroupComp"
        Me.dropBtnOringShaft.PopupItemProvider = Me.PopupContainerShaft
        Me.dropBtnOringShaft.ShowOutline = False
        Me.dropBtnOringShaft.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnOringShaft.Tag = "1"
        Me.dropBtnOringShaft.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ImgListOrings
        '
        Me.ImgListOrings.ImageStream = CType(resources.GetObject("ImgListOrings.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListOrings.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListOrings.Images.SetKeyName(0, "oring2.ico")
        Me.ImgListOrings.Images.SetKeyName(1, "oring4.ico")
        Me.ImgListOrings.Images.SetKeyName(2, "oring6.ico")
        Me.ImgListOrings.Images.SetKeyName(3, "oring1.ico")
        Me.ImgListOrings.Images.SetKeyName(4, "oring3.ico")
        Me.ImgListOrings.Images.SetKeyName(5, "oring5.ico")
        '
        'PopupContainerShaft
        '
        Me.PopupContainerShaft.PopupControl = Me.GroupShaft
        '
        'GroupShaft
        '
        Me.GroupShaft.Controls.Add(Me.OptOring1)
        Me.GroupShaft.Controls.Add(Me.OptOring2)
        resources.ApplyResources(Me.GroupShaft, "GroupShaft")
        Me.GroupShaft.Name = "GroupShaft"
        Me.GroupShaft.TabStop = False
        '
        'OptOring1
        '
        resources.ApplyResources(Me.OptOring1, "OptOring1")
        Me.OptOring1.FlatAppearance.BorderSize = 0
        Me.OptOring1.ImageList = Me.ImgListOrings
        Me.OptOring1.Name = "OptOring1"
        Me.OptOring1.Tag = "1"
        Me.OptOring1.UseVisualStyleBackColor = True
        '
        'OptOring2
        '
        resources.ApplyResources(Me.OptOring2, "OptOring2")
        Me.OptOring2.FlatAppearance.BorderSize = 0
        Me.OptOring2.ImageList = Me.ImgListOrings
        Me.OptOring2.Name = "OptOring2"
        Me.OptOring2.Tag = "2"
        Me.OptOring2.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.dropBtnOringHole)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'dropBtnOringHole
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackColor2 = System.Drawing.Color.Transparent
        Appearance2.Image = "oring1.ico"
        Me.dropBtnOringHole.Appearance = Appearance2
        Me.dropBtnOringHole.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless
        Me.dropBtnOringHole.ImageList = Me.ImgListOrings
        Me.dropBtnOringHole.ImageSize = New System.Drawing.Size(43, 43)
        resources.ApplyResources(Me.dropBtnOringHole, "dropBtnOringHole")
        Me.dropBtnOringHole.Name = "dropBtnOringHole"
        Me.dropBtnOringHole.PopupItemKey = "GroupHole"
        Me.dropBtnOringHole.PopupItemProvider = Me.PopupContainerHole
        Me.dropBtnOringHole.ShowOutline = False
        Me.dropBtnOringHole.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly
        Me.dropBtnOringHole.Tag = "1"
        Me.dropBtnOringHole.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainerHole
        '
        Me.PopupContainerHole.PopupControl = Me.GroupHole
        '
        'GroupHole
        '
        Me.GroupHole.Controls.Add(Me.OptOring3)
        Me.GroupHole.Controls.Add(Me.OptOring4)
        resources.ApplyResources(Me.GroupHole, "GroupHole")
        Me.GroupHole.Name = "GroupHole"
        Me.GroupHole.TabStop = False
        '
        'OptOring3
        '
        resources.ApplyResources(Me.OptOring3, "OptOring3")
        Me.OptOring3.FlatAppearance.BorderSize = 0
        Me.OptOring3.ImageList = Me.ImgListOrings
        Me.OptOring3.Name = "OptOring3"
        Me.OptOring3.Tag = "3"
        Me.OptOring3.UseVisualStyleBackColor = True
        '
        'OptOring4
        '
        resources.ApplyResources(Me.OptOring4, "OptOring4")
        Me.OptOring4.FlatAppearance.BorderSize = 0
        Me.OptOring4.ImageList = Me.ImgListOrings
        Me.OptOring4.Name = "OptOring4"
        Me.OptOring4.Tag = "4"
        Me.OptOring4.UseVisualStyleBackColor = True
        '
        'OptOring6
        '
        resources.ApplyResources(Me.OptOring6, "OptOring6")
        Me.OptOring6.FlatAppearance.BorderSize = 0
        Me.OptOring6.ImageList = Me.ImgListOrings
        Me.OptOring6.Name = "OptOring6"
        Me.OptOring6.Tag = "6"
        Me.OptOring6.UseVisualStyleBackColor = True
        '
        'OptOring5
        '
        resources.ApplyResources(Me.OptOring5, "OptOring5")
        Me.OptOring5.FlatAppearance.BorderSize = 0
        Me.OptOring5.ImageList = Me.ImgListOrings
        Me.OptOring5.Name = "OptOring5"
        Me.OptOring5.Tag = "5"
        Me.OptOring5.UseVisualStyleBackColor = True
        '
        'ComboNorma
        '
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.Name = "ComboNorma"
        '
        'GroupData
        '
        Me.GroupData.Controls.Add(Me.ComboCode)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboMaterial)
        Me.GroupData.Controls.Add(Me.ComboHollowMode)
        Me.GroupData.Controls.Add(Me.ComboDiamTorus)
        Me.GroupData.Controls.Add(Me.ComboDiamShaft)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblMaterial)
        Me.GroupData.Controls.Add(Me.lblHollowMode)
        Me.GroupData.Controls.Add(Me.lblCode)
        Me.GroupData.Controls.Add(Me.lblTorus)
        Me.GroupData.Controls.Add(Me.lblDiamShaft)
        Me.GroupData.Controls.Add(Me.lblNorme)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'ComboCode
        '
        Me.ComboCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCode, "ComboCode")
        Me.ComboCode.Name = "ComboCode"
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToggleAuto.UseVisualStyleBackColor = True
        '
        'ComboMaterial
        '
        Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
        Me.ComboMaterial.Name = "ComboMaterial"
        '
        'ComboHollowMode
        '
        Me.ComboHollowMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboHollowMode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboHollowMode, "ComboHollowMode")
        Me.ComboHollowMode.Name = "ComboHollowMode"
        '
        'ComboDiamTorus
        '
        Me.ComboDiamTorus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamTorus.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDiamTorus, "ComboDiamTorus")
        Me.ComboDiamTorus.Name = "ComboDiamTorus"
        '
        'ComboDiamShaft
        '
        Me.ComboDiamShaft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamShaft.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDiamShaft, "ComboDiamShaft")
        Me.ComboDiamShaft.Name = "ComboDiamShaft"
        '
        'ComboNormative
        '
        Me.ComboNormative.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNormative.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNormative, "ComboNormative")
        Me.ComboNormative.Name = "ComboNormative"
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        '
        'lblHollowMode
        '
        resources.ApplyResources(Me.lblHollowMode, "lblHollowMode")
        Me.lblHollowMode.Name = "lblHollowMode"
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        '
        'lblTorus
        '
        resources.ApplyResources(Me.lblTorus, "lblTorus")
        Me.lblTorus.Name = "lblTorus"
        '
        'lblDiamShaft
        '
        resources.ApplyResources(Me.lblDiamShaft, "lblDiamShaft")
        Me.lblDiamShaft.Name = "lblDiamShaft"
        '
        'lblNorme
        '
        resources.ApplyResources(Me.lblNorme, "lblNorme")
        Me.lblNorme.Name = "lblNorme"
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
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusLabelDatFile})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        '
        'StatusLabel
        '
        Me.StatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabel.Image = My.Resources.Resources.EditTable
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'StatusLabelDatFile
        '
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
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
        'PanelLicExpired
        '
        Me.PanelLicExpired.Controls.Add(Me.Label2)
        Me.PanelLicExpired.Controls.Add(Me.lblLicExpired)
        Me.PanelLicExpired.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.PanelLicExpired, "PanelLicExpired")
        Me.PanelLicExpired.Name = "PanelLicExpired"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblLicExpired
        '
        resources.ApplyResources(Me.lblLicExpired, "lblLicExpired")
        Me.lblLicExpired.Name = "lblLicExpired"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.Resources.Warning48
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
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
        'TabTypes
        '
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.TabTypes.ClientAreaAppearance = Appearance3
        Me.TabTypes.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl1)
        Me.TabTypes.Controls.Add(Me.UltraTabPageControl2)
        resources.ApplyResources(Me.TabTypes, "TabTypes")
        Me.TabTypes.Name = "TabTypes"
        Me.TabTypes.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab9.TabPage = Me.UltraTabPageControl1
        UltraTab10.TabPage = Me.UltraTabPageControl2
        Me.TabTypes.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab9, UltraTab10})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'UltraTabPageControl3
        '
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'UltraTabPageControl4
        '
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'UltraTabPageControl5
        '
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'dlgORings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OptOring5)
        Me.Controls.Add(Me.OptOring6)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.GroupHole)
        Me.Controls.Add(Me.GroupShaft)
        Me.Controls.Add(Me.TabTypes)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgORings"
        Me.ShowInTaskbar = False
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupShaft.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.GroupHole.ResumeLayout(False)
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabTypes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents OptOring6 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOring5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOring4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOring3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOring2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptOring1 As System.Windows.Forms.RadioButton
    Friend WithEvents dropBtnOringShaft As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents ComboHollowMode As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDiamShaft As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents lblHollowMode As System.Windows.Forms.Label
    Friend WithEvents lblDiamShaft As System.Windows.Forms.Label
    Friend WithEvents lblNorme As System.Windows.Forms.Label
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtBOMPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TogglePNPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PopupContainerShaft As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents ComboDiamTorus As System.Windows.Forms.ComboBox
    Friend WithEvents lblTorus As System.Windows.Forms.Label
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents TogglePartNameUsingDescr As System.Windows.Forms.CheckBox
    Friend WithEvents TabTypes As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents dropBtnOringHole As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents GroupShaft As GroupBox
    Friend WithEvents GroupHole As GroupBox
    Friend WithEvents PopupContainerHole As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents ImgListOrings As ImageList
    Friend WithEvents ComboCode As ComboBox
    Friend WithEvents StatusLabelDatFile As ToolStripStatusLabel
    Friend WithEvents ComboCustomTitles As ComboBox
    Friend WithEvents ComboCustomValues As ComboBox
    Friend WithEvents GridCustom As DataGridView
    Friend WithEvents ToggleTriBall As CheckBox
End Class
