' The part's resources: the dialog's button and label images (My Project/Resources.resx; blank placeholders).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("IPROCaptureImage.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property blu() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("blu"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brightness() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brightness"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CaptureSelection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CaptureSelection"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Clipboard() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Clipboard"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property contrast() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("contrast"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property crop() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("crop"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property green() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("green"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paint() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paint"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property picture() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picture"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property picture_capture() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picture_capture"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property picture_save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picture_save"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property red() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("red"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reset() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reset"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property selectbox() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("selectbox"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Setting() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Setting"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property to_gray() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("to_gray"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property to_sepia() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("to_sepia"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
