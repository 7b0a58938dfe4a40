''' <summary>
''' One normative of the bearing catalogue (a line "data file|name|description|material file" of the INI),
''' after 023's NormativeData. Lists show it by its name.
''' </summary>
Public Class NormativeData
    Public ReadOnly Name As String
    Public ReadOnly FileDim As String
    Public ReadOnly Description As String
    Public ReadOnly FileMat As String
    Sub New(strName As String, strFile As String, strDescr As String, strMathfile As String)
        Name = strName.Trim : FileDim = strFile.Trim : Description = strDescr.Trim : FileMat = strMathfile.Trim
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
