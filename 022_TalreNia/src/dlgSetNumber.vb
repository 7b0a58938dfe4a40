''' <summary>
''' Sets the counter of a project and serial: the number entered is the next one given.
''' </summary>
Public Class dlgSetNumber
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboProject As New ComboBox With {.Name = "ComboProject", .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents ComboSerial As New ComboBox With {.Name = "ComboSerial", .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend txtNumber As New TextBox With {.Name = "txtNumber"}
    Friend WithEvents btnOk As Button

    Public Sub New()
        Text = "Set number"
        AddRow(Me, "Project", ComboProject, 0)
        AddRow(Me, "Serial", ComboSerial, 1)
        AddRow(Me, My.Resources.SN_SERIALSCURRENT, txtNumber, 2)
        btnOk = AddOkCancel(Me, 3)
        PopulateNumberingCombos(ComboProject, ComboSerial)
    End Sub

    ''' <summary>
    ''' The box is prefilled with the pair's current counter so the user edits from it. Changing
    ''' either combo overwrites anything already typed.
    ''' </summary>
    Private Sub Combo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboProject.SelectedIndexChanged, ComboSerial.SelectedIndexChanged
        If ComboProject.SelectedItem IsNot Nothing And ComboSerial.SelectedItem IsNot Nothing Then
            txtNumber.Text = GetSerialNumberValue(ComboProject.SelectedItem.Name, ComboSerial.SelectedItem.Name)
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If ComboProject.SelectedItem IsNot Nothing And ComboSerial.SelectedItem IsNot Nothing Then
            ' Val reads only the leading number, so "25x" gives 25. Empty or non-numeric text
            ' gives 0, and 0 is stored as the counter without a check.
            SetSerialNumberCount(ComboProject.SelectedItem.Name, ComboSerial.SelectedItem.Name, Val(txtNumber.Text))
            ' Nothing is saved unless both combos have a selection, and then the dialog stays
            ' open.
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
