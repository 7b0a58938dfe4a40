<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgView))
        Me.PanelActiveCamera = New Infragistics.Win.Misc.UltraPanel()
        Me.ToggleLockToHeight = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TrackLookAt = New System.Windows.Forms.TrackBar()
        Me.TrackHeight = New System.Windows.Forms.TrackBar()
        Me.TrackRotation = New System.Windows.Forms.TrackBar()
        Me.TrackAngle = New System.Windows.Forms.TrackBar()
        Me.ComboCameraHeight = New System.Windows.Forms.ComboBox()
        Me.lblHeigth = New System.Windows.Forms.Label()
        Me.ComboCameraLookAt = New System.Windows.Forms.ComboBox()
        Me.ComboCameraAngle = New System.Windows.Forms.ComboBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblLookAtZ = New System.Windows.Forms.Label()
        Me.LblZRot = New System.Windows.Forms.Label()
        Me.UDZRotation = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAngle = New System.Windows.Forms.Label()
        Me.UltraSplitter1 = New Infragistics.Win.Misc.UltraSplitter()
        Me.PanelView = New Infragistics.Win.Misc.UltraPanel()
        Me.btnOpenSketcher = New System.Windows.Forms.Button()
        Me.SketcherCtrl = New FensaRio.SketcherCtrl()
        Me.PanelActiveCamera.ClientArea.SuspendLayout()
        Me.PanelActiveCamera.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackLookAt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UDZRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelView.ClientArea.SuspendLayout()
        Me.PanelView.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelActiveCamera
        '
        '
        'PanelActiveCamera.ClientArea
        '
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.ToggleLockToHeight)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PictureBox3)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.TrackLookAt)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.TrackHeight)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.TrackRotation)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.TrackAngle)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.ComboCameraHeight)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.lblHeigth)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.ComboCameraLookAt)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.ComboCameraAngle)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PictureBox4)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PictureBox2)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.PictureBox1)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.lblLookAtZ)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.LblZRot)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.UDZRotation)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.Label2)
        Me.PanelActiveCamera.ClientArea.Controls.Add(Me.lblAngle)
        Me.PanelActiveCamera.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelActiveCamera.Enabled = False
        Me.PanelActiveCamera.Location = New System.Drawing.Point(0, 0)
        Me.PanelActiveCamera.Name = "PanelActiveCamera"
        Me.PanelActiveCamera.Size = New System.Drawing.Size(146, 352)
        Me.PanelActiveCamera.TabIndex = 1
        '
        'ToggleLockToHeight
        '
        Me.ToggleLockToHeight.Appearance = System.Windows.Forms.Appearance.Button
        Me.ToggleLockToHeight.FlatAppearance.BorderSize = 0
        Me.ToggleLockToHeight.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.ToggleLockToHeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ToggleLockToHeight.Image = My.Resources.Resources._013_lock
        Me.ToggleLockToHeight.Location = New System.Drawing.Point(8, 278)
        Me.ToggleLockToHeight.Name = "ToggleLockToHeight"
        Me.ToggleLockToHeight.Size = New System.Drawing.Size(21, 21)
        Me.ToggleLockToHeight.TabIndex = 2
        Me.ToggleLockToHeight.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(38, 199)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox3.TabIndex = 11
        Me.PictureBox3.TabStop = False
        '
        'TrackLookAt
        '
        Me.TrackLookAt.AutoSize = False
        Me.TrackLookAt.Location = New System.Drawing.Point(3, 307)
        Me.TrackLookAt.Maximum = 2000
        Me.TrackLookAt.Minimum = 500
        Me.TrackLookAt.Name = "TrackLookAt"
        Me.TrackLookAt.Size = New System.Drawing.Size(137, 28)
        Me.TrackLookAt.SmallChange = 10
        Me.TrackLookAt.TabIndex = 55
        Me.TrackLookAt.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackLookAt.Value = 500
        '
        'TrackHeight
        '
        Me.TrackHeight.AutoSize = False
        Me.TrackHeight.Location = New System.Drawing.Point(3, 228)
        Me.TrackHeight.Maximum = 2000
        Me.TrackHeight.Minimum = 500
        Me.TrackHeight.Name = "TrackHeight"
        Me.TrackHeight.Size = New System.Drawing.Size(137, 28)
        Me.TrackHeight.SmallChange = 10
        Me.TrackHeight.TabIndex = 54
        Me.TrackHeight.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackHeight.Value = 500
        '
        'TrackRotation
        '
        Me.TrackRotation.AutoSize = False
        Me.TrackRotation.Location = New System.Drawing.Point(3, 155)
        Me.TrackRotation.Maximum = 359
        Me.TrackRotation.Name = "TrackRotation"
        Me.TrackRotation.Size = New System.Drawing.Size(137, 28)
        Me.TrackRotation.SmallChange = 10
        Me.TrackRotation.TabIndex = 54
        Me.TrackRotation.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TrackAngle
        '
        Me.TrackAngle.AutoSize = False
        Me.TrackAngle.Location = New System.Drawing.Point(3, 83)
        Me.TrackAngle.Maximum = 90
        Me.TrackAngle.Minimum = 30
        Me.TrackAngle.Name = "TrackAngle"
        Me.TrackAngle.Size = New System.Drawing.Size(137, 28)
        Me.TrackAngle.SmallChange = 10
        Me.TrackAngle.TabIndex = 2
        Me.TrackAngle.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackAngle.Value = 30
        '
        'ComboCameraHeight
        '
        Me.ComboCameraHeight.FormattingEnabled = True
        Me.ComboCameraHeight.Location = New System.Drawing.Point(79, 201)
        Me.ComboCameraHeight.Name = "ComboCameraHeight"
        Me.ComboCameraHeight.Size = New System.Drawing.Size(52, 21)
        Me.ComboCameraHeight.TabIndex = 52
        '
        'lblHeigth
        '
        Me.lblHeigth.AutoSize = True
        Me.lblHeigth.Location = New System.Drawing.Point(8, 186)
        Me.lblHeigth.Name = "lblHeigth"
        Me.lblHeigth.Size = New System.Drawing.Size(38, 13)
        Me.lblHeigth.TabIndex = 5
        Me.lblHeigth.Text = "Heigth"
        '
        'ComboCameraLookAt
        '
        Me.ComboCameraLookAt.FormattingEnabled = True
        Me.ComboCameraLookAt.Location = New System.Drawing.Point(79, 280)
        Me.ComboCameraLookAt.Name = "ComboCameraLookAt"
        Me.ComboCameraLookAt.Size = New System.Drawing.Size(52, 21)
        Me.ComboCameraLookAt.TabIndex = 53
        '
        'ComboCameraAngle
        '
        Me.ComboCameraAngle.FormattingEnabled = True
        Me.ComboCameraAngle.Items.AddRange(New Object() {"30", "45", "60", "70", "90"})
        Me.ComboCameraAngle.Location = New System.Drawing.Point(79, 56)
        Me.ComboCameraAngle.Name = "ComboCameraAngle"
        Me.ComboCameraAngle.Size = New System.Drawing.Size(52, 21)
        Me.ComboCameraAngle.TabIndex = 51
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(38, 51)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox4.TabIndex = 12
        Me.PictureBox4.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(38, 275)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(38, 127)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 26)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'lblLookAtZ
        '
        Me.lblLookAtZ.AutoSize = True
        Me.lblLookAtZ.Location = New System.Drawing.Point(8, 259)
        Me.lblLookAtZ.Name = "lblLookAtZ"
        Me.lblLookAtZ.Size = New System.Drawing.Size(78, 13)
        Me.lblLookAtZ.TabIndex = 9
        Me.lblLookAtZ.Text = "Look At Heigth"
        '
        'LblZRot
        '
        Me.LblZRot.AutoSize = True
        Me.LblZRot.Location = New System.Drawing.Point(8, 114)
        Me.LblZRot.Name = "LblZRot"
        Me.LblZRot.Size = New System.Drawing.Size(47, 13)
        Me.LblZRot.TabIndex = 7
        Me.LblZRot.Text = "Rotation"
        '
        'UDZRotation
        '
        Me.UDZRotation.Location = New System.Drawing.Point(79, 129)
        Me.UDZRotation.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.UDZRotation.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.UDZRotation.Name = "UDZRotation"
        Me.UDZRotation.Size = New System.Drawing.Size(52, 20)
        Me.UDZRotation.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(31, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Active Camera"
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(8, 39)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(34, 13)
        Me.lblAngle.TabIndex = 3
        Me.lblAngle.Text = "Angle"
        '
        'UltraSplitter1
        '
        Me.UltraSplitter1.Location = New System.Drawing.Point(146, 0)
        Me.UltraSplitter1.Name = "UltraSplitter1"
        Me.UltraSplitter1.RestoreExtent = 146
        Me.UltraSplitter1.Size = New System.Drawing.Size(6, 352)
        Me.UltraSplitter1.TabIndex = 2
        '
        'PanelView
        '
        '
        'PanelView.ClientArea
        '
        Me.PanelView.ClientArea.Controls.Add(Me.btnOpenSketcher)
        Me.PanelView.ClientArea.Controls.Add(Me.SketcherCtrl)
        Me.PanelView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelView.Location = New System.Drawing.Point(152, 0)
        Me.PanelView.Name = "PanelView"
        Me.PanelView.Size = New System.Drawing.Size(349, 352)
        Me.PanelView.TabIndex = 3
        '
        'btnOpenSketcher
        '
        Me.btnOpenSketcher.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenSketcher.Image = CType(resources.GetObject("btnOpenSketcher.Image"), System.Drawing.Image)
        Me.btnOpenSketcher.Location = New System.Drawing.Point(324, 327)
        Me.btnOpenSketcher.Name = "btnOpenSketcher"
        Me.btnOpenSketcher.Size = New System.Drawing.Size(25, 25)
        Me.btnOpenSketcher.TabIndex = 1
        Me.btnOpenSketcher.UseVisualStyleBackColor = True
        '
        'SketcherCtrl
        '
        Me.SketcherCtrl.BackColor = System.Drawing.SystemColors.Control
        Me.SketcherCtrl.CADFile = Nothing
        Me.SketcherCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SketcherCtrl.ImageReferenceFile = Nothing
        Me.SketcherCtrl.Location = New System.Drawing.Point(0, 0)
        Me.SketcherCtrl.Name = "SketcherCtrl"
        Me.SketcherCtrl.Size = New System.Drawing.Size(349, 352)
        Me.SketcherCtrl.SnapActive = False
        Me.SketcherCtrl.SnapEnabled = False
        Me.SketcherCtrl.TabIndex = 0
        Me.SketcherCtrl.Units = WW.Cad.Model.DrawingUnits.Centimeters
        '
        'dlgView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 352)
        Me.Controls.Add(Me.PanelView)
        Me.Controls.Add(Me.UltraSplitter1)
        Me.Controls.Add(Me.PanelActiveCamera)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "dlgView"
        Me.Text = "Panoramic View"
        Me.PanelActiveCamera.ClientArea.ResumeLayout(False)
        Me.PanelActiveCamera.ClientArea.PerformLayout()
        Me.PanelActiveCamera.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackLookAt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackAngle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UDZRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelView.ClientArea.ResumeLayout(False)
        Me.PanelView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelActiveCamera As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents lblLookAtZ As System.Windows.Forms.Label
    Friend WithEvents LblZRot As System.Windows.Forms.Label
    Friend WithEvents lblHeigth As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents UltraSplitter1 As Infragistics.Win.Misc.UltraSplitter
    Friend WithEvents PanelView As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents SketcherCtrl As FensaRio.SketcherCtrl
    Friend WithEvents btnOpenSketcher As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents UDZRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboCameraLookAt As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCameraHeight As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCameraAngle As System.Windows.Forms.ComboBox
    Friend WithEvents TrackRotation As System.Windows.Forms.TrackBar
    Friend WithEvents TrackAngle As System.Windows.Forms.TrackBar
    Friend WithEvents TrackHeight As System.Windows.Forms.TrackBar
    Friend WithEvents TrackLookAt As System.Windows.Forms.TrackBar
    Friend WithEvents ToggleLockToHeight As System.Windows.Forms.CheckBox
End Class
