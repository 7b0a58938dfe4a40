''' <summary>
''' Modeless status window of a drill run: progress, the drilling elements and holes counted, the
''' current step, an ACIS warning; Cancel stops the run, then reads Close and the timer closes it.
''' </summary>
Public Class dlgDrillStatus
    Inherits System.Windows.Forms.Form

    Public WithEvents ProgressBar As New System.Windows.Forms.ProgressBar
    Public WithEvents lblDrillingElms As New System.Windows.Forms.Label
    Public WithEvents lblHoles As New System.Windows.Forms.Label
    Public WithEvents lblAcisPart As New System.Windows.Forms.Label
    Public WithEvents btnCancel As New System.Windows.Forms.Button
    Public WithEvents StatusStrip As New System.Windows.Forms.StatusStrip
    Public WithEvents tsLblStatus As New System.Windows.Forms.ToolStripLabel
    Public WithEvents ErrorProvider As New System.Windows.Forms.ErrorProvider
    Public WithEvents TimerAutoClose As New System.Windows.Forms.Timer

    ''' <summary>The run this window reports on; Cancel stops it.</summary>
    Public Property IPRODrill As Global.IPRODrill.IPRODrill

    ''' <summary>The number of drilling elements the run shows in lblDrillingElms.</summary>
    Public ReadOnly Property NumberOfDrillingElements() As Integer
        Get
            Return CInt(Val(lblDrillingElms.Text))
        End Get
    End Property

    Public Sub New()
        Text = "IPRODrill"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(320, 150)
        Dim lblD As New Label With {.Text = "Drilling elements:", .Location = New Point(12, 12), .AutoSize = True}
        Dim lblH As New Label With {.Text = "Holes:", .Location = New Point(12, 36), .AutoSize = True}
        lblDrillingElms.SetBounds(130, 12, 60, 20) : lblDrillingElms.Text = "0"
        lblHoles.SetBounds(130, 36, 60, 20) : lblHoles.Text = "0"
        lblAcisPart.SetBounds(200, 12, 100, 20) : lblAcisPart.Text = "ACIS" : lblAcisPart.Visible = False
        ProgressBar.SetBounds(12, 62, 296, 20)
        btnCancel.SetBounds(233, 90, 75, 23) : btnCancel.Text = "Cancel"
        StatusStrip.Items.Add(tsLblStatus)
        ErrorProvider.ContainerControl = Me
        TimerAutoClose.Interval = 3000
        Controls.AddRange(New Control() {lblD, lblH, lblDrillingElms, lblHoles, lblAcisPart, ProgressBar, btnCancel, StatusStrip})
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If IPRODrill IsNot Nothing AndAlso IPRODrill.PRODrillIsWorking Then
            IPRODrill.StopElaboration = True
        Else
            Close()
        End If
    End Sub

    Private Sub TimerAutoClose_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAutoClose.Tick
        TimerAutoClose.Enabled = False
        Close()
    End Sub
End Class
