<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHolderRings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgHolderRings))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabelDatFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.dropBtnHRing = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainer = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupComp = New System.Windows.Forms.GroupBox()
        Me.OptHRing3 = New System.Windows.Forms.RadioButton()
        Me.OptHRing2 = New System.Windows.Forms.RadioButton()
        Me.OptHRing1 = New System.Windows.Forms.RadioButton()
        Me.ComboNorma = New System.Windows.Forms.ComboBox()
        Me.GroupData = New System.Windows.Forms.GroupBox()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.ToggleAuto = New System.Windows.Forms.CheckBox()
        Me.ComboDiamRing = New System.Windows.Forms.ComboBox()
        Me.ComboDiamShaft = New System.Windows.Forms.ComboBox()
        Me.ComboNormative = New System.Windows.Forms.ComboBox()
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
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.PanelLicExpired = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblLicExpired = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.StatusStrip.SuspendLayout()
        Me.GroupComp.SuspendLayout()
        Me.GroupData.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelLicExpired.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.StatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or _
                    System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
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
        Me.StatusLabelDatFile.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or _
                    System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.StatusLabelDatFile.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.StatusLabelDatFile.Image = My.Resources.Resources.EditTable
        Me.StatusLabelDatFile.Name = "StatusLabelDatFile"
        resources.ApplyResources(Me.StatusLabelDatFile, "StatusLabelDatFile")
        '
        'dropBtnHRing
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.BackColor2 = System.Drawing.Color.Transparent
        Appearance2.Image = My.Resources.Resources.anello01
        Me.dropBtnHRing.Appearance = Appearance2
        Me.dropBtnHRing.ButtonStyle = Infragistics.Win.UIElementButtonStyle.BorderlessCommandButton
        Me.dropBtnHRing.ImageSize = New System.Drawing.Size(85, 49)
        resources.ApplyResources(Me.dropBtnHRing, "dropBtnHRing")
        Me.dropBtnHRing.Name = "dropBtnHRing"
        Me.dropBtnHRing.PopupItemKey = "GroupComp"
        Me.dropBtnHRing.PopupItemProvider = Me.PopupContainer
        Me.dropBtnHRing.ShowOutline = False
        Me.dropBtnHRing.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.ButtonWithArrowWithoutBorder
        Me.dropBtnHRing.Tag = "1"
        Me.dropBtnHRing.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'PopupContainer
        '
        Me.PopupContainer.PopupControl = Me.GroupComp
        '
        'GroupComp
        '
        Me.GroupComp.Controls.Add(Me.OptHRing3)
        Me.GroupComp.Controls.Add(Me.OptHRing2)
        Me.GroupComp.Controls.Add(Me.OptHRing1)
        resources.ApplyResources(Me.GroupComp, "GroupComp")
        Me.GroupComp.Name = "GroupComp"
        Me.GroupComp.TabStop = False
        '
        'OptHRing3
        '
        resources.ApplyResources(Me.OptHRing3, "OptHRing3")
        Me.OptHRing3.FlatAppearance.BorderSize = 0
        Me.OptHRing3.Image = My.Resources.Resources.anello03
        Me.OptHRing3.Name = "OptHRing3"
        Me.OptHRing3.Tag = "3"
        Me.OptHRing3.UseVisualStyleBackColor = True
        '
        'OptHRing2
        '
        resources.ApplyResources(Me.OptHRing2, "OptHRing2")
        Me.OptHRing2.FlatAppearance.BorderSize = 0
        Me.OptHRing2.Image = My.Resources.Resources.anello02
        Me.OptHRing2.Name = "OptHRing2"
        Me.OptHRing2.Tag = "2"
        Me.OptHRing2.UseVisualStyleBackColor = True
        '
        'OptHRing1
        '
        resources.ApplyResources(Me.OptHRing1, "OptHRing1")
        Me.OptHRing1.FlatAppearance.BorderSize = 0
        Me.OptHRing1.Image = My.Resources.Resources.anello01
        Me.OptHRing1.Name = "OptHRing1"
        Me.OptHRing1.Tag = "1"
        Me.OptHRing1.UseVisualStyleBackColor = True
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
        Me.GroupData.Controls.Add(Me.txtCode)
        Me.GroupData.Controls.Add(Me.ToggleAuto)
        Me.GroupData.Controls.Add(Me.ComboDiamRing)
        Me.GroupData.Controls.Add(Me.ComboDiamShaft)
        Me.GroupData.Controls.Add(Me.ComboNormative)
        Me.GroupData.Controls.Add(Me.lblCode)
        Me.GroupData.Controls.Add(Me.lblTorus)
        Me.GroupData.Controls.Add(Me.lblDiamShaft)
        Me.GroupData.Controls.Add(Me.lblNorme)
        resources.ApplyResources(Me.GroupData, "GroupData")
        Me.GroupData.Name = "GroupData"
        Me.GroupData.TabStop = False
        '
        'txtCode
        '
        Me.txtCode.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.Name = "txtCode"
        Me.txtCode.ReadOnly = True
        '
        'ToggleAuto
        '
        resources.ApplyResources(Me.ToggleAuto, "ToggleAuto")
        Me.ToggleAuto.Name = "ToggleAuto"
        Me.ToggleAuto.UseVisualStyleBackColor = True
        '
        'ComboDiamRing
        '
        Me.ComboDiamRing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDiamRing.FormattingEnabled = True
        resources.ApplyResources(Me.ComboDiamRing, "ComboDiamRing")
        Me.ComboDiamRing.Name = "ComboDiamRing"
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
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'dlgHolderRings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.PanelLicExpired)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.GroupData)
        Me.Controls.Add(Me.GroupComp)
        Me.Controls.Add(Me.dropBtnHRing)
        Me.Controls.Add(Me.ComboNorma)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHolderRings"
        Me.ShowInTaskbar = False
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupComp.ResumeLayout(False)
        Me.GroupData.ResumeLayout(False)
        Me.GroupData.PerformLayout()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelLicExpired.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dropBtnHRing As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents ComboNorma As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents GroupComp As System.Windows.Forms.GroupBox
    Friend WithEvents OptHRing3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHRing2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptHRing1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupData As System.Windows.Forms.GroupBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents ToggleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ComboDiamRing As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDiamShaft As System.Windows.Forms.ComboBox
    Friend WithEvents ComboNormative As System.Windows.Forms.ComboBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents lblTorus As System.Windows.Forms.Label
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
    Friend WithEvents PopupContainer As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents PanelLicExpired As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLicExpired As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents TogglePartNameUsingDescr As System.Windows.Forms.CheckBox
    Friend WithEvents StatusLabelDatFile As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
End Class
