''' <summary>
''' Sets the active language before the dialog's controls are initialized.
''' </summary>
Public Class dlgBadSelection

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

End Class
