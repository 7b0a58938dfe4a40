<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgICVellavik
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgICVellavik))
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.lblVersionInstalled = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UltraProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLicType = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblProductName
        '
        Me.lblProductName.BackColor = System.Drawing.Color.Transparent
        Me.lblProductName.Font = New System.Drawing.Font("Arial", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.AliceBlue
        Me.lblProductName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProductName.Location = New System.Drawing.Point(218, 78)
        Me.lblProductName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(356, 44)
        Me.lblProductName.TabIndex = 27
        Me.lblProductName.Text = "IC-Vellavik 2017"
        '
        'lblVersionInstalled
        '
        Me.lblVersionInstalled.BackColor = System.Drawing.Color.Transparent
        Me.lblVersionInstalled.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersionInstalled.ForeColor = System.Drawing.Color.White
        Me.lblVersionInstalled.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVersionInstalled.Location = New System.Drawing.Point(464, 178)
        Me.lblVersionInstalled.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersionInstalled.Name = "lblVersionInstalled"
        Me.lblVersionInstalled.Size = New System.Drawing.Size(109, 27)
        Me.lblVersionInstalled.TabIndex = 33
        Me.lblVersionInstalled.Text = "15.01.01"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.Label4.ForeColor = System.Drawing.Color.Maroon
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(214, 178)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 22)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Zainstalowana wersja: "
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 6.75!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(153, 225)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(389, 64)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'UltraProgressBar
        '
        Me.UltraProgressBar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UltraProgressBar.Location = New System.Drawing.Point(155, 279)
        Me.UltraProgressBar.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraProgressBar.Name = "UltraProgressBar"
        Me.UltraProgressBar.Size = New System.Drawing.Size(188, 22)
        Me.UltraProgressBar.TabIndex = 35
        Me.UltraProgressBar.Text = "[Percent]"
        Me.UltraProgressBar.TextVisible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(403, 279)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(163, 27)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "www.dalrarel.example"
        '
        'lblLicType
        '
        Me.lblLicType.BackColor = System.Drawing.Color.Transparent
        Me.lblLicType.Font = New System.Drawing.Font("Arial", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicType.ForeColor = System.Drawing.Color.AliceBlue
        Me.lblLicType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLicType.Location = New System.Drawing.Point(245, 133)
        Me.lblLicType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicType.Name = "lblLicType"
        Me.lblLicType.Size = New System.Drawing.Size(314, 30)
        Me.lblLicType.TabIndex = 37
        Me.lblLicType.Text = "Standard License"
        '
        'dlgICVellavik
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackgroundImage = Global.TalroFen.My.Resources.Resources.SplashPL
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(600, 333)
        Me.Controls.Add(Me.lblLicType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.UltraProgressBar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblVersionInstalled)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblProductName)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgICVellavik"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Gray
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblVersionInstalled As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UltraProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblLicType As System.Windows.Forms.Label
End Class
