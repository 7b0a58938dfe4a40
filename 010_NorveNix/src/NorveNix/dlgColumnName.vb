' Defines a Windows Forms dialog whose constructor runs a language setup step before the designer
' code creates its controls.
Namespace NorveNix
Public Class dlgColumnName
    Public Sub New()
        ' Called before InitializeComponent, so whatever it sets up is already in effect while the
        ' controls are created.
        Utils.setActiveLanguage()

        ' Chiamata obbligatoria da Progettazione Windows Form.
        InitializeComponent()

    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOK.Click

    End Sub

    Private Sub dlgSettingName_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
