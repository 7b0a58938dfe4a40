''' <summary>
''' Sets the active language before building the form's controls.
''' </summary>
Public Class dlgBadSelection

    Public Sub New()
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

End Class
