' The part's resources: the gear pictures, the button images and the texts (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("PROGears.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo
        Friend ReadOnly Property EditTable() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTable", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ghisa() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ghisa", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cremagliere() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cremagliere", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property coppieconiche() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("coppieconiche", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property corona01() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("corona01", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property puleggia() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("puleggia", Culture), Global.System.Drawing.Bitmap)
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
        Friend ReadOnly Property CUSTOM_HEIGHT() As String
            Get
                Return ResourceManager.GetString("CUSTOM_HEIGHT", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_LCHAIN() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LCHAIN", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_LENGTH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LENGTH", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_MATERIAL() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MATERIAL", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_MODULUS() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MODULUS", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_ODIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_ODIAM", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_PCHAIN() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PCHAIN", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_PDIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PDIAM", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_PHEIGHT() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PHEIGHT", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_TEETH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_TEETH", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_THICKNESS() As String
            Get
                Return ResourceManager.GetString("CUSTOM_THICKNESS", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_TYPE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_TYPE", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_GEARNOTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_GEARNOTFOUND", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NAME1() As String
            Get
                Return ResourceManager.GetString("SN_NAME1", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NAME2() As String
            Get
                Return ResourceManager.GetString("SN_NAME2", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NAME3() As String
            Get
                Return ResourceManager.GetString("SN_NAME3", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NAME4() As String
            Get
                Return ResourceManager.GetString("SN_NAME4", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NAME5() As String
            Get
                Return ResourceManager.GetString("SN_NAME5", Culture)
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
        Friend ReadOnly Property SN_UNITICHES() As String
            Get
                Return ResourceManager.GetString("SN_UNITICHES", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UNITMM() As String
            Get
                Return ResourceManager.GetString("SN_UNITMM", Culture)
            End Get
        End Property
    End Module
End Namespace
