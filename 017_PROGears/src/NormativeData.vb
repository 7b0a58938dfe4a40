''' <summary>
''' The catalogue rows and codes the gear tables use, beside PanelClasses.vb's bevel rows: one type
''' of a family (Main_*.ini: file|description|...), a rack section, and the tab/family/DIN numbers.
''' </summary>
Public Class NormativeDataSpur
    Public ReadOnly Description As String, File As String, Material As String, CodeConf As String, Density As Double
    Public Sub New(strDescr As String, strFile As String, strMat As String, strCodeConf As String, dDensity As Double)
        Description = strDescr.Trim : File = strFile.Trim : Material = strMat.Trim : CodeConf = strCodeConf.Trim : Density = dDensity
    End Sub
    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class

''' <summary>A rack type: the same row layout as a spur type.</summary>
Public Class NormativeDataRack
    Inherits NormativeDataSpur
    Public Sub New(strDescr As String, strFile As String, strMat As String, strCodeConf As String, dDensity As Double)
        MyBase.New(strDescr, strFile, strMat, strCodeConf, dDensity)
    End Sub
End Class

''' <summary>A pulley type: file|description|pitch (e.g. 8M)|code|belt width.</summary>
Public Class NormativeDataPulley
    Public ReadOnly Description As String, File As String, PAS As String, CodeConf As String, LCinghia As Double
    Public Sub New(strDescr As String, strFile As String, strPas As String, strCodeConf As String, dLCinghia As Double)
        Description = strDescr.Trim : File = strFile.Trim : PAS = strPas.Trim : CodeConf = strCodeConf.Trim : LCinghia = dLCinghia
    End Sub
    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class

''' <summary>A sprocket type: file|description|material|code|density|pitch|inner chain width|roller diameter|plate width|total width|plates.</summary>
Public Class NormativeDataSprocket
    Inherits NormativeDataSpur
    Public ReadOnly Pitch As Double, LInt As Double, DC As Double, LPlate As Double, LTot As Double, PlateNum As Integer
    Public Sub New(strDescr As String, strFile As String, strMat As String, strCodeConf As String, dDensity As Double,
                   dPitch As Double, dLInt As Double, dDC As Double, dLPlate As Double, dLTot As Double, dPlates As Double)
        MyBase.New(strDescr, strFile, strMat, strCodeConf, dDensity)
        Pitch = dPitch : LInt = dLInt : DC = dDC : LPlate = dLPlate : LTot = dLTot : PlateNum = CInt(dPlates)
    End Sub
End Class

''' <summary>A rack section for one module: thickness B by height H, listed as "B X H".</summary>
Public Class DimDataRack
    Public ReadOnly B As Double, H As Double
    Public Sub New(dB As Double, dH As Double)
        B = dB : H = dH
    End Sub
    Public Overrides Function ToString() As String
        Return CStr(B) & " X " & CStr(H)
    End Function
End Class

''' <summary>The dialog's tabs, in order.</summary>
Public Enum UNIType
    UNI_SPUR = 0
    UNI_RACK = 1
    UNI_BEVEL = 2
    UNI_SPROCHET = 3
    UNI_PULLEY = 4
End Enum

''' <summary>The family a gear shape's tag names (the same order as the tabs).</summary>
Public Enum FamilyType
    fcSpur = 0
    fcRack = 1
    fcBevel = 2
    fcSprocket = 3
    fcPulley = 4
End Enum

''' <summary>How a bevel table gives its heights (Main_Bevels.ini's last field).</summary>
Public Enum DINFORMAT
    DIN6861_B = 0
    DIN868_1 = 1
    USER_DEFINED = 2
End Enum
