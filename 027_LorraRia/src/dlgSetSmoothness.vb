' The smoothness dialog OnDragDropSetSmoothness opens: one number (txtSmoothness) and OK / Cancel.
Public Class dlgSetSmoothness
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The NumericUpDown clamps entries to 0 through 100 and starts at 33 for each new dialog.
    ''' </summary>
    Friend WithEvents txtSmoothness As New NumericUpDown With {.Minimum = 0, .Maximum = 100, .Value = 33, .Location = New Point(12, 12)}
    ''' <summary>
    ''' Setting DialogResult lets the button close a modal dialog with OK without any click handler.
    ''' </summary>
    Friend WithEvents btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(12, 44)}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(96, 44)}

    Public Sub New()
        Text = "Smoothness"
        ClientSize = New Size(184, 80)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.AddRange({txtSmoothness, btnOk, btnCancel})
        ' Enter presses OK and Esc presses Cancel.
        AcceptButton = btnOk : CancelButton = btnCancel
    End Sub
End Class
