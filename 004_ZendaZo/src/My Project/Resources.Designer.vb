' The part's resources: the product images of the profile tree and the dialog's texts (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("ZendaZo.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo
        Friend ReadOnly Property IronCAD() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IronCAD", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Inovate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Inovate", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property IronDraft() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IronDraft", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Compose() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Compose", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Caxa() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Caxa", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Version() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Version", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property _Set() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Set", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SN_APPLICATION() As String
            Get
                Return ResourceManager.GetString("SN_APPLICATION", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CATALOGS() As String
            Get
                Return ResourceManager.GetString("SN_CATALOGS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CONFIRMDELETINGSET() As String
            Get
                Return ResourceManager.GetString("SN_CONFIRMDELETINGSET", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_DELETE_IRONPRO_SETTINGS() As String
            Get
                Return ResourceManager.GetString("SN_DELETE_IRONPRO_SETTINGS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_ENG() As String
            Get
                Return ResourceManager.GetString("SN_ENG", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXPORTFACE_FNAME1() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFACE_FNAME1", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXPORTFACE_FNAME2() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFACE_FNAME2", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXPORTFACE_FNAME3() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFACE_FNAME3", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_FILEFORMAT() As String
            Get
                Return ResourceManager.GetString("SN_FILEFORMAT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_GER() As String
            Get
                Return ResourceManager.GetString("SN_GER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPORTEDSETTINGS() As String
            Get
                Return ResourceManager.GetString("SN_IMPORTEDSETTINGS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPORT_IMPOSSIBLE() As String
            Get
                Return ResourceManager.GetString("SN_IMPORT_IMPOSSIBLE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_INOVATEISRUNNING() As String
            Get
                Return ResourceManager.GetString("SN_INOVATEISRUNNING", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IRONACDISRUNNING() As String
            Get
                Return ResourceManager.GetString("SN_IRONACDISRUNNING", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IRONCADDRAFTISRUNNING() As String
            Get
                Return ResourceManager.GetString("SN_IRONCADDRAFTISRUNNING", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_ITA() As String
            Get
                Return ResourceManager.GetString("SN_ITA", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_LIBRARY() As String
            Get
                Return ResourceManager.GetString("SN_LIBRARY", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_LIVEUPDATEDOWNLOAD() As String
            Get
                Return ResourceManager.GetString("SN_LIVEUPDATEDOWNLOAD", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_MATERIAL() As String
            Get
                Return ResourceManager.GetString("SN_MATERIAL", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NORMATIVE() As String
            Get
                Return ResourceManager.GetString("SN_NORMATIVE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NUMBERING() As String
            Get
                Return ResourceManager.GetString("SN_NUMBERING", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_OWERWRITESETTINGS() As String
            Get
                Return ResourceManager.GetString("SN_OWERWRITESETTINGS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_POLISH() As String
            Get
                Return ResourceManager.GetString("SN_POLISH", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PREFERENCES() As String
            Get
                Return ResourceManager.GetString("SN_PREFERENCES", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_RESTOREDSETTINGS() As String
            Get
                Return ResourceManager.GetString("SN_RESTOREDSETTINGS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SELECT_FOLDER() As String
            Get
                Return ResourceManager.GetString("SN_SELECT_FOLDER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_TEMPLATE() As String
            Get
                Return ResourceManager.GetString("SN_TEMPLATE", Culture)
            End Get
        End Property
    End Module
End Namespace
