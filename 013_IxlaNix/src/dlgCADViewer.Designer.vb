<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCADViewer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCADViewer))
        Me.GarsavikCtrlCADViewer = New GARSAVIKCtrlCADViewer()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'GarsavikCtrlCADViewer
        '
        Me.GarsavikCtrlCADViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GarsavikCtrlCADViewer.BackColor = System.Drawing.SystemColors.Control
        Me.GarsavikCtrlCADViewer.CADFile = Nothing
        Me.GarsavikCtrlCADViewer.Location = New System.Drawing.Point(0, 0)
        Me.GarsavikCtrlCADViewer.Name = "GarsavikCtrlCADViewer"
        Me.GarsavikCtrlCADViewer.Size = New System.Drawing.Size(552, 378)
        Me.GarsavikCtrlCADViewer.TabIndex = 1
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 378)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(552, 22)
        Me.StatusStrip.TabIndex = 2
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'tsLabel
        '
        Me.tsLabel.Name = "tsLabel"
        Me.tsLabel.Size = New System.Drawing.Size(537, 17)
        Me.tsLabel.Spring = True
        Me.tsLabel.Text = "  "
        Me.tsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgCADViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(552, 400)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GarsavikCtrlCADViewer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCADViewer"
        Me.Text = "IxlaNix - DWG/DXF Viewer"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GarsavikCtrlCADViewer As GARSAVIKCtrlCADViewer
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tsLabel As System.Windows.Forms.ToolStripStatusLabel

End Class
