' The name dialog dlgConfigUsingCustoms opens to save a search: one text (txtSettingName) and OK / Cancel.
Public Class dlgSettingName
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSettingName As New TextBox With {.Location = New Point(12, 12), .Width = 260}
    Friend WithEvents btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(116, 44)}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(197, 44)}

    Public Sub New()
        Text = "Name"
        ClientSize = New Size(284, 80)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.AddRange({txtSettingName, btnOk, btnCancel})
        AcceptButton = btnOk : CancelButton = btnCancel
    End Sub
End Class
