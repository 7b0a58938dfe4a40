' The add-in's settings dialog (btnSettings): what a catalogue drop does, read back by
' Placement.OnDragDropCreateCustomSteel as "DropBehavior" (0 always the dialog, 1 the dialog only
' when nothing lies under the drop, 2 the saved settings without the dialog).
Public Class dlgSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboDropBehavior As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 10, .Top = 10, .Width = 300}
    Friend WithEvents btnOk As New Button With {.Text = "OK", .Left = 235, .Top = 45}

    Public Sub New()
        Text = "Settings"
        ClientSize = New Drawing.Size(320, 80)
        ComboDropBehavior.Items.AddRange(New Object() {"Open the dialog", "Open the dialog when dropped on empty space", "Use the saved settings"})
        ComboDropBehavior.SelectedIndex = Math.Max(0, Math.Min(2, CInt(Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", "0")))))
        Controls.AddRange(New Control() {ComboDropBehavior, btnOk})
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        SaveSetting("IronPROXT-CustomSteels", "Dialog", "DropBehavior", CStr(ComboDropBehavior.SelectedIndex))
        Close()
    End Sub
End Class
