''' <summary>
''' Pairs a display name with an integer ID, both settable after construction. ToString returns the
''' name, so a list that shows items through ToString displays the name while the ID stays available
''' for lookups.
''' </summary>
Public Class SettingInfo
    Private m_strName As String
    Private m_IId As Integer

    Public Sub New(ByVal strName As String, ByVal iId As Integer)
        m_strName = strName
        m_IId = iId
    End Sub

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return m_IId
        End Get
        Set(ByVal Value As Integer)
            m_IId = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.m_strName
    End Function
End Class
