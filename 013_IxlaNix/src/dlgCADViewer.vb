Public Class dlgCADViewer
    Private strCadFile As String   'stores the path of the file to display

    ''' <summary>
    ''' Takes FileString and passes on to the Control
    ''' </summary>
    ''' <value>String containing Path\Filename.ext</value>
    Public WriteOnly Property CADFile As String
        Set(value As String)
            ' Only stored here; the control receives it in Load, so setting it after the form is
            ' shown has no effect.
            strCadFile = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the File to be displayed to the Control and updates the Caption
    ''' </summary>
    Private Sub dlgCADViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' May be Nothing when no file was chosen.
        GarsavikCtrlCADViewer.CADFile = strCadFile
        tsLabel.Text = strCadFile
    End Sub

    ''' <summary>
    ''' Frees any References on the Form before closing
    ''' </summary>
    Private Sub dlgCADViewer_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dispose()
    End Sub
End Class
