''' <summary>
''' Form class whose Load handler is empty, so showing it runs no custom code.
''' </summary>
Public Class dlgIPROSplash2012

    Private Sub dlgIPROSplash2012_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
