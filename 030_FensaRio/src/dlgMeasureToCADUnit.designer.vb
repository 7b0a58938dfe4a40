<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgMeasureToCADUnit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgMeasureToCADUnit))
        Me.btnOk = New System.Windows.Forms.Button
        Me.OptUnitOfMeasure = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDist = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(252, 4)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 36)
        Me.btnOk.TabIndex = 97
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'OptUnitOfMeasure
        '
        Me.OptUnitOfMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OptUnitOfMeasure.FormattingEnabled = True
        Me.OptUnitOfMeasure.Items.AddRange(New Object() {"Millimeters", "Centimeters", "Meters", "Inches", "Feets", "Yards"})
        Me.OptUnitOfMeasure.Location = New System.Drawing.Point(173, 12)
        Me.OptUnitOfMeasure.Name = "OptUnitOfMeasure"
        Me.OptUnitOfMeasure.Size = New System.Drawing.Size(73, 21)
        Me.OptUnitOfMeasure.TabIndex = 96
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 98
        Me.Label1.Text = "Distance"
        '
        'txtDist
        '
        Me.txtDist.Location = New System.Drawing.Point(67, 13)
        Me.txtDist.Name = "txtDist"
        Me.txtDist.ReadOnly = True
        Me.txtDist.Size = New System.Drawing.Size(100, 20)
        Me.txtDist.TabIndex = 99
        '
        'dlgMeasureToCADUnit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 42)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtDist)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.OptUnitOfMeasure)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgMeasureToCADUnit"
        Me.Text = "Jalsario"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents OptUnitOfMeasure As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDist As System.Windows.Forms.TextBox
End Class
