' The progress window of the installer while it copies the extra files.
Public Class dlgCopyFiles
    Inherits Form

    Public ProgressBar As New ProgressBar With {.Dock = DockStyle.Top}
    Public lblFileName As New Label With {.Dock = DockStyle.Fill}

    Public Sub New()
        Size = New Size(500, 100)
        Controls.AddRange(New Control() {lblFileName, ProgressBar})
    End Sub
End Class
