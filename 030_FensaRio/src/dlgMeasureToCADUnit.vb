''' <summary>
''' Clicking OK just closes the dialog, with no other action taken in this handler.
''' </summary>
Public Class dlgMeasureToCADUnit

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click

        Me.Close()

    End Sub

End Class
