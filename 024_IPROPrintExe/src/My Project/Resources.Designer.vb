' The part's resources: the list's file-type images, the button images (blank placeholders) and the status texts.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("IPROPrintExe.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ICD() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICD", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dxf() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dxf", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property dwg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dwg", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Select_File() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Select_File", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Info() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Cancel1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel1", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Print() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Print", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property DeSelect_File() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeSelect_File", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SN_PRINTINTERRUPT() As String
            Get
                Return ResourceManager.GetString("SN_PRINTINTERRUPT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PRINTCOMPLETE() As String
            Get
                Return ResourceManager.GetString("SN_PRINTCOMPLETE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PATH() As String
            Get
                Return ResourceManager.GetString("SN_PATH", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SHEET() As String
            Get
                Return ResourceManager.GetString("SN_SHEET", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_STATUS() As String
            Get
                Return ResourceManager.GetString("SN_STATUS", Culture)
            End Get
        End Property
    End Module
End Namespace
