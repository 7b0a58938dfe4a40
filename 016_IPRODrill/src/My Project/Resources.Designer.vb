' The part's resources: the status and message texts (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("IPRODrill.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property SN_ACISPARTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_ACISPARTFOUND", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_APPLYHOLES() As String
            Get
                Return ResourceManager.GetString("SN_APPLYHOLES", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_BADSELECTION() As String
            Get
                Return ResourceManager.GetString("SN_BADSELECTION", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CLOSE() As String
            Get
                Return ResourceManager.GetString("SN_CLOSE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_DRILLNOTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_DRILLNOTFOUND", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SEARCHDRILLS() As String
            Get
                Return ResourceManager.GetString("SN_SEARCHDRILLS", Culture)
            End Get
        End Property
    End Module
End Namespace
