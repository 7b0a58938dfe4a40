' The part's resources: the dialogs' messages and images (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Holes.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Filetto() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Filetto", Culture), System.Drawing.Bitmap)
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
        Friend ReadOnly Property TestaIncassSva() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TestaIncassSva", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Warning16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _01_add_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_01_add_imp", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _01_add_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_01_add_imp1", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _02_del_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_02_del_imp", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _02_del_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_02_del_imp1", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _03_appl_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_03_appl_imp", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _03_appl_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_03_appl_imp1", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cancel_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property MSG_CounterDeptGreatherThanDepth() As String
            Get
                Return ResourceManager.GetString("MSG_CounterDeptGreatherThanDepth", Culture)
            End Get
        End Property
        Friend ReadOnly Property MSG_FinePitch() As String
            Get
                Return ResourceManager.GetString("MSG_FinePitch", Culture)
            End Get
        End Property
        Friend ReadOnly Property MSG_ThickPitch() As String
            Get
                Return ResourceManager.GetString("MSG_ThickPitch", Culture)
            End Get
        End Property
        Friend ReadOnly Property MSG_ValueMustBeGreatherThanZero() As String
            Get
                Return ResourceManager.GetString("MSG_ValueMustBeGreatherThanZero", Culture)
            End Get
        End Property
        Friend ReadOnly Property MSG_AllParts() As String
            Get
                Return ResourceManager.GetString("MSG_AllParts", Culture)
            End Get
        End Property
    End Module
End Namespace
