' The part's resources: button and preview images (blank placeholders) and the custom-property titles and messages (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("SelreZo.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property EndCut() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EndCut", Culture), Global.System.Drawing.Bitmap)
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
        Friend ReadOnly Property PreviewNotFound() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviewNotFound", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property PreviewNotFoundPL() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviewNotFoundPL", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Settings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Top() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Top1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Top2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top2", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property application_view_detail() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_detail", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property application_view_icons() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_icons", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property application_view_tile() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_tile", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property attributes_display() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attributes_display", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property bullet_go() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_go", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property tb04b_wizard() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tb04b_wizard", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_CUTTYPE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_CUTTYPE", Culture)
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
        Friend ReadOnly Property SN_ELEMENT_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("SN_ELEMENT_NOT_FOUND", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_GROUP_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("SN_GROUP_NOT_FOUND", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NOTVALIDELEMENT() As String
            Get
                Return ResourceManager.GetString("SN_NOTVALIDELEMENT", Culture)
            End Get
        End Property
    End Module
End Namespace
