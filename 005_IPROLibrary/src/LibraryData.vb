''' <summary>
''' One component type of a standard's component INI row: name|data file|PN schema|description
''' schema|material file. The combo shows the name.
''' </summary>
Public Class LibraryData
    Public ReadOnly Name As String
    Public ReadOnly FileParameters As String
    Public ReadOnly CodeSchema As String
    Public ReadOnly DescrSchema As String
    Public ReadOnly FileMaterial As String

    Public Sub New(ByVal strName As String, ByVal strFileParameters As String, ByVal strCodeSchema As String, ByVal strDescrSchema As String, ByVal strFileMaterial As String)
        Name = strName.Trim()
        FileParameters = strFileParameters.Trim()
        CodeSchema = strCodeSchema.Trim()
        DescrSchema = strDescrSchema.Trim()
        FileMaterial = strFileMaterial.Trim()
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
