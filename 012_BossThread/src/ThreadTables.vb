''' <summary>A thread standard of BossThread.ini (Name|Label|Thread table|GAS|Mode); the combo shows its name.
''' An empty thread table means the diameter is typed and the pitches come from ThreadDiameters.dat
''' (GASThreadDiameters.dat when GAS is 1); Mode 1 marks a left-hand thread (callout "SX").</summary>
Public Class ThreadNormative
    Public ReadOnly Name As String
    Public ReadOnly Label As String
    Public ReadOnly FileName As String
    Public ReadOnly IsGas As Boolean
    Public ReadOnly Mode As Integer

    Public Sub New(ByVal strName As String, ByVal strLabel As String, ByVal strFileName As String, ByVal strGas As String, ByVal strMode As String)
        Name = strName : Label = strLabel : FileName = strFileName
        IsGas = Val(strGas) <> 0 : Mode = CInt(Val(strMode))
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>A thread size of a standard's table (Diameter, Name, Pitch0, Pitch1[, Length, TaperAngle]); the combo shows its name.</summary>
Public Class ThreadInfo
    Public ReadOnly Name As String
    Public ReadOnly Diameter, Pitch0, Pitch1, Length, TaperAngle As Double

    Public Sub New(ByVal strName As String, ByVal dDiameter As Double, ByVal dPitch0 As Double, ByVal dPitch1 As Double, ByVal dLength As Double, ByVal dTaperAngle As Double)
        Name = strName : Diameter = dDiameter : Pitch0 = dPitch0 : Pitch1 = dPitch1 : Length = dLength : TaperAngle = dTaperAngle
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>A saved preset: its ID in the Prefs file and its name (shown by the combo).</summary>
Public Class SettingInfo
    Public ReadOnly Name As String
    Public ReadOnly ID As Integer

    Public Sub New(ByVal strName As String, ByVal iId As Integer)
        Name = strName : ID = iId
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
