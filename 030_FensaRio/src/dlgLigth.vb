''' <summary>Edits one light of the sketch: power, height, lamp type, light type and direction.</summary>
Public Class dlgLigth
    Inherits Form

    Friend ReadOnly UDPower As New NumericUpDown With {.Maximum = 100000, .Location = New Point(110, 10)}
    Friend ReadOnly txtHeight As New TextBox With {.Location = New Point(110, 40)}
    Friend ReadOnly UDTypeLamp As New NumericUpDown With {.Minimum = 1, .Maximum = 4, .Location = New Point(110, 70)}
    Friend ReadOnly UDTypeLight As New NumericUpDown With {.Minimum = 1, .Maximum = 3, .Location = New Point(110, 100)}
    Friend ReadOnly UDDirection As New NumericUpDown With {.Minimum = 1, .Maximum = 2, .Location = New Point(110, 130)}
    Friend WithEvents btnOk As New Button With {.Text = "OK", .Location = New Point(110, 165), .DialogResult = DialogResult.OK}
    Private m_cLigth As Ligth

    Public Sub New()
        Text = "Light"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(240, 200)
        AcceptButton = btnOk
        Dim y As Integer = 12
        For Each s In {"Power", "Height", "Lamp type", "Light type", "Direction"}
            Controls.Add(New Label With {.Text = s, .Location = New Point(10, y), .AutoSize = True})
            y += 30
        Next
        Controls.AddRange({UDPower, txtHeight, UDTypeLamp, UDTypeLight, UDDirection, btnOk})
    End Sub

    ''' <summary>
    ''' Setting this keeps the light that OK later writes back to and loads its values into the
    ''' controls, so it must be set before OK is clicked.
    ''' </summary>
    Public WriteOnly Property ActiveLigth As Ligth
        Set(value As Ligth)
            m_cLigth = value
            ' NumericUpDown.Value throws outside Minimum to Maximum, so each value is clamped
            ' first; a power of 150000 shows as 100000, and a lamp type of 0 shows as 1.
            UDPower.Value = Math.Max(UDPower.Minimum, Math.Min(UDPower.Maximum, value.Power))
            txtHeight.Text = value.Height.ToString()
            UDTypeLamp.Value = Math.Max(1, Math.Min(4, value.TypeLamp))
            UDTypeLight.Value = Math.Max(1, Math.Min(3, value.TypeLight))
            UDDirection.Value = Math.Max(1, Math.Min(2, value.Direction))
        End Set
    End Property

    ''' <summary>
    ''' Writes each control's value back into the light given to ActiveLigth, then closes the
    ''' dialog.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        m_cLigth.Power = CInt(UDPower.Value)
        ' Val reads only a dot as the decimal separator, so "2,5" becomes 2.5 after the Replace,
        ' and non-numeric text gives 0.
        m_cLigth.Height = Val(txtHeight.Text.Replace(",", "."))
        m_cLigth.TypeLamp = CInt(UDTypeLamp.Value)
        m_cLigth.TypeLight = CInt(UDTypeLight.Value)
        m_cLigth.Direction = CInt(UDDirection.Value)
        Close()
    End Sub
End Class
