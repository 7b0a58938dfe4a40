Public Class dlgSetINIDataFile

    ''' <summary>
    ''' Der Konstruktor selbst
    ''' </summary>
    Public Sub New()
        Utils.setActiveLanguage()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK tells the caller to read txtSchema; any other close leaves no OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
