''' <summary>
''' Reserves the numbers of a project and serial from the current one up to the end entered: each
''' is logged as reserved and the counter moves past them, so numbering skips the range.
''' </summary>
Public Class dlgReserveNumbers
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboProject As New ComboBox With {.Name = "ComboProject", .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents ComboSerial As New ComboBox With {.Name = "ComboSerial", .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend txtCurrent As New TextBox With {.Name = "txtCurrent", .ReadOnly = True}
    Friend txtEnd As New TextBox With {.Name = "txtEnd"}
    Friend WithEvents btnOk As Button

    Public Sub New()
        Text = "Reserve numbers"
        AddRow(Me, "Project", ComboProject, 0)
        AddRow(Me, "Serial", ComboSerial, 1)
        AddRow(Me, My.Resources.SN_SERIALSCURRENT, txtCurrent, 2)
        AddRow(Me, My.Resources.SN_SERIALSEND, txtEnd, 3)
        btnOk = AddOkCancel(Me, 4)
        PopulateNumberingCombos(ComboProject, ComboSerial)
    End Sub

    ''' <summary>
    ''' The current counter depends on both the project and the serial, so a change to either combo
    ''' refreshes it. It is only read once both have a selection.
    ''' </summary>
    Private Sub Combo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboProject.SelectedIndexChanged, ComboSerial.SelectedIndexChanged
        If ComboProject.SelectedItem IsNot Nothing And ComboSerial.SelectedItem IsNot Nothing Then
            txtCurrent.Text = GetSerialNumberValue(ComboProject.SelectedItem.Name, ComboSerial.SelectedItem.Name)
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim cProject As ComboNumbering = ComboProject.SelectedItem
        Dim cSerial As ComboNumbering = ComboSerial.SelectedItem
        If cProject IsNot Nothing And cSerial IsNot Nothing Then
            ' VB evaluates the For bounds once, so the range stays fixed even if logging moves the
            ' counter. For example, current 12 and end 15 logs 12, 13, 14 and 15. An end below the
            ' current value, or empty text (which Val reads as 0), logs nothing but still returns
            ' OK.
            For iNumber As Integer = GetSerialNumberValue(cProject.Name, cSerial.Name) To Val(txtEnd.Text)
                ' Each entry is logged as the project's number followed by the serial's formatted
                ' number, tagged with the reserved-table resource.
                IncreaseFileNumbering(cProject.Name, cSerial.Name, cProject.Number & FormatSerial(cSerial.Name, iNumber), My.Resources.SN_TABLE_RESERVED)
            Next
            ' OK is only set when both combos have a selection; otherwise the dialog stays open.
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
