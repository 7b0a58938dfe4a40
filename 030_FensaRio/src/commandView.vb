''' <summary>
''' Numbers the view commands 0 to 4, with Cmd_None as the zero default.
''' </summary>
Public Enum commandView
    Cmd_None = 0
    Cmd_ZoomIn = 1
    Cmd_ZoomOut = 2
    Cmd_Fit = 3
    Cmd_Pan = 4

End Enum
