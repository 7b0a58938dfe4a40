<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgConfigUsingCustoms
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgConfigUsingCustoms))
        Me.txtConfigName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStripSearchOptions = New System.Windows.Forms.ToolStrip
        Me.tsClearConditions = New System.Windows.Forms.ToolStripButton
        Me.tsAddCondition = New System.Windows.Forms.ToolStripButton
        Me.tsRemoveCondition = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.tsSaveSearch = New System.Windows.Forms.ToolStripButton
        Me.tsDeleteSearch = New System.Windows.Forms.ToolStripButton
        Me.ComboSavedSearch = New System.Windows.Forms.ToolStripComboBox
        Me.tsApplySettingSearch = New System.Windows.Forms.ToolStripButton
        Me.GridSearch = New System.Windows.Forms.DataGridView
        Me.ComboCondition = New System.Windows.Forms.ComboBox
        Me.ComboCustomValues = New System.Windows.Forms.ComboBox
        Me.ComboCustomTitles = New System.Windows.Forms.ComboBox
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripSearchOptions.SuspendLayout()
        CType(Me.GridSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtConfigName
        '
        resources.ApplyResources(Me.txtConfigName, "txtConfigName")
        Me.txtConfigName.Name = "txtConfigName"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ToolStripSearchOptions
        '
        resources.ApplyResources(Me.ToolStripSearchOptions, "ToolStripSearchOptions")
        Me.ToolStripSearchOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsClearConditions, Me.tsAddCondition, Me.tsRemoveCondition, Me.ToolStripSeparator12, Me.tsSaveSearch, Me.tsDeleteSearch, Me.ComboSavedSearch, Me.tsApplySettingSearch})
        Me.ToolStripSearchOptions.Name = "ToolStripSearchOptions"
        '
        'tsClearConditions
        '
        Me.tsClearConditions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsClearConditions.Image = Global.LorraRia.My.Resources.Resources.ClearSearch
        resources.ApplyResources(Me.tsClearConditions, "tsClearConditions")
        Me.tsClearConditions.Name = "tsClearConditions"
        '
        'tsAddCondition
        '
        Me.tsAddCondition.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsAddCondition, "tsAddCondition")
        Me.tsAddCondition.Name = "tsAddCondition"
        '
        'tsRemoveCondition
        '
        Me.tsRemoveCondition.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsRemoveCondition, "tsRemoveCondition")
        Me.tsRemoveCondition.Name = "tsRemoveCondition"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'tsSaveSearch
        '
        Me.tsSaveSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsSaveSearch, "tsSaveSearch")
        Me.tsSaveSearch.Name = "tsSaveSearch"
        '
        'tsDeleteSearch
        '
        Me.tsDeleteSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDeleteSearch, "tsDeleteSearch")
        Me.tsDeleteSearch.Name = "tsDeleteSearch"
        '
        'ComboSavedSearch
        '
        Me.ComboSavedSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSavedSearch.Name = "ComboSavedSearch"
        resources.ApplyResources(Me.ComboSavedSearch, "ComboSavedSearch")
        '
        'tsApplySettingSearch
        '
        Me.tsApplySettingSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsApplySettingSearch, "tsApplySettingSearch")
        Me.tsApplySettingSearch.Name = "tsApplySettingSearch"
        '
        'GridSearch
        '
        resources.ApplyResources(Me.GridSearch, "GridSearch")
        Me.GridSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GridSearch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridSearch.ColumnHeadersVisible = False
        Me.GridSearch.Name = "GridSearch"
        '
        'ComboCondition
        '
        Me.ComboCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCondition.FormattingEnabled = True
        Me.ComboCondition.Items.AddRange(New Object() {resources.GetString("ComboCondition.Items"), resources.GetString("ComboCondition.Items1")})
        resources.ApplyResources(Me.ComboCondition, "ComboCondition")
        Me.ComboCondition.Name = "ComboCondition"
        '
        'ComboCustomValues
        '
        Me.ComboCustomValues.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomValues, "ComboCustomValues")
        Me.ComboCustomValues.Name = "ComboCustomValues"
        '
        'ComboCustomTitles
        '
        Me.ComboCustomTitles.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCustomTitles, "ComboCustomTitles")
        Me.ComboCustomTitles.Name = "ComboCustomTitles"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = Global.LorraRia.My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = Global.LorraRia.My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = Global.LorraRia.My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = Global.LorraRia.My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'StatusLabel
        '
        resources.ApplyResources(Me.StatusLabel, "StatusLabel")
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Spring = True
        '
        'dlgConfigUsingCustoms
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.ToolStripSearchOptions)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.ComboCustomValues)
        Me.Controls.Add(Me.ComboCustomTitles)
        Me.Controls.Add(Me.ComboCondition)
        Me.Controls.Add(Me.GridSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtConfigName)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgConfigUsingCustoms"
        Me.ToolStripSearchOptions.ResumeLayout(False)
        Me.ToolStripSearchOptions.PerformLayout()
        CType(Me.GridSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtConfigName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSearchOptions As System.Windows.Forms.ToolStrip
    Friend WithEvents tsClearConditions As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsAddCondition As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsRemoveCondition As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsSaveSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDeleteSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ComboSavedSearch As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsApplySettingSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents GridSearch As System.Windows.Forms.DataGridView
    Friend WithEvents ComboCondition As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomValues As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCustomTitles As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
