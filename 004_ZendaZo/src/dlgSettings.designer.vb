Partial Class dlgSettings
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettings))
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TabApplication = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnUserLibrary = New System.Windows.Forms.Button()
        Me.txtUserLibrary = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.btnFileNumbering = New System.Windows.Forms.Button()
        Me.btnUpdateAppData = New System.Windows.Forms.Button()
        Me.btnUpdateDataFiles = New System.Windows.Forms.Button()
        Me.txtFileNumbering = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnLiveUpdate = New System.Windows.Forms.Button()
        Me.txtLiveUpdate = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ToggleHideAttachmentIcon = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ToggleMultiDialogs = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnResetSetting = New System.Windows.Forms.Button()
        Me.ToggleEnableDocEvents = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ToggleStartAddIn = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtVersionNumber = New System.Windows.Forms.TextBox()
        Me.ToggleLiveUpdate = New System.Windows.Forms.CheckBox()
        Me.txtVersionName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboLanguage = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnArch = New System.Windows.Forms.Button()
        Me.txtArch = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnPreferences = New System.Windows.Forms.Button()
        Me.btnTemplate = New System.Windows.Forms.Button()
        Me.btnNormative = New System.Windows.Forms.Button()
        Me.btnMaterial = New System.Windows.Forms.Button()
        Me.btnLibrary = New System.Windows.Forms.Button()
        Me.btnCatalogs = New System.Windows.Forms.Button()
        Me.btnApplication = New System.Windows.Forms.Button()
        Me.txtPreferences = New System.Windows.Forms.TextBox()
        Me.txtTemplate = New System.Windows.Forms.TextBox()
        Me.txtNormative = New System.Windows.Forms.TextBox()
        Me.txtMaterial = New System.Windows.Forms.TextBox()
        Me.txtLibrary = New System.Windows.Forms.TextBox()
        Me.txtCatalogs = New System.Windows.Forms.TextBox()
        Me.txtApplication = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnDefaultIC = New System.Windows.Forms.Button()
        Me.btnImportIC = New System.Windows.Forms.Button()
        Me.btnExportIC = New System.Windows.Forms.Button()
        Me.btnRestoreIC = New System.Windows.Forms.Button()
        Me.btnBackupIC = New System.Windows.Forms.Button()
        Me.TreeProducts = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageList = New System.Windows.Forms.ImageList()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnApply1 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtStrokeBsplines = New System.Windows.Forms.TextBox()
        Me.ToggleWiteDescrInDrawing = New System.Windows.Forms.CheckBox()
        Me.ToggleWitePNInDrawing = New System.Windows.Forms.CheckBox()
        Me.ToggleSMMaterial = New System.Windows.Forms.CheckBox()
        Me.ToggleSMCode = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ToggleSMThickness = New System.Windows.Forms.CheckBox()
        Me.ToggleWriteFileNameIntoDrawing = New System.Windows.Forms.CheckBox()
        Me.ToggleMaterialSM = New System.Windows.Forms.CheckBox()
        Me.ComboSep = New System.Windows.Forms.ComboBox()
        Me.lblSep2 = New System.Windows.Forms.Label()
        Me.lblSep1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboFaceToDXFFname3 = New System.Windows.Forms.ComboBox()
        Me.ComboFaceToDXFFname2 = New System.Windows.Forms.ComboBox()
        Me.ComboFaceToDXFFname1 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BtnSetExtensions = New System.Windows.Forms.Button()
        Me.btnSetAssociation = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboApplications = New System.Windows.Forms.ComboBox()
        Me.TabApplication.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.TreeProducts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabApplication
        '
        resources.ApplyResources(Me.TabApplication, "TabApplication")
        Me.TabApplication.Controls.Add(Me.TabPage1)
        Me.TabApplication.Controls.Add(Me.TabPage2)
        Me.TabApplication.Controls.Add(Me.TabPage3)
        Me.TabApplication.Name = "TabApplication"
        Me.TabApplication.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.btnUserLibrary)
        Me.TabPage1.Controls.Add(Me.txtUserLibrary)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.btnFileNumbering)
        Me.TabPage1.Controls.Add(Me.btnUpdateAppData)
        Me.TabPage1.Controls.Add(Me.btnUpdateDataFiles)
        Me.TabPage1.Controls.Add(Me.txtFileNumbering)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.btnLiveUpdate)
        Me.TabPage1.Controls.Add(Me.txtLiveUpdate)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.btnArch)
        Me.TabPage1.Controls.Add(Me.txtArch)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.btnPreferences)
        Me.TabPage1.Controls.Add(Me.btnTemplate)
        Me.TabPage1.Controls.Add(Me.btnNormative)
        Me.TabPage1.Controls.Add(Me.btnMaterial)
        Me.TabPage1.Controls.Add(Me.btnLibrary)
        Me.TabPage1.Controls.Add(Me.btnCatalogs)
        Me.TabPage1.Controls.Add(Me.btnApplication)
        Me.TabPage1.Controls.Add(Me.txtPreferences)
        Me.TabPage1.Controls.Add(Me.txtTemplate)
        Me.TabPage1.Controls.Add(Me.txtNormative)
        Me.TabPage1.Controls.Add(Me.txtMaterial)
        Me.TabPage1.Controls.Add(Me.txtLibrary)
        Me.TabPage1.Controls.Add(Me.txtCatalogs)
        Me.TabPage1.Controls.Add(Me.txtApplication)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.btnDefault)
        Me.TabPage1.Controls.Add(Me.btnImport)
        Me.TabPage1.Controls.Add(Me.btnExport)
        Me.TabPage1.Controls.Add(Me.btnApply)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'btnUserLibrary
        '
        resources.ApplyResources(Me.btnUserLibrary, "btnUserLibrary")
        Me.btnUserLibrary.Name = "btnUserLibrary"
        Me.btnUserLibrary.UseVisualStyleBackColor = True
        '
        'txtUserLibrary
        '
        resources.ApplyResources(Me.txtUserLibrary, "txtUserLibrary")
        Me.txtUserLibrary.Name = "txtUserLibrary"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'btnFileNumbering
        '
        resources.ApplyResources(Me.btnFileNumbering, "btnFileNumbering")
        Me.btnFileNumbering.Name = "btnFileNumbering"
        Me.btnFileNumbering.UseVisualStyleBackColor = True
        '
        'btnUpdateAppData
        '
        resources.ApplyResources(Me.btnUpdateAppData, "btnUpdateAppData")
        Me.btnUpdateAppData.Name = "btnUpdateAppData"
        Me.btnUpdateAppData.UseVisualStyleBackColor = True
        '
        'btnUpdateDataFiles
        '
        resources.ApplyResources(Me.btnUpdateDataFiles, "btnUpdateDataFiles")
        Me.btnUpdateDataFiles.Name = "btnUpdateDataFiles"
        Me.btnUpdateDataFiles.UseVisualStyleBackColor = True
        '
        'txtFileNumbering
        '
        resources.ApplyResources(Me.txtFileNumbering, "txtFileNumbering")
        Me.txtFileNumbering.Name = "txtFileNumbering"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'btnLiveUpdate
        '
        resources.ApplyResources(Me.btnLiveUpdate, "btnLiveUpdate")
        Me.btnLiveUpdate.Name = "btnLiveUpdate"
        Me.btnLiveUpdate.UseVisualStyleBackColor = True
        '
        'txtLiveUpdate
        '
        resources.ApplyResources(Me.txtLiveUpdate, "txtLiveUpdate")
        Me.txtLiveUpdate.Name = "txtLiveUpdate"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.ToggleHideAttachmentIcon)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.ToggleMultiDialogs)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.btnResetSetting)
        Me.GroupBox1.Controls.Add(Me.ToggleEnableDocEvents)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.ToggleStartAddIn)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txtVersionNumber)
        Me.GroupBox1.Controls.Add(Me.ToggleLiveUpdate)
        Me.GroupBox1.Controls.Add(Me.txtVersionName)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ComboLanguage)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ToggleHideAttachmentIcon
        '
        resources.ApplyResources(Me.ToggleHideAttachmentIcon, "ToggleHideAttachmentIcon")
        Me.ToggleHideAttachmentIcon.Name = "ToggleHideAttachmentIcon"
        Me.ToggleHideAttachmentIcon.UseVisualStyleBackColor = True
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'ToggleMultiDialogs
        '
        resources.ApplyResources(Me.ToggleMultiDialogs, "ToggleMultiDialogs")
        Me.ToggleMultiDialogs.Name = "ToggleMultiDialogs"
        Me.ToggleMultiDialogs.UseVisualStyleBackColor = True
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'btnResetSetting
        '
        resources.ApplyResources(Me.btnResetSetting, "btnResetSetting")
        Me.btnResetSetting.Name = "btnResetSetting"
        Me.btnResetSetting.UseVisualStyleBackColor = True
        '
        'ToggleEnableDocEvents
        '
        resources.ApplyResources(Me.ToggleEnableDocEvents, "ToggleEnableDocEvents")
        Me.ToggleEnableDocEvents.Checked = True
        Me.ToggleEnableDocEvents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleEnableDocEvents.Name = "ToggleEnableDocEvents"
        Me.ToggleEnableDocEvents.UseVisualStyleBackColor = True
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'ToggleStartAddIn
        '
        resources.ApplyResources(Me.ToggleStartAddIn, "ToggleStartAddIn")
        Me.ToggleStartAddIn.Checked = True
        Me.ToggleStartAddIn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToggleStartAddIn.Name = "ToggleStartAddIn"
        Me.ToggleStartAddIn.UseVisualStyleBackColor = True
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'txtVersionNumber
        '
        resources.ApplyResources(Me.txtVersionNumber, "txtVersionNumber")
        Me.txtVersionNumber.Name = "txtVersionNumber"
        Me.txtVersionNumber.ReadOnly = True
        '
        'ToggleLiveUpdate
        '
        resources.ApplyResources(Me.ToggleLiveUpdate, "ToggleLiveUpdate")
        Me.ToggleLiveUpdate.Name = "ToggleLiveUpdate"
        Me.ToggleLiveUpdate.UseVisualStyleBackColor = True
        '
        'txtVersionName
        '
        resources.ApplyResources(Me.txtVersionName, "txtVersionName")
        Me.txtVersionName.Name = "txtVersionName"
        Me.txtVersionName.ReadOnly = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ComboLanguage
        '
        Me.ComboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLanguage.FormattingEnabled = True
        resources.ApplyResources(Me.ComboLanguage, "ComboLanguage")
        Me.ComboLanguage.Name = "ComboLanguage"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnArch
        '
        resources.ApplyResources(Me.btnArch, "btnArch")
        Me.btnArch.Name = "btnArch"
        Me.btnArch.UseVisualStyleBackColor = True
        '
        'txtArch
        '
        resources.ApplyResources(Me.txtArch, "txtArch")
        Me.txtArch.Name = "txtArch"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'btnPreferences
        '
        resources.ApplyResources(Me.btnPreferences, "btnPreferences")
        Me.btnPreferences.Name = "btnPreferences"
        Me.btnPreferences.UseVisualStyleBackColor = True
        '
        'btnTemplate
        '
        resources.ApplyResources(Me.btnTemplate, "btnTemplate")
        Me.btnTemplate.Name = "btnTemplate"
        Me.btnTemplate.UseVisualStyleBackColor = True
        '
        'btnNormative
        '
        resources.ApplyResources(Me.btnNormative, "btnNormative")
        Me.btnNormative.Name = "btnNormative"
        Me.btnNormative.UseVisualStyleBackColor = True
        '
        'btnMaterial
        '
        resources.ApplyResources(Me.btnMaterial, "btnMaterial")
        Me.btnMaterial.Name = "btnMaterial"
        Me.btnMaterial.UseVisualStyleBackColor = True
        '
        'btnLibrary
        '
        resources.ApplyResources(Me.btnLibrary, "btnLibrary")
        Me.btnLibrary.Name = "btnLibrary"
        Me.btnLibrary.UseVisualStyleBackColor = True
        '
        'btnCatalogs
        '
        resources.ApplyResources(Me.btnCatalogs, "btnCatalogs")
        Me.btnCatalogs.Name = "btnCatalogs"
        Me.btnCatalogs.UseVisualStyleBackColor = True
        '
        'btnApplication
        '
        resources.ApplyResources(Me.btnApplication, "btnApplication")
        Me.btnApplication.Name = "btnApplication"
        Me.btnApplication.UseVisualStyleBackColor = True
        '
        'txtPreferences
        '
        resources.ApplyResources(Me.txtPreferences, "txtPreferences")
        Me.txtPreferences.Name = "txtPreferences"
        '
        'txtTemplate
        '
        resources.ApplyResources(Me.txtTemplate, "txtTemplate")
        Me.txtTemplate.Name = "txtTemplate"
        '
        'txtNormative
        '
        resources.ApplyResources(Me.txtNormative, "txtNormative")
        Me.txtNormative.Name = "txtNormative"
        '
        'txtMaterial
        '
        resources.ApplyResources(Me.txtMaterial, "txtMaterial")
        Me.txtMaterial.Name = "txtMaterial"
        '
        'txtLibrary
        '
        resources.ApplyResources(Me.txtLibrary, "txtLibrary")
        Me.txtLibrary.Name = "txtLibrary"
        '
        'txtCatalogs
        '
        resources.ApplyResources(Me.txtCatalogs, "txtCatalogs")
        Me.txtCatalogs.Name = "txtCatalogs"
        Me.txtCatalogs.ReadOnly = True
        '
        'txtApplication
        '
        resources.ApplyResources(Me.txtApplication, "txtApplication")
        Me.txtApplication.Name = "txtApplication"
        Me.txtApplication.ReadOnly = True
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'btnDefault
        '
        resources.ApplyResources(Me.btnDefault, "btnDefault")
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        resources.ApplyResources(Me.btnImport, "btnImport")
        Me.btnImport.Name = "btnImport"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.btnDefaultIC)
        Me.TabPage2.Controls.Add(Me.btnImportIC)
        Me.TabPage2.Controls.Add(Me.btnExportIC)
        Me.TabPage2.Controls.Add(Me.btnRestoreIC)
        Me.TabPage2.Controls.Add(Me.btnBackupIC)
        Me.TabPage2.Controls.Add(Me.TreeProducts)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'btnDefaultIC
        '
        resources.ApplyResources(Me.btnDefaultIC, "btnDefaultIC")
        Me.btnDefaultIC.Name = "btnDefaultIC"
        Me.btnDefaultIC.UseVisualStyleBackColor = True
        '
        'btnImportIC
        '
        resources.ApplyResources(Me.btnImportIC, "btnImportIC")
        Me.btnImportIC.Name = "btnImportIC"
        Me.btnImportIC.UseVisualStyleBackColor = True
        '
        'btnExportIC
        '
        resources.ApplyResources(Me.btnExportIC, "btnExportIC")
        Me.btnExportIC.Name = "btnExportIC"
        Me.btnExportIC.UseVisualStyleBackColor = True
        '
        'btnRestoreIC
        '
        resources.ApplyResources(Me.btnRestoreIC, "btnRestoreIC")
        Me.btnRestoreIC.Name = "btnRestoreIC"
        Me.btnRestoreIC.UseVisualStyleBackColor = True
        '
        'btnBackupIC
        '
        resources.ApplyResources(Me.btnBackupIC, "btnBackupIC")
        Me.btnBackupIC.Name = "btnBackupIC"
        Me.btnBackupIC.UseVisualStyleBackColor = True
        '
        'TreeProducts
        '
        resources.ApplyResources(Me.TreeProducts, "TreeProducts")
        Me.TreeProducts.HideSelection = False
        Me.TreeProducts.ImageList = Me.ImageList
        Me.TreeProducts.Name = "TreeProducts"
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList, "ImageList")
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnApply1)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'btnApply1
        '
        resources.ApplyResources(Me.btnApply1, "btnApply1")
        Me.btnApply1.Name = "btnApply1"
        Me.btnApply1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.ComboSep)
        Me.GroupBox3.Controls.Add(Me.lblSep2)
        Me.GroupBox3.Controls.Add(Me.lblSep1)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.ComboFaceToDXFFname3)
        Me.GroupBox3.Controls.Add(Me.ComboFaceToDXFFname2)
        Me.GroupBox3.Controls.Add(Me.ComboFaceToDXFFname1)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.txtStrokeBsplines)
        Me.GroupBox4.Controls.Add(Me.ToggleWiteDescrInDrawing)
        Me.GroupBox4.Controls.Add(Me.ToggleWitePNInDrawing)
        Me.GroupBox4.Controls.Add(Me.ToggleSMMaterial)
        Me.GroupBox4.Controls.Add(Me.ToggleSMCode)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.ToggleSMThickness)
        Me.GroupBox4.Controls.Add(Me.ToggleWriteFileNameIntoDrawing)
        Me.GroupBox4.Controls.Add(Me.ToggleMaterialSM)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'txtStrokeBsplines
        '
        resources.ApplyResources(Me.txtStrokeBsplines, "txtStrokeBsplines")
        Me.txtStrokeBsplines.Name = "txtStrokeBsplines"
        '
        'ToggleWiteDescrInDrawing
        '
        resources.ApplyResources(Me.ToggleWiteDescrInDrawing, "ToggleWiteDescrInDrawing")
        Me.ToggleWiteDescrInDrawing.Name = "ToggleWiteDescrInDrawing"
        Me.ToggleWiteDescrInDrawing.UseVisualStyleBackColor = True
        '
        'ToggleWitePNInDrawing
        '
        resources.ApplyResources(Me.ToggleWitePNInDrawing, "ToggleWitePNInDrawing")
        Me.ToggleWitePNInDrawing.Name = "ToggleWitePNInDrawing"
        Me.ToggleWitePNInDrawing.UseVisualStyleBackColor = True
        '
        'ToggleSMMaterial
        '
        resources.ApplyResources(Me.ToggleSMMaterial, "ToggleSMMaterial")
        Me.ToggleSMMaterial.Name = "ToggleSMMaterial"
        Me.ToggleSMMaterial.UseVisualStyleBackColor = True
        '
        'ToggleSMCode
        '
        resources.ApplyResources(Me.ToggleSMCode, "ToggleSMCode")
        Me.ToggleSMCode.Name = "ToggleSMCode"
        Me.ToggleSMCode.UseVisualStyleBackColor = True
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'ToggleSMThickness
        '
        resources.ApplyResources(Me.ToggleSMThickness, "ToggleSMThickness")
        Me.ToggleSMThickness.Name = "ToggleSMThickness"
        Me.ToggleSMThickness.UseVisualStyleBackColor = True
        '
        'ToggleWriteFileNameIntoDrawing
        '
        resources.ApplyResources(Me.ToggleWriteFileNameIntoDrawing, "ToggleWriteFileNameIntoDrawing")
        Me.ToggleWriteFileNameIntoDrawing.Name = "ToggleWriteFileNameIntoDrawing"
        Me.ToggleWriteFileNameIntoDrawing.UseVisualStyleBackColor = True
        '
        'ToggleMaterialSM
        '
        resources.ApplyResources(Me.ToggleMaterialSM, "ToggleMaterialSM")
        Me.ToggleMaterialSM.Name = "ToggleMaterialSM"
        Me.ToggleMaterialSM.UseVisualStyleBackColor = True
        '
        'ComboSep
        '
        resources.ApplyResources(Me.ComboSep, "ComboSep")
        Me.ComboSep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSep.FormattingEnabled = True
        Me.ComboSep.Items.AddRange(New Object() {resources.GetString("ComboSep.Items"), resources.GetString("ComboSep.Items1"), resources.GetString("ComboSep.Items2"), resources.GetString("ComboSep.Items3"), resources.GetString("ComboSep.Items4"), resources.GetString("ComboSep.Items5")})
        Me.ComboSep.Name = "ComboSep"
        '
        'lblSep2
        '
        resources.ApplyResources(Me.lblSep2, "lblSep2")
        Me.lblSep2.Name = "lblSep2"
        '
        'lblSep1
        '
        resources.ApplyResources(Me.lblSep1, "lblSep1")
        Me.lblSep1.Name = "lblSep1"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'ComboFaceToDXFFname3
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname3, "ComboFaceToDXFFname3")
        Me.ComboFaceToDXFFname3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname3.FormattingEnabled = True
        Me.ComboFaceToDXFFname3.Name = "ComboFaceToDXFFname3"
        '
        'ComboFaceToDXFFname2
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname2, "ComboFaceToDXFFname2")
        Me.ComboFaceToDXFFname2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname2.FormattingEnabled = True
        Me.ComboFaceToDXFFname2.Name = "ComboFaceToDXFFname2"
        '
        'ComboFaceToDXFFname1
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname1, "ComboFaceToDXFFname1")
        Me.ComboFaceToDXFFname1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname1.FormattingEnabled = True
        Me.ComboFaceToDXFFname1.Name = "ComboFaceToDXFFname1"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.BtnSetExtensions)
        Me.GroupBox2.Controls.Add(Me.btnSetAssociation)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.ComboApplications)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'BtnSetExtensions
        '
        resources.ApplyResources(Me.BtnSetExtensions, "BtnSetExtensions")
        Me.BtnSetExtensions.Name = "BtnSetExtensions"
        Me.BtnSetExtensions.UseVisualStyleBackColor = True
        '
        'btnSetAssociation
        '
        resources.ApplyResources(Me.btnSetAssociation, "btnSetAssociation")
        Me.btnSetAssociation.Name = "btnSetAssociation"
        Me.btnSetAssociation.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboApplications
        '
        resources.ApplyResources(Me.ComboApplications, "ComboApplications")
        Me.ComboApplications.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboApplications.FormattingEnabled = True
        Me.ComboApplications.Name = "ComboApplications"
        '
        'dlgSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabApplication)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSettings"
        Me.TabApplication.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.TreeProducts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPage1, TabPage2, TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1, GroupBox2, GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnApplication, btnCatalogs, btnLibrary, btnMaterial, btnNormative, btnTemplate, btnPreferences, btnArch As System.Windows.Forms.Button
    Friend WithEvents btnApply, btnDefault, btnImport, btnExport, btnResetSetting, BtnSetExtensions As System.Windows.Forms.Button
    Friend WithEvents Label1, Label2, Label3, Label4, Label5, Label6, Label7, Label8, Label9, Label10, Label11, Label12, Label13, Label14, Label15 As System.Windows.Forms.Label

End Class
