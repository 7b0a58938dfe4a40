<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgUserInput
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
        Dim CalculatorButton5 As Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorButton = New Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorButton(15)
        Dim ComponentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgUserInput))
        Dim EditorButton1 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Dim EditorButton2 As Infragistics.Win.UltraWinEditors.DropDownEditorButton = New Infragistics.Win.UltraWinEditors.DropDownEditorButton()
        Me.PanelCalc = New Infragistics.Win.Misc.UltraPanel()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.UCalc = New Infragistics.Win.UltraWinEditors.UltraWinCalc.UltraCalculator()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblV1 = New System.Windows.Forms.Label()
        Me.lblV2 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtVal = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.BtnApply = New System.Windows.Forms.Button()
        Me.txtVal1 = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.PanelCalc.ClientArea.SuspendLayout()
        Me.PanelCalc.SuspendLayout()
        CType(Me.UCalc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCalc
        '
        '
        'PanelCalc.ClientArea
        '
        Me.PanelCalc.ClientArea.Controls.Add(Me.BtnOK)
        Me.PanelCalc.ClientArea.Controls.Add(Me.btnCancel)
        Me.PanelCalc.ClientArea.Controls.Add(Me.UCalc)
        Me.PanelCalc.Location = New System.Drawing.Point(195, 7)
        Me.PanelCalc.Name = "PanelCalc"
        Me.PanelCalc.Size = New System.Drawing.Size(230, 245)
        Me.PanelCalc.TabIndex = 58
        Me.PanelCalc.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(82, 213)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(65, 26)
        Me.BtnOK.TabIndex = 9
        Me.BtnOK.Text = "Ok"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(151, 213)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 26)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'UCalc
        '
        Me.UCalc.AutoDetectDecimalSymbol = False
        Me.UCalc.AutoDetectGroupSymbol = False
        CalculatorButton5.Key = "."
        CalculatorButton5.KeyCodeAlternateValue = CType(190, Short)
        CalculatorButton5.KeyCodeValue = CType(110, Short)
        CalculatorButton5.Text = ","
        Me.UCalc.Buttons.AddRange(New Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorButton() {CalculatorButton5})
        Me.UCalc.DecimalSymbol = "."
        Me.UCalc.GroupSymbol = ""
        Me.UCalc.Location = New System.Drawing.Point(3, 3)
        Me.UCalc.Name = "UCalc"
        Me.UCalc.Size = New System.Drawing.Size(221, 206)
        Me.UCalc.TabIndex = 7
        Me.UCalc.Text = "0,"
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.ForeColor = System.Drawing.Color.DarkGreen
        Me.lbl1.Location = New System.Drawing.Point(4, 8)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(23, 13)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "X ="
        '
        'lblV1
        '
        Me.lblV1.AutoSize = True
        Me.lblV1.ForeColor = System.Drawing.Color.DarkGreen
        Me.lblV1.Location = New System.Drawing.Point(29, 8)
        Me.lblV1.Name = "lblV1"
        Me.lblV1.Size = New System.Drawing.Size(25, 13)
        Me.lblV1.TabIndex = 2
        Me.lblV1.Text = "100"
        '
        'lblV2
        '
        Me.lblV2.AutoSize = True
        Me.lblV2.ForeColor = System.Drawing.Color.DarkRed
        Me.lblV2.Location = New System.Drawing.Point(29, 29)
        Me.lblV2.Name = "lblV2"
        Me.lblV2.Size = New System.Drawing.Size(25, 13)
        Me.lblV2.TabIndex = 4
        Me.lblV2.Text = "100"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.ForeColor = System.Drawing.Color.DarkRed
        Me.lbl2.Location = New System.Drawing.Point(4, 29)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(23, 13)
        Me.lbl2.TabIndex = 3
        Me.lbl2.Text = "X ="
        '
        'btnClose
        '
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Image = CType(ComponentResourceManager.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(125, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(18, 17)
        Me.btnClose.TabIndex = 56
        Me.btnClose.TabStop = False
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtVal
        '
        EditorButton1.Control = Me.PanelCalc
        Me.txtVal.ButtonsRight.Add(EditorButton1)
        Me.txtVal.Location = New System.Drawing.Point(32, 4)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(70, 21)
        Me.txtVal.TabIndex = 57
        Me.txtVal.Text = "0"
        '
        'BtnApply
        '
        Me.BtnApply.FlatAppearance.BorderSize = 0
        Me.BtnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnApply.Image = My.Resources.Resources.accept
        Me.BtnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnApply.Location = New System.Drawing.Point(104, 5)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(18, 17)
        Me.BtnApply.TabIndex = 59
        Me.BtnApply.TabStop = False
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'txtVal1
        '
        EditorButton2.Control = Me.PanelCalc
        Me.txtVal1.ButtonsRight.Add(EditorButton2)
        Me.txtVal1.Location = New System.Drawing.Point(32, 26)
        Me.txtVal1.Name = "txtVal1"
        Me.txtVal1.Size = New System.Drawing.Size(70, 21)
        Me.txtVal1.TabIndex = 60
        Me.txtVal1.Text = "0"
        '
        'dlgUserInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(151, 51)
        Me.Controls.Add(Me.txtVal1)
        Me.Controls.Add(Me.BtnApply)
        Me.Controls.Add(Me.PanelCalc)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblV2)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lblV1)
        Me.Controls.Add(Me.lbl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgUserInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "dlgUserInput"
        Me.PanelCalc.ClientArea.ResumeLayout(False)
        Me.PanelCalc.ResumeLayout(False)
        CType(Me.UCalc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lblV1 As System.Windows.Forms.Label
    Friend WithEvents lblV2 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtVal As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents PanelCalc As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UCalc As Infragistics.Win.UltraWinEditors.UltraWinCalc.UltraCalculator
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnApply As System.Windows.Forms.Button
    Friend WithEvents txtVal1 As Infragistics.Win.UltraWinEditors.UltraTextEditor
End Class
