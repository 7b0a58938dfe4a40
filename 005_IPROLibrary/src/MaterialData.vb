''' <summary>
''' One material of a material file row: name|density|texture. The combo shows the name.
''' </summary>
Public Class MaterialData
    Public ReadOnly Name As String
    Public ReadOnly Density As Double
    Public ReadOnly Texture As String

    Public Sub New(ByVal strName As String, ByVal dblDensity As Double, ByVal strTexture As String)
        Name = strName
        Density = dblDensity
        Texture = strTexture
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
