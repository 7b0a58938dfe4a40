' A standard of Grooves.ini (one line per form: ID|standard|data file|form|groove type) and one of its forms.
Public Class NormativeData
    Public ReadOnly Name As String
    Public ReadOnly FileData As String
    Public ReadOnly FormName As String
    Public ReadOnly GrooveType As Integer
    Public Sub New(strName As String, strFileData As String, strFormName As String, iGrooveType As Integer)
        Name = strName : FileData = strFileData : FormName = strFormName : GrooveType = iGrooveType
    End Sub
    ''' <summary>
    ''' Lists and combos show the standard by its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Pairs a form's ID and name with its groove type and data file; it is also shown by name.
''' </summary>
Public Class FormType
    Public ReadOnly ID As Integer
    Public ReadOnly Name As String
    Public ReadOnly GrooveType As Integer
    Public ReadOnly FileData As String
    Public Sub New(iID As Integer, strName As String, iGrooveType As Integer, strFileData As String)
        ID = iID : Name = strName : GrooveType = iGrooveType : FileData = strFileData
    End Sub
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' These values are matched against m_iGrooveType in Grooves.Update to choose which form is built.
''' </summary>
Public Enum GrooveTypeEnum
    E_F = 1
    G_F = 2
    F_G = 3
    H = 4
    A_B = 5
End Enum
