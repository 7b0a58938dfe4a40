''' <summary>
''' Plain data holders for panel choices: one pairs a description and file with material,
''' configuration code, density and a format number, and the other pairs a description and file with
''' a ratio. The constructors trim the incoming strings, but the property setters store values
''' unchanged, so text set later keeps any surrounding spaces. ToString returns the description,
''' which is the text a list or combo box shows for each item.
''' </summary>
Public Class NormativeDataBevel
    Private m_strDescr As String
    Private m_strFile As String
    Private m_strMaterial As String
    Private m_strCodeConf As String
    Private m_dDensity As Double
    Private m_iDinFormat As Integer

    ''' <summary>
    ''' Trim is called on each string argument, so passing Nothing for any of them raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, ByVal strFile As String, ByVal strMat As String, ByVal strCodeConf As String, ByVal dDensity As Double, ByVal iDinFormat As Integer)
        m_strDescr = strDescr.Trim
        m_strFile = strFile.Trim
        m_strMaterial = strMat.Trim
        m_strCodeConf = strCodeConf.Trim
        m_dDensity = dDensity
        m_iDinFormat = iDinFormat
    End Sub

    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            ' Unlike the constructor, this setter does not trim.
            m_strDescr = Value
        End Set
    End Property

    Public Property File() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal Value As String)
            m_strFile = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return m_strCodeConf
        End Get
        Set(ByVal Value As String)
            m_strCodeConf = Value
        End Set
    End Property

    Public Property Density() As Double
        Get
            Return m_dDensity
        End Get
        Set(ByVal Value As Double)
            m_dDensity = Value
        End Set
    End Property

    Public Property DinFormat() As Integer
        Get
            Return m_iDinFormat
        End Get
        Set(ByVal Value As Integer)
            m_iDinFormat = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return m_strDescr
    End Function


End Class

Public Class DimRatioBevel
    Private m_strDescr As String
    Private m_strFile As String
    Private m_dRatio As Double

    ''' <summary>
    ''' As with the other class, a Nothing string argument fails at Trim.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, ByVal strFile As String, ByVal dRatio As Double)
        m_strDescr = strDescr.Trim
        m_strFile = strFile.Trim
        m_dRatio = dRatio
    End Sub

    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property

    Public Property File() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal Value As String)
            m_strFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as given; no range is enforced here.
    ''' </summary>
    Public Property Ratio() As Double
        Get
            Return m_dRatio
        End Get
        Set(ByVal Value As Double)
            m_dRatio = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return m_strDescr
    End Function
End Class
