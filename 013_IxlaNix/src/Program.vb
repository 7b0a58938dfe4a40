Module Program
    ''' <summary>
    ''' Main Entry Point of the Application
    ''' Takes the File from the command line or from an open dialog
    ''' and displays it.
    ''' </summary>
    <STAThread()> _
    Public Sub Main(ByVal args As String())
        Dim strCad As String = Nothing

        ' Zero or several arguments both fall back to the dialog.
        If args.Length <> 1 Then
            Dim ofd As New OpenFileDialog
            ofd.Filter = "AutoCad files (*.dwg, *.dxf)|*.dxf;*.dwg"
            ' On cancel strCad stays Nothing and the viewer still opens.
            If ofd.ShowDialog = DialogResult.OK Then
                strCad = ofd.FileName
            End If
        Else
            strCad = args(0)
        End If

        Dim dlgViewer As New dlgCADViewer
        dlgViewer.CADFile = strCad
        dlgViewer.ShowDialog()
    End Sub
End Module
