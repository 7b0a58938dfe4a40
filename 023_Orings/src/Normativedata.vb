''' <summary>
''' Holds one named normative entry with a description and two file references; the constructor
''' trims all four strings, but the property setters store values exactly as given.
''' </summary>
Public Class NormativeData
    Private m_strName As String
    Private m_strFile As String
    Private m_strDescr As String
    Private m_strMatFile As String
    ''' <summary>
    ''' Trim is called directly on each argument, so passing Nothing for any of them throws a
    ''' NullReferenceException.
    ''' </summary>
    Sub New(strName As String, strFile As String, strDescr As String, strMathfile As String)
        m_strName = strName.Trim
        m_strFile = strFile.Trim
        m_strDescr = strDescr.Trim
        m_strMatFile = strMathfile.Trim
    End Sub
    Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property


    Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the constructor's strFile argument.
    ''' </summary>
    Property FileDim() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal Value As String)
            m_strFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the constructor's strMathfile argument.
    ''' </summary>
    Property FileMat() As String
        Get
            Return m_strMatFile
        End Get
        Set(ByVal Value As String)
            m_strMatFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns only the name, so controls that display items through ToString show each entry by
    ''' its name.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return m_strName
    End Function
End Class
