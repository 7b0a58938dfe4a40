' The part's resources (My Project/Resources.resx): toolbar, button and folder-tree images (blank placeholders), one label.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Friend ReadOnly Property ResourceManager As New Global.System.Resources.ResourceManager("IPROInsert.Resources", GetType(Resources).Assembly)
        Friend ReadOnly Property attributes_display As System.Drawing.Bitmap = CType(ResourceManager.GetObject("attributes_display"), System.Drawing.Bitmap)
        Friend ReadOnly Property application_view_detail As System.Drawing.Bitmap = CType(ResourceManager.GetObject("application_view_detail"), System.Drawing.Bitmap)
        Friend ReadOnly Property application_view_icons As System.Drawing.Bitmap = CType(ResourceManager.GetObject("application_view_icons"), System.Drawing.Bitmap)
        Friend ReadOnly Property application_view_tile As System.Drawing.Bitmap = CType(ResourceManager.GetObject("application_view_tile"), System.Drawing.Bitmap)
        Friend ReadOnly Property IpMech_02 As System.Drawing.Bitmap = CType(ResourceManager.GetObject("IpMech_02"), System.Drawing.Bitmap)
        Friend ReadOnly Property IpMech_03 As System.Drawing.Bitmap = CType(ResourceManager.GetObject("IpMech_03"), System.Drawing.Bitmap)
        Friend ReadOnly Property IpMech_04 As System.Drawing.Bitmap = CType(ResourceManager.GetObject("IpMech_04"), System.Drawing.Bitmap)
        Friend ReadOnly Property IpMech_05 As System.Drawing.Bitmap = CType(ResourceManager.GetObject("IpMech_05"), System.Drawing.Bitmap)
        Friend ReadOnly Property IpMech_06 As System.Drawing.Bitmap = CType(ResourceManager.GetObject("IpMech_06"), System.Drawing.Bitmap)
        Friend ReadOnly Property HD As System.Drawing.Bitmap = CType(ResourceManager.GetObject("HD"), System.Drawing.Bitmap)
        Friend ReadOnly Property Folder As System.Drawing.Bitmap = CType(ResourceManager.GetObject("Folder"), System.Drawing.Bitmap)
        Friend ReadOnly Property FolderOpen As System.Drawing.Bitmap = CType(ResourceManager.GetObject("FolderOpen"), System.Drawing.Bitmap)
        Friend ReadOnly Property FolderErr As System.Drawing.Bitmap = CType(ResourceManager.GetObject("FolderErr"), System.Drawing.Bitmap)
        Friend ReadOnly Property ICS As System.Drawing.Bitmap = CType(ResourceManager.GetObject("ICS"), System.Drawing.Bitmap)
        Friend ReadOnly Property SN_USERLIBRARY As String = ResourceManager.GetString("SN_USERLIBRARY")
    End Module
End Namespace
