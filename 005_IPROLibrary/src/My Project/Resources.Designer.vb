' The part's resources: message and grid texts and the button images (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("IPROLibrary.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo
        Friend ReadOnly Property EditTable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTable", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_02", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_03", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_04", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_05", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_06", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property injection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("injection", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SN_BAD_SELECTION() As String
            Get
                Return ResourceManager.GetString("SN_BAD_SELECTION", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARAMETERS() As String
            Get
                Return ResourceManager.GetString("SN_PARAMETERS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_VALUES() As String
            Get
                Return ResourceManager.GetString("SN_VALUES", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_AUTO() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_AUTO", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM1() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM1", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM2() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM2", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UNITMM() As String
            Get
                Return ResourceManager.GetString("SN_UNITMM", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UNITICHES() As String
            Get
                Return ResourceManager.GetString("SN_UNITICHES", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE", Culture)
            End Get
        End Property
    End Module
End Namespace
