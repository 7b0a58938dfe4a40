Imports IPROUserInput

''' <summary>Adds the drawings the user picks to the print list (%TEMP%\PrintList.log, one path a line) that 024 prints.</summary>
Public Class IPROPrintMgr

    Public Sub StartPrintManager(ByVal objApp As Object)
        Dim files As String() = PickFiles(New OpenFileDialog With {.Multiselect = True,
            .Filter = "Drawings (*.icd;*.dxf;*.dwg)|*.icd;*.dxf;*.dwg|All files (*.*)|*.*"})
        If files.Length = 0 Then Exit Sub
        IO.File.AppendAllLines(Environ("TEMP") & "\PrintList.log", files, System.Text.Encoding.Default)
    End Sub

End Class
