''' <summary>Asks the name of a preset to save: txtSettingName, OK and Cancel.</summary>
Public Class dlgSettingName
    Inherits Form

    ''' <summary>
    ''' Friend, so the caller can read the typed name after ShowDialog returns.
    ''' </summary>
    Friend WithEvents txtSettingName As New TextBox With {.Left = 12, .Top = 12, .Width = 260}

    Public Sub New()
        Text = "Setting name"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(284, 78)
        ' Each button's DialogResult closes the form with that result; AcceptButton and
        ' CancelButton tie Enter and Esc to them.
        Dim btnOk As New Button With {.Text = "OK", .Left = 116, .Top = 44, .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .Left = 197, .Top = 44, .DialogResult = DialogResult.Cancel}
        Controls.AddRange({txtSettingName, btnOk, btnCancel})
        AcceptButton = btnOk : CancelButton = btnCancel
    End Sub
End Class
