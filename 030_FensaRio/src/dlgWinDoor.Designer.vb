<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgWinDoor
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgWinDoor))
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.OptWinDoor5 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor4 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor2 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor3 = New System.Windows.Forms.RadioButton()
        Me.OptWinDoor1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PicWinW = New System.Windows.Forms.PictureBox()
        Me.PicWinH = New System.Windows.Forms.PictureBox()
        Me.lblWinD = New System.Windows.Forms.Label()
        Me.PicWinD = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PicDoorW = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PicDoorH = New System.Windows.Forms.PictureBox()
        Me.PicPreviewWinDoor = New System.Windows.Forms.PictureBox()
        Me.LVWinDoor3 = New System.Windows.Forms.ListView()
        Me.ImageListWinDoor3 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListWinDoor1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListWinDoor2 = New System.Windows.Forms.ImageList(Me.components)
        Me.LVWinDoor2 = New System.Windows.Forms.ListView()
        Me.LVWinDoor1 = New System.Windows.Forms.ListView()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ComboWinDoorDist = New System.Windows.Forms.ComboBox()
        Me.ComboWinDoorW = New System.Windows.Forms.ComboBox()
        Me.ComboWinDoorH = New System.Windows.Forms.ComboBox()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.PicWinW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDoorW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicDoorH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicPreviewWinDoor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.OptWinDoor5)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor4)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor2)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor3)
        Me.GroupBox6.Controls.Add(Me.OptWinDoor1)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 42)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(54, 205)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Type"
        '
        'OptWinDoor5
        '
        Me.OptWinDoor5.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor5.AutoSize = True
        Me.OptWinDoor5.FlatAppearance.BorderSize = 0
        Me.OptWinDoor5.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor5.Image = Global.FensaRio.My.Resources.Resources.Apertura_fin_24x24
        Me.OptWinDoor5.Location = New System.Drawing.Point(10, 166)
        Me.OptWinDoor5.Name = "OptWinDoor5"
        Me.OptWinDoor5.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor5.TabIndex = 35
        Me.OptWinDoor5.UseVisualStyleBackColor = True
        '
        'OptWinDoor4
        '
        Me.OptWinDoor4.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor4.AutoSize = True
        Me.OptWinDoor4.FlatAppearance.BorderSize = 0
        Me.OptWinDoor4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor4.Image = Global.FensaRio.My.Resources.Resources.Aperture_24x24
        Me.OptWinDoor4.Location = New System.Drawing.Point(10, 130)
        Me.OptWinDoor4.Name = "OptWinDoor4"
        Me.OptWinDoor4.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor4.TabIndex = 34
        Me.OptWinDoor4.UseVisualStyleBackColor = True
        '
        'OptWinDoor2
        '
        Me.OptWinDoor2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor2.AutoSize = True
        Me.OptWinDoor2.FlatAppearance.BorderSize = 0
        Me.OptWinDoor2.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor2.Image = Global.FensaRio.My.Resources.Resources.Porte_fin_24x24
        Me.OptWinDoor2.Location = New System.Drawing.Point(10, 58)
        Me.OptWinDoor2.Name = "OptWinDoor2"
        Me.OptWinDoor2.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor2.TabIndex = 33
        Me.OptWinDoor2.UseVisualStyleBackColor = True
        '
        'OptWinDoor3
        '
        Me.OptWinDoor3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor3.AutoSize = True
        Me.OptWinDoor3.FlatAppearance.BorderSize = 0
        Me.OptWinDoor3.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor3.Image = Global.FensaRio.My.Resources.Resources.Finestre_24x24
        Me.OptWinDoor3.Location = New System.Drawing.Point(10, 94)
        Me.OptWinDoor3.Name = "OptWinDoor3"
        Me.OptWinDoor3.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor3.TabIndex = 32
        Me.OptWinDoor3.UseVisualStyleBackColor = True
        '
        'OptWinDoor1
        '
        Me.OptWinDoor1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OptWinDoor1.AutoSize = True
        Me.OptWinDoor1.Checked = True
        Me.OptWinDoor1.FlatAppearance.BorderSize = 0
        Me.OptWinDoor1.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.OptWinDoor1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OptWinDoor1.Image = Global.FensaRio.My.Resources.Resources.Porte_24x241
        Me.OptWinDoor1.Location = New System.Drawing.Point(10, 22)
        Me.OptWinDoor1.Name = "OptWinDoor1"
        Me.OptWinDoor1.Size = New System.Drawing.Size(30, 30)
        Me.OptWinDoor1.TabIndex = 29
        Me.OptWinDoor1.TabStop = True
        Me.OptWinDoor1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorDist)
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorW)
        Me.GroupBox8.Controls.Add(Me.ComboWinDoorH)
        Me.GroupBox8.Controls.Add(Me.PicWinW)
        Me.GroupBox8.Controls.Add(Me.PicWinH)
        Me.GroupBox8.Controls.Add(Me.lblWinD)
        Me.GroupBox8.Controls.Add(Me.PicWinD)
        Me.GroupBox8.Controls.Add(Me.Label3)
        Me.GroupBox8.Controls.Add(Me.PicDoorW)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.PicDoorH)
        Me.GroupBox8.Location = New System.Drawing.Point(63, 42)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(131, 204)
        Me.GroupBox8.TabIndex = 3
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Dimensions"
        '
        'PicWinW
        '
        Me.PicWinW.Image = Global.FensaRio.My.Resources.Resources.L_finestra_24x24
        Me.PicWinW.Location = New System.Drawing.Point(11, 93)
        Me.PicWinW.Name = "PicWinW"
        Me.PicWinW.Size = New System.Drawing.Size(26, 28)
        Me.PicWinW.TabIndex = 39
        Me.PicWinW.TabStop = False
        '
        'PicWinH
        '
        Me.PicWinH.Image = Global.FensaRio.My.Resources.Resources.H_finestra_24x24
        Me.PicWinH.Location = New System.Drawing.Point(12, 49)
        Me.PicWinH.Name = "PicWinH"
        Me.PicWinH.Size = New System.Drawing.Size(26, 28)
        Me.PicWinH.TabIndex = 38
        Me.PicWinH.TabStop = False
        '
        'lblWinD
        '
        Me.lblWinD.AutoSize = True
        Me.lblWinD.Location = New System.Drawing.Point(3, 118)
        Me.lblWinD.Name = "lblWinD"
        Me.lblWinD.Size = New System.Drawing.Size(25, 13)
        Me.lblWinD.TabIndex = 20
        Me.lblWinD.Text = "Dist"
        '
        'PicWinD
        '
        Me.PicWinD.Image = Global.FensaRio.My.Resources.Resources.D_finestra_24x24
        Me.PicWinD.Location = New System.Drawing.Point(12, 132)
        Me.PicWinD.Name = "PicWinD"
        Me.PicWinD.Size = New System.Drawing.Size(26, 28)
        Me.PicWinD.TabIndex = 19
        Me.PicWinD.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Width"
        '
        'PicDoorW
        '
        Me.PicDoorW.Image = Global.FensaRio.My.Resources.Resources.L_porta_24x24
        Me.PicDoorW.Location = New System.Drawing.Point(10, 94)
        Me.PicDoorW.Name = "PicDoorW"
        Me.PicDoorW.Size = New System.Drawing.Size(26, 28)
        Me.PicDoorW.TabIndex = 16
        Me.PicDoorW.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Height"
        '
        'PicDoorH
        '
        Me.PicDoorH.Image = Global.FensaRio.My.Resources.Resources.H_porta_24x24
        Me.PicDoorH.Location = New System.Drawing.Point(10, 50)
        Me.PicDoorH.Name = "PicDoorH"
        Me.PicDoorH.Size = New System.Drawing.Size(26, 28)
        Me.PicDoorH.TabIndex = 13
        Me.PicDoorH.TabStop = False
        '
        'PicPreviewWinDoor
        '
        Me.PicPreviewWinDoor.Location = New System.Drawing.Point(199, 42)
        Me.PicPreviewWinDoor.Name = "PicPreviewWinDoor"
        Me.PicPreviewWinDoor.Size = New System.Drawing.Size(118, 205)
        Me.PicPreviewWinDoor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPreviewWinDoor.TabIndex = 41
        Me.PicPreviewWinDoor.TabStop = False
        '
        'LVWinDoor3
        '
        Me.LVWinDoor3.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor3.AutoArrange = False
        Me.LVWinDoor3.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor3.HideSelection = False
        Me.LVWinDoor3.LabelWrap = False
        Me.LVWinDoor3.LargeImageList = Me.ImageListWinDoor3
        Me.LVWinDoor3.Location = New System.Drawing.Point(323, 41)
        Me.LVWinDoor3.MultiSelect = False
        Me.LVWinDoor3.Name = "LVWinDoor3"
        Me.LVWinDoor3.ShowGroups = False
        Me.LVWinDoor3.Size = New System.Drawing.Size(248, 205)
        Me.LVWinDoor3.TabIndex = 42
        Me.LVWinDoor3.UseCompatibleStateImageBehavior = False
        '
        'ImageListWinDoor3
        '
        Me.ImageListWinDoor3.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor3.ImageSize = New System.Drawing.Size(80, 160)
        Me.ImageListWinDoor3.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListWinDoor1
        '
        Me.ImageListWinDoor1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor1.ImageSize = New System.Drawing.Size(80, 160)
        Me.ImageListWinDoor1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListWinDoor2
        '
        Me.ImageListWinDoor2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListWinDoor2.ImageSize = New System.Drawing.Size(80, 160)
        Me.ImageListWinDoor2.TransparentColor = System.Drawing.Color.Transparent
        '
        'LVWinDoor2
        '
        Me.LVWinDoor2.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor2.AutoArrange = False
        Me.LVWinDoor2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor2.HideSelection = False
        Me.LVWinDoor2.LabelWrap = False
        Me.LVWinDoor2.LargeImageList = Me.ImageListWinDoor2
        Me.LVWinDoor2.Location = New System.Drawing.Point(324, 42)
        Me.LVWinDoor2.MultiSelect = False
        Me.LVWinDoor2.Name = "LVWinDoor2"
        Me.LVWinDoor2.ShowGroups = False
        Me.LVWinDoor2.Size = New System.Drawing.Size(247, 205)
        Me.LVWinDoor2.TabIndex = 43
        Me.LVWinDoor2.UseCompatibleStateImageBehavior = False
        '
        'LVWinDoor1
        '
        Me.LVWinDoor1.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVWinDoor1.AutoArrange = False
        Me.LVWinDoor1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVWinDoor1.HideSelection = False
        Me.LVWinDoor1.LabelWrap = False
        Me.LVWinDoor1.LargeImageList = Me.ImageListWinDoor1
        Me.LVWinDoor1.Location = New System.Drawing.Point(324, 42)
        Me.LVWinDoor1.MultiSelect = False
        Me.LVWinDoor1.Name = "LVWinDoor1"
        Me.LVWinDoor1.ShowGroups = False
        Me.LVWinDoor1.Size = New System.Drawing.Size(247, 205)
        Me.LVWinDoor1.TabIndex = 44
        Me.LVWinDoor1.UseCompatibleStateImageBehavior = False
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Image = CType(resources.GetObject("btnApply.Image"), System.Drawing.Image)
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.Location = New System.Drawing.Point(459, 1)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(33, 37)
        Me.btnApply.TabIndex = 93
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(498, 1)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(35, 36)
        Me.btnOk.TabIndex = 92
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(536, 1)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(34, 37)
        Me.btnCancel.TabIndex = 91
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ComboWinDoorDist
        '
        Me.ComboWinDoorDist.FormattingEnabled = True
        Me.ComboWinDoorDist.Location = New System.Drawing.Point(47, 136)
        Me.ComboWinDoorDist.Name = "ComboWinDoorDist"
        Me.ComboWinDoorDist.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorDist.TabIndex = 53
        '
        'ComboWinDoorW
        '
        Me.ComboWinDoorW.FormattingEnabled = True
        Me.ComboWinDoorW.Location = New System.Drawing.Point(46, 99)
        Me.ComboWinDoorW.Name = "ComboWinDoorW"
        Me.ComboWinDoorW.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorW.TabIndex = 52
        '
        'ComboWinDoorH
        '
        Me.ComboWinDoorH.FormattingEnabled = True
        Me.ComboWinDoorH.Location = New System.Drawing.Point(46, 53)
        Me.ComboWinDoorH.Name = "ComboWinDoorH"
        Me.ComboWinDoorH.Size = New System.Drawing.Size(75, 21)
        Me.ComboWinDoorH.TabIndex = 51
        '
        'dlgWinDoor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(571, 248)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.LVWinDoor1)
        Me.Controls.Add(Me.LVWinDoor2)
        Me.Controls.Add(Me.LVWinDoor3)
        Me.Controls.Add(Me.PicPreviewWinDoor)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox8)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgWinDoor"
        Me.Text = "Oikema Windows & Doors"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.PicWinW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDoorW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicDoorH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicPreviewWinDoor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents OptWinDoor5 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptWinDoor1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents PicWinW As System.Windows.Forms.PictureBox
    Friend WithEvents PicWinH As System.Windows.Forms.PictureBox
    Friend WithEvents lblWinD As System.Windows.Forms.Label
    Friend WithEvents PicWinD As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PicDoorW As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PicDoorH As System.Windows.Forms.PictureBox
    Friend WithEvents PicPreviewWinDoor As System.Windows.Forms.PictureBox
    Friend WithEvents LVWinDoor3 As System.Windows.Forms.ListView
    Friend WithEvents ImageListWinDoor1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListWinDoor2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageListWinDoor3 As System.Windows.Forms.ImageList
    Friend WithEvents LVWinDoor2 As System.Windows.Forms.ListView
    Friend WithEvents LVWinDoor1 As System.Windows.Forms.ListView
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ComboWinDoorDist As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWinDoorW As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWinDoorH As System.Windows.Forms.ComboBox
End Class
