' The part's resources: command and prompt texts, button and label images (My Project/Resources.resx; blank placeholders).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("DalneRia.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _014() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_014"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _015() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_015"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _016() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_016"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _017() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_017"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _023() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_023"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property A_omino() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("A_omino"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property H_omino() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("H_omino"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lock() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lock"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lock_open() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lock_open"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CMD_None() As String
            Get
                Return ResourceManager.GetString("CMD_None")
            End Get
        End Property

        Friend ReadOnly Property CMD_PlaceCamera() As String
            Get
                Return ResourceManager.GetString("CMD_PlaceCamera")
            End Get
        End Property

        Friend ReadOnly Property CMD_ActivateCamera() As String
            Get
                Return ResourceManager.GetString("CMD_ActivateCamera")
            End Get
        End Property

        Friend ReadOnly Property CMD_CAMERA_NAME() As String
            Get
                Return ResourceManager.GetString("CMD_CAMERA_NAME")
            End Get
        End Property

        Friend ReadOnly Property PROMPT_CAMERA_PSTART() As String
            Get
                Return ResourceManager.GetString("PROMPT_CAMERA_PSTART")
            End Get
        End Property

        Friend ReadOnly Property PROMPT_CAMERA_PEND() As String
            Get
                Return ResourceManager.GetString("PROMPT_CAMERA_PEND")
            End Get
        End Property

        Friend ReadOnly Property PROMPT_SELECT_CAMERA() As String
            Get
                Return ResourceManager.GetString("PROMPT_SELECT_CAMERA")
            End Get
        End Property

        Friend ReadOnly Property PROMPT_SELECT_CAMERA_POINTS() As String
            Get
                Return ResourceManager.GetString("PROMPT_SELECT_CAMERA_POINTS")
            End Get
        End Property

    End Module
End Namespace
