<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectComponent
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectComponent))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.ComboKey = New System.Windows.Forms.ComboBox()
        Me.ComboSubKey1 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey1 = New System.Windows.Forms.Label()
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ComboSubKey2 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey2 = New System.Windows.Forms.Label()
        Me.ComboSubKey3 = New System.Windows.Forms.ComboBox()
        Me.lblSubKey3 = New System.Windows.Forms.Label()
        Me.ComboMaterial = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.TabData = New System.Windows.Forms.TabControl()
        Me.TabPageBOM = New System.Windows.Forms.TabPage()
        Me.TogglePartNameUsingDescr = New System.Windows.Forms.CheckBox()
        Me.txtDescr = New System.Windows.Forms.TextBox()
        Me.txtPN = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPN = New System.Windows.Forms.Label()
        Me.ComboPNMode = New System.Windows.Forms.ComboBox()
        Me.ToggleBOM = New System.Windows.Forms.CheckBox()
        Me.TabPageCustom = New System.Windows.Forms.TabPage()
        Me.GridCustom = New System.Windows.Forms.DataGridView()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.TogglePreview = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.GridParams = New System.Windows.Forms.DataGridView()
        Me.GridData = New System.Windows.Forms.DataGridView()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.lblUOM = New System.Windows.Forms.Label()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnSetParamsAndAttachment = New System.Windows.Forms.Button()
        Me.lblDec = New System.Windows.Forms.Label()
        Me.ComboRound = New System.Windows.Forms.ComboBox()
        Me.ToggleUseAssembly = New System.Windows.Forms.CheckBox()
        Me.StatusStrip.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Image = My.Resources.Resources.IpMech_04
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabStop = False
        Me.btnOK.UseVisualStyleBackColor = True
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
        'btnSettings
        '
        Me.btnSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Image = My.Resources.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.TabStop = False
        Me.btnSettings.UseVisualStyleBackColor = True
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
        Me.StatusLabel.Name = "StatusLabel"
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Spring = True
        '
        'StatusLabelDatFile
        '
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        Me.StatusLabelDatFile.Spring = True
        '
        'lblKey
        '
        resources.ApplyResources(Me.lblKey, "lblKey")
        Me.lblKey.Name = "lblKey"
        '
        'ComboKey
        '
        Me.ComboKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboKey.FormattingEnabled = True
        resources.ApplyResources(Me.ComboKey, "ComboKey")
        Me.ComboKey.Name = "ComboKey"
        '
        'ComboSubKey1
        '
        Me.ComboSubKey1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey1.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSubKey1, "ComboSubKey1")
        Me.ComboSubKey1.Name = "ComboSubKey1"
        '
        'lblSubKey1
        '
        resources.ApplyResources(Me.lblSubKey1, "lblSubKey1")
        Me.lblSubKey1.Name = "lblSubKey1"
        '
        'ComboType
        '
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.FormattingEnabled = True
        resources.ApplyResources(Me.ComboType, "ComboType")
        Me.ComboType.Name = "ComboType"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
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
        'ComboSubKey2
        '
        Me.ComboSubKey2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSubKey2, "ComboSubKey2")
        Me.ComboSubKey2.Name = "ComboSubKey2"
        '
        'lblSubKey2
        '
        resources.ApplyResources(Me.lblSubKey2, "lblSubKey2")
        Me.lblSubKey2.Name = "lblSubKey2"
        '
        'ComboSubKey3
        '
        Me.ComboSubKey3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSubKey3.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSubKey3, "ComboSubKey3")
        Me.ComboSubKey3.Name = "ComboSubKey3"
        '
        'lblSubKey3
        '
        resources.ApplyResources(Me.lblSubKey3, "lblSubKey3")
        Me.lblSubKey3.Name = "lblSubKey3"
        '
        'ComboMaterial
        '
        Me.ComboMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMaterial.FormattingEnabled = True
        resources.ApplyResources(Me.ComboMaterial, "ComboMaterial")
        Me.ComboMaterial.Name = "ComboMaterial"
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        '
        'TabData
        '
        resources.ApplyResources(Me.TabData, "TabData")
        Me.TabData.Controls.Add(Me.TabPageBOM)
        Me.TabData.Controls.Add(Me.TabPageCustom)
        Me.TabData.Name = "TabData"
        Me.TabData.SelectedIndex = 0
        '
        'TabPageBOM
        '
        Me.TabPageBOM.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageBOM.Controls.Add(Me.TogglePartNameUsingDescr)
        Me.TabPageBOM.Controls.Add(Me.txtDescr)
        Me.TabPageBOM.Controls.Add(Me.txtPN)
        Me.TabPageBOM.Controls.Add(Me.lblDescription)
        Me.TabPageBOM.Controls.Add(Me.lblPN)
        Me.TabPageBOM.Controls.Add(Me.ComboPNMode)
        Me.TabPageBOM.Controls.Add(Me.ToggleBOM)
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
        'TabPageCustom
        '
        Me.TabPageCustom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPageCustom.Controls.Add(Me.GridCustom)
        resources.ApplyResources(Me.TabPageCustom, "TabPageCustom")
        Me.TabPageCustom.Name = "TabPageCustom"
        Me.TabPageCustom.UseVisualStyleBackColor = True
        '
        'GridCustom
        '
        Me.GridCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridCustom, "GridCustom")
        Me.GridCustom.Name = "GridCustom"
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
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
        'ComboNorma
        '
        Me.ComboNorma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboNorma.FormattingEnabled = True
        resources.ApplyResources(Me.ComboNorma, "ComboNorma")
        Me.ComboNorma.Name = "ComboNorma"
        '
        'TogglePreview
        '
        resources.ApplyResources(Me.TogglePreview, "TogglePreview")
        Me.TogglePreview.Checked = True
        Me.TogglePreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TogglePreview.Name = "TogglePreview"
        '
        'GridParams
        '
        resources.ApplyResources(Me.GridParams, "GridParams")
        Me.GridParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridParams.Name = "GridParams"
        '
        'GridData
        '
        resources.ApplyResources(Me.GridData, "GridData")
        Me.GridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridData.Name = "GridData"
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'lblUOM
        '
        resources.ApplyResources(Me.lblUOM, "lblUOM")
        Me.lblUOM.Name = "lblUOM"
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
        'btnSetParamsAndAttachment
        '
        Me.btnSetParamsAndAttachment.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnSetParamsAndAttachment, "btnSetParamsAndAttachment")
        Me.btnSetParamsAndAttachment.Image = My.Resources.Resources.injection
        Me.btnSetParamsAndAttachment.Name = "btnSetParamsAndAttachment"
        Me.btnSetParamsAndAttachment.TabStop = False
        Me.btnSetParamsAndAttachment.UseVisualStyleBackColor = True
        '
        'lblDec
        '
        resources.ApplyResources(Me.lblDec, "lblDec")
        Me.lblDec.Name = "lblDec"
        '
        'ComboRound
        '
        Me.ComboRound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRound.FormattingEnabled = True
        Me.ComboRound.Items.AddRange(New Object() {resources.GetString("ComboRound.Items"), resources.GetString("ComboRound.Items1"), resources.GetString("ComboRound.Items2"), resources.GetString("ComboRound.Items3"), resources.GetString("ComboRound.Items4"), resources.GetString("ComboRound.Items5"), resources.GetString("ComboRound.Items6"), resources.GetString("ComboRound.Items7")})
        resources.ApplyResources(Me.ComboRound, "ComboRound")
        Me.ComboRound.Name = "ComboRound"
        '
        'ToggleUseAssembly
        '
        resources.ApplyResources(Me.ToggleUseAssembly, "ToggleUseAssembly")
        Me.ToggleUseAssembly.BackColor = System.Drawing.Color.Transparent
        Me.ToggleUseAssembly.Name = "ToggleUseAssembly"
        Me.ToggleUseAssembly.UseVisualStyleBackColor = False
        '
        'dlgSelectComponent
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ToggleUseAssembly)
        Me.Controls.Add(Me.lblDec)
        Me.Controls.Add(Me.ComboRound)
        Me.Controls.Add(Me.btnSetParamsAndAttachment)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.lblUOM)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.GridData)
        Me.Controls.Add(Me.GridParams)
        Me.Controls.Add(Me.TogglePreview)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.ToggleAuthored)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.ComboMaterial)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.ComboSubKey3)
        Me.Controls.Add(Me.lblSubKey3)
        Me.Controls.Add(Me.ComboSubKey2)
        Me.Controls.Add(Me.lblSubKey2)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.ComboType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.ComboSubKey1)
        Me.Controls.Add(Me.lblSubKey1)
        Me.Controls.Add(Me.ComboKey)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnSettings)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectComponent"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TogglePreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents ComboKey As System.Windows.Forms.ComboBox
    Friend WithEvents ComboSubKey1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSubKey1 As System.Windows.Forms.Label
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents ComboSubKey2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSubKey2 As System.Windows.Forms.Label
    Friend WithEvents ComboSubKey3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSubKey3 As System.Windows.Forms.Label
    Friend WithEvents ComboMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents TabData As System.Windows.Forms.TabControl
    Friend WithEvents TabPageBOM As System.Windows.Forms.TabPage
    Friend WithEvents TogglePartNameUsingDescr As System.Windows.Forms.CheckBox
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents txtPN As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPN As System.Windows.Forms.Label
    Friend WithEvents ComboPNMode As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleBOM As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageCustom As System.Windows.Forms.TabPage
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ToggleAuthored As System.Windows.Forms.CheckBox
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents TogglePreview As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents GridParams As System.Windows.Forms.DataGridView
    Friend WithEvents GridData As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblUOM As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnSetParamsAndAttachment As System.Windows.Forms.Button
    Friend WithEvents lblDec As System.Windows.Forms.Label
    Friend WithEvents ComboRound As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleUseAssembly As System.Windows.Forms.CheckBox
End Class
