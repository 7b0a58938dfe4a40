' The part's resources: the warning image of the bad selection dialog (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("BossThread.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Warning48() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48", Culture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
