<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgIPROSplash2012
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgIPROSplash2012))
        Me.UltraProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblInit = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'UltraProgressBar
        '
        resources.ApplyResources(Me.UltraProgressBar, "UltraProgressBar")
        Me.UltraProgressBar.Name = "UltraProgressBar"
        Me.UltraProgressBar.TextVisible = False
        '
        'lblInit
        '
        resources.ApplyResources(Me.lblInit, "lblInit")
        Me.lblInit.BackColor = System.Drawing.Color.Transparent
        Me.lblInit.Name = "lblInit"
        '
        'lblProductName
        '
        resources.ApplyResources(Me.lblProductName, "lblProductName")
        Me.lblProductName.BackColor = System.Drawing.Color.Transparent
        Me.lblProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblProductName.Name = "lblProductName"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'dlgIPROSplash2012
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.ironpro01
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.lblInit)
        Me.Controls.Add(Me.UltraProgressBar)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "dlgIPROSplash2012"
        Me.ShowInTaskbar = False
        Me.TransparencyKey = System.Drawing.Color.LightPink
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblInit As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
