<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressWindow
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
    Me.ProgressBar = New System.Windows.Forms.ProgressBar()
    Me.lblUpdateStatusLabel = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'ProgressBar
    '
    Me.ProgressBar.Location = New System.Drawing.Point(13, 55)
    Me.ProgressBar.Name = "ProgressBar"
    Me.ProgressBar.Size = New System.Drawing.Size(702, 23)
    Me.ProgressBar.TabIndex = 0
    '
    'lblUpdateStatusLabel
    '
    Me.lblUpdateStatusLabel.Location = New System.Drawing.Point(13, 32)
    Me.lblUpdateStatusLabel.Name = "lblUpdateStatusLabel"
    Me.lblUpdateStatusLabel.Size = New System.Drawing.Size(702, 20)
    Me.lblUpdateStatusLabel.TabIndex = 1
    '
    'ProgressWindow
    '
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(731, 90)
    Me.ControlBox = False
    Me.Controls.Add(Me.lblUpdateStatusLabel)
    Me.Controls.Add(Me.ProgressBar)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ProgressWindow"
    Me.ShowIcon = False
    Me.Text = "IRONPRO O-RING UPDATE"
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents ProgressBar As System.Windows.Forms.ProgressBar
  Private WithEvents lblUpdateStatusLabel As System.Windows.Forms.Label

End Class
