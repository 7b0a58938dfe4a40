' The part's resources: the bearing pictures, the button images and the texts (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Cuscinetti.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo
        Friend ReadOnly Property EditTable() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTable", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_02() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_02", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_03() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_03", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_04() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_04", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_05() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_05", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IpMech_06() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_06", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property NoBalls() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NoBalls", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Warning48() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property iconacatalogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconacatalogo", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_LENGTH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LENGTH", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_MEASURE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MEASURE", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_NORME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NORME", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property MSG_INIT_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_INIT_ERROR", Culture)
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
        Friend ReadOnly Property SN_TECH1() As String
            Get
                Return ResourceManager.GetString("SN_TECH1", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_TECH2() As String
            Get
                Return ResourceManager.GetString("SN_TECH2", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_TECH3() As String
            Get
                Return ResourceManager.GetString("SN_TECH3", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_TECH4() As String
            Get
                Return ResourceManager.GetString("SN_TECH4", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UOM_INCH() As String
            Get
                Return ResourceManager.GetString("SN_UOM_INCH", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UOM_MM() As String
            Get
                Return ResourceManager.GetString("SN_UOM_MM", Culture)
            End Get
        End Property
    End Module
End Namespace
