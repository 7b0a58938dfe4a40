''' <summary>
''' Form class handling its own Load event with an empty handler, so loading adds no behaviour.
''' </summary>
Public Class dlgIPROSplash

    Private Sub dlgIPROSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
