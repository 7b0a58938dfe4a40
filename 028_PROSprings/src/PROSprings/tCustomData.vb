' Pairs a title string with a value string in one small value-type record.
Namespace PROSprings
    Public Structure tCustomData
        Public strTitle As String
        Public strValue As String
    End Structure
End Namespace
