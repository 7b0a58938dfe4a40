''' <summary>
''' Numbers each command kind explicitly from 0 to 11, so Cmd_None, being zero, is the value an
''' unassigned commandType variable holds.
''' </summary>
Public Enum commandType
    Cmd_None = 0
    Cmd_Select = 1
    Cmd_PlaceWall = 2
    Cmd_PlacePolygon = 3
    Cmd_PlacePolygonCaptured = 4
    Cmd_PlaceWinDoor = 5
    Cmd_PlaceCamera = 6
    Cmd_PlaceLigth = 7
    Cmd_ActivateCamera = 8
    Cmd_Measure = 9
    Cmd_MeasureToUOM = 10
    Cmd_MeasureToScaleRefImage = 11


End Enum
