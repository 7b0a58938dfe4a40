' The part's resources: the groove form pictures and the button images (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LanteVo.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property CounterPart() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CounterPart", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CounterPart_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CounterPart_Inner", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaAB() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaAB", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaAB_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaAB_Inner", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaE() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaE", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaE_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaE_Inner", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property formaF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formaF", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property formaF_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formaF_Inner", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaG() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaG", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaG_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaG_Inner", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaH() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaH", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FormaH_Inner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaH_Inner", Culture), Global.System.Drawing.Bitmap)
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
        Friend ReadOnly Property Warning48() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
