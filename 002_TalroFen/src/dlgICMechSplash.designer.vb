<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgICMechSplash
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgICMechSplash))
        Me.lblVersionInstalled = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UltraProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblVersionInstalled
        '
        Me.lblVersionInstalled.BackColor = System.Drawing.Color.Transparent
        Me.lblVersionInstalled.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblVersionInstalled.ForeColor = System.Drawing.Color.Navy
        Me.lblVersionInstalled.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVersionInstalled.Location = New System.Drawing.Point(471, 186)
        Me.lblVersionInstalled.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVersionInstalled.Name = "lblVersionInstalled"
        Me.lblVersionInstalled.Size = New System.Drawing.Size(97, 18)
        Me.lblVersionInstalled.TabIndex = 34
        Me.lblVersionInstalled.Text = "15.01.01"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 14.25!)
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(225, 182)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 24)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Installed Version :"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 6.75!)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(135, 218)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(389, 64)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'UltraProgressBar
        '
        Me.UltraProgressBar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UltraProgressBar.Location = New System.Drawing.Point(229, 271)
        Me.UltraProgressBar.Margin = New System.Windows.Forms.Padding(4)
        Me.UltraProgressBar.Name = "UltraProgressBar"
        Me.UltraProgressBar.Size = New System.Drawing.Size(328, 22)
        Me.UltraProgressBar.TabIndex = 35
        Me.UltraProgressBar.Text = "[Percent]"
        Me.UltraProgressBar.TextVisible = False
        '
        'lblProductName
        '
        Me.lblProductName.BackColor = System.Drawing.Color.Transparent
        Me.lblProductName.Font = New System.Drawing.Font("Arial", 19.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblProductName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProductName.Location = New System.Drawing.Point(214, 74)
        Me.lblProductName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(360, 41)
        Me.lblProductName.TabIndex = 36
        Me.lblProductName.Text = "DalraRel Mechanical"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 19.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(424, 117)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 44)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "2017"
        '
        'dlgICMechSplash
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = Global.TalroFen.My.Resources.Resources.SplashICMech
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(600, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UltraProgressBar)
        Me.Controls.Add(Me.lblVersionInstalled)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgICMechSplash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Gray
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblVersionInstalled As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UltraProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
