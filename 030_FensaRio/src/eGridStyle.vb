''' <summary>
''' Grid styles with implicit values: Lines is 0 and so the default, Dots is 1.
''' </summary>
Public Enum eGridStyle
    Lines
    Dots
End Enum
