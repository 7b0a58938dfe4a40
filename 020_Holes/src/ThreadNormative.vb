''' <summary>A thread standard of NPTRules.ini (Name|Label|Thread table|Imperial); the combo shows its name.
''' Imperial 1 means the table's sizes are in inches.</summary>
Public Class ThreadNormative
    Public ReadOnly Name As String
    Public ReadOnly Label As String
    Public ReadOnly FileName As String
    Public ReadOnly IsImperial As Boolean

    Public Sub New(ByVal strName As String, ByVal strLabel As String, ByVal strFileName As String, ByVal strImperial As String)
        Name = strName : Label = strLabel : FileName = strFileName : IsImperial = Val(strImperial) <> 0
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
