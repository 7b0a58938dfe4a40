Namespace NorveNix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectData))
        Dim DropDownEditorButton1 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Me.TreeMaterial = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ComboCode = New System.Windows.Forms.ComboBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.ultraGridData = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.ToggleAuthored = New System.Windows.Forms.CheckBox()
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
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ImageListMaterial = New System.Windows.Forms.ImageList(Me.components)
        Me.txtMaterial = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.GridParams = New System.Windows.Forms.DataGridView()
        Me.ToggleGridData = New System.Windows.Forms.CheckBox()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.ComboParamOption = New System.Windows.Forms.ComboBox()
        Me.btnUpdateByExcel = New System.Windows.Forms.Button()
        Me.btnOpenExcel = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabData.SuspendLayout()
        Me.TabPageBOM.SuspendLayout()
        Me.TabPageCustom.SuspendLayout()
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TreeMaterial
        '
        Me.TreeMaterial.BorderStyle = CType(13, Infragistics.Win.UIElementBorderStyle)
        resources.ApplyResources(Me.TreeMaterial, "TreeMaterial")
        Me.TreeMaterial.Name = "TreeMaterial"
        Me.TreeMaterial.ViewStyle = CType(4, Infragistics.Win.UltraWinTree.ViewStyle)
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'btnTriBall
        '
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.Image = My.Resources.TriBall
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Image = My.Resources.Apply
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'ComboCode
        '
        Me.ComboCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCode.DropDownWidth = 250
        Me.ComboCode.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCode, "ComboCode")
        Me.ComboCode.Name = "ComboCode"
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Image = My.Resources.Conferma
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabStop = False
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Image = My.Resources.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Image = My.Resources.info
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'ultraGridData
        '
        resources.ApplyResources(Me.ultraGridData, "ultraGridData")
        Me.ultraGridData.Name = "ultraGridData"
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
        'ImageListMaterial
        '
        Me.ImageListMaterial.ImageStream = CType(resources.GetObject("ImageListMaterial.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMaterial.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMaterial.Images.SetKeyName(0, "Database.ico")
        Me.ImageListMaterial.Images.SetKeyName(1, "Set1.ico")
        '
        'txtMaterial
        '
        resources.ApplyResources(Me.txtMaterial, "txtMaterial")
        DropDownEditorButton1.Control = Me.TreeMaterial
        Me.txtMaterial.ButtonsRight.Add(DropDownEditorButton1)
        Me.txtMaterial.Name = "txtMaterial"
        Me.txtMaterial.ReadOnly = True
        Me.txtMaterial.TabStop = False
        Me.txtMaterial.WordWrap = False
        '
        'lblMaterial
        '
        resources.ApplyResources(Me.lblMaterial, "lblMaterial")
        Me.lblMaterial.Name = "lblMaterial"
        '
        'GridParams
        '
        resources.ApplyResources(Me.GridParams, "GridParams")
        Me.GridParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridParams.Name = "GridParams"
        '
        'ToggleGridData
        '
        resources.ApplyResources(Me.ToggleGridData, "ToggleGridData")
        Me.ToggleGridData.FlatAppearance.BorderSize = 0
        Me.ToggleGridData.Image = My.Resources.expand_side_DX
        Me.ToggleGridData.Name = "ToggleGridData"
        Me.ToggleGridData.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.FlatAppearance.BorderSize = 0
        Me.btnEdit.Image = My.Resources.Param
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 20
        '
        'TimerUpdate
        '
        Me.TimerUpdate.Interval = 150
        '
        'btnSettings
        '
        Me.btnSettings.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Image = My.Resources.Settings
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.TabStop = False
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'ComboParamOption
        '
        Me.ComboParamOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboParamOption.FormattingEnabled = True
        resources.ApplyResources(Me.ComboParamOption, "ComboParamOption")
        Me.ComboParamOption.Name = "ComboParamOption"
        '
        'btnUpdateByExcel
        '
        Me.btnUpdateByExcel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnUpdateByExcel, "btnUpdateByExcel")
        Me.btnUpdateByExcel.Image = My.Resources.UpdateExcel
        Me.btnUpdateByExcel.Name = "btnUpdateByExcel"
        Me.btnUpdateByExcel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnUpdateByExcel, resources.GetString("btnUpdateByExcel.ToolTip"))
        Me.btnUpdateByExcel.UseVisualStyleBackColor = True
        '
        'btnOpenExcel
        '
        Me.btnOpenExcel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOpenExcel, "btnOpenExcel")
        Me.btnOpenExcel.Name = "btnOpenExcel"
        Me.btnOpenExcel.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnOpenExcel, resources.GetString("btnOpenExcel.ToolTip"))
        Me.btnOpenExcel.UseVisualStyleBackColor = True
        '
        'dlgSelectData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnUpdateByExcel)
        Me.Controls.Add(Me.ComboParamOption)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.ToggleGridData)
        Me.Controls.Add(Me.GridParams)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.txtMaterial)
        Me.Controls.Add(Me.TreeMaterial)
        Me.Controls.Add(Me.PicPreview)
        Me.Controls.Add(Me.ToggleAuthored)
        Me.Controls.Add(Me.TabData)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ultraGridData)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.ComboCode)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnOpenExcel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectData"
        CType(Me.TreeMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ultraGridData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabData.ResumeLayout(False)
        Me.TabPageBOM.ResumeLayout(False)
        Me.TabPageBOM.PerformLayout()
        Me.TabPageCustom.ResumeLayout(False)
        CType(Me.GridCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        CType(Me.txtMaterial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents ComboCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Private WithEvents ultraGridData As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ToggleAuthored As System.Windows.Forms.CheckBox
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
    Friend WithEvents GridCustom As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageListMaterial As System.Windows.Forms.ImageList
    Friend WithEvents txtMaterial As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents TreeMaterial As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents GridParams As System.Windows.Forms.DataGridView
    Friend WithEvents ToggleGridData As System.Windows.Forms.CheckBox
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents ComboParamOption As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpdateByExcel As System.Windows.Forms.Button
    Friend WithEvents btnOpenExcel As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
