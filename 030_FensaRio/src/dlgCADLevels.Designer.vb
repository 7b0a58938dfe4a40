<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCADLevels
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCADLevels))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GridLevels = New System.Windows.Forms.DataGridView()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.ColorPickerLevel = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.ColorPickerElms = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.ToggleColorElms = New System.Windows.Forms.CheckBox()
        CType(Me.GridLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickerLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 329)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(317, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'GridLevels
        '
        Me.GridLevels.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridLevels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridLevels.Location = New System.Drawing.Point(0, 57)
        Me.GridLevels.Name = "GridLevels"
        Me.GridLevels.Size = New System.Drawing.Size(317, 272)
        Me.GridLevels.TabIndex = 7
        '
        'ColorPickerLevel
        '
        Me.ColorPickerLevel.Location = New System.Drawing.Point(93, 165)
        Me.ColorPickerLevel.Name = "ColorPickerLevel"
        Me.ColorPickerLevel.Size = New System.Drawing.Size(130, 21)
        Me.ColorPickerLevel.TabIndex = 45
        Me.ColorPickerLevel.Text = "Control"
        Me.ColorPickerLevel.Visible = False
        '
        'ColorPickerElms
        '
        Me.ColorPickerElms.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorPickerElms.Location = New System.Drawing.Point(174, 12)
        Me.ColorPickerElms.Name = "ColorPickerElms"
        Me.ColorPickerElms.Size = New System.Drawing.Size(139, 21)
        Me.ColorPickerElms.TabIndex = 46
        Me.ColorPickerElms.Text = "Control"
        '
        'ToggleColorElms
        '
        Me.ToggleColorElms.AutoSize = True
        Me.ToggleColorElms.Location = New System.Drawing.Point(5, 15)
        Me.ToggleColorElms.Name = "ToggleColorElms"
        Me.ToggleColorElms.Size = New System.Drawing.Size(164, 17)
        Me.ToggleColorElms.TabIndex = 47
        Me.ToggleColorElms.Text = "Convert Color of Elements To"
        Me.ToggleColorElms.UseVisualStyleBackColor = True
        '
        'dlgCADLevels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(317, 351)
        Me.Controls.Add(Me.ToggleColorElms)
        Me.Controls.Add(Me.ColorPickerElms)
        Me.Controls.Add(Me.ColorPickerLevel)
        Me.Controls.Add(Me.GridLevels)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCADLevels"
        Me.Text = "Jalsario"
        CType(Me.GridLevels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickerLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents GridLevels As System.Windows.Forms.DataGridView
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents ColorPickerLevel As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents ColorPickerElms As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents ToggleColorElms As System.Windows.Forms.CheckBox
End Class
