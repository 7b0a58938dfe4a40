''' <summary>
''' One custom property as title and value, as 028's tCustomData; both fields default to Nothing.
''' </summary>
Public Structure tCustomData
    Public strTitle As String
    Public strValue As String
End Structure
