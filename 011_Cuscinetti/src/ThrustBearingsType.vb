''' <summary>
''' The thrust bearing kinds as the dialog's thrust options number them (Tag 1 to 4).
''' </summary>
Public Enum ThrustBearingsType
    TA = 1
    TDA = 2
    TP = 3
    TS = 4
End Enum
