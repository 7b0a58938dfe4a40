''' <summary>
''' One custom property as title and value (the part's own copy of 028's structure).
''' </summary>
Public Structure tCustomData
    Public strTitle As String
    Public strValue As String
End Structure
