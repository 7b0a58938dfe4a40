Public Class dlgUpdateParts

    ''' <summary>
    ''' Language is set before the form is built.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stop only closes the dialog.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Me.Close()
    End Sub

    Private Sub dlgUpdateParts_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
