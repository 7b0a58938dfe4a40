' The part's resources: captions of the commands and blank placeholder images (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("TalroFen.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property AddAttach16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddAttach16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property AddAttach32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddAttach32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CALRERA2D16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CALRERA2D16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CALRERA2D32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CALRERA2D32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CatalogSet16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CatalogSet16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CatalogSet32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CatalogSet32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CodeGen_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeGen_16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CodeGen_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CodeGen_32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Export16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Export32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ExtLinkMan_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExtLinkMan_16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ExtLinkMan_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExtLinkMan_32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Import16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Import16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Import32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Import32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Insert16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Insert16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Insert32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Insert32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property KernelMan_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("KernelMan_16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property KernelMan_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("KernelMan_32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property LinkPack16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LinkPack16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property LinkPack32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LinkPack32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Numbering16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Numbering16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Numbering32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Numbering32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Open16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Open32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property OpenAttachment16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenAttachment16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property OpenAttachment32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenAttachment32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ProActiveM_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ProActiveM_16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ProActiveM_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ProActiveM_32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ReplaceElm16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReplaceElm16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ReplaceElm32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReplaceElm32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Save16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Save32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SaveAs16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SaveAs16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SaveAs32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SaveAs32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SetMaterial16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SetMaterial16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SetMaterial32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SetMaterial32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SheetMet01_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SheetMet01_16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SheetMet01_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SheetMet01_32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Splash() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Splash", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SplashICMech() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashICMech", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SplashPL() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashPL", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property TitleBlock16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TitleBlock16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property TitleBlock32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TitleBlock32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro01", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro02", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro03", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro04", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro05", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro06", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro07() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro07", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro08() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro08", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ironpro09() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ironpro09", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property picture16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picture16x16", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property picture32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("picture32x32", Culture), System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property SN_ADDATTACHMENT() As String
            Get
                Return ResourceManager.GetString("SN_ADDATTACHMENT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CAPTUREICIMAGE() As String
            Get
                Return ResourceManager.GetString("SN_CAPTUREICIMAGE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CATALOGSET() As String
            Get
                Return ResourceManager.GetString("SN_CATALOGSET", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CODEGEN() As String
            Get
                Return ResourceManager.GetString("SN_CODEGEN", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EDITSMTABLE() As String
            Get
                Return ResourceManager.GetString("SN_EDITSMTABLE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EDITTB() As String
            Get
                Return ResourceManager.GetString("SN_EDITTB", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXPORT3D() As String
            Get
                Return ResourceManager.GetString("SN_EXPORT3D", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXTERNALLINKMGR() As String
            Get
                Return ResourceManager.GetString("SN_EXTERNALLINKMGR", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPORTFILE() As String
            Get
                Return ResourceManager.GetString("SN_IMPORTFILE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_INSERTFILE() As String
            Get
                Return ResourceManager.GetString("SN_INSERTFILE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_KERNELMGR() As String
            Get
                Return ResourceManager.GetString("SN_KERNELMGR", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_NUMBERING() As String
            Get
                Return ResourceManager.GetString("SN_NUMBERING", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_OPENATTACHMENT() As String
            Get
                Return ResourceManager.GetString("SN_OPENATTACHMENT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_OPENFILE() As String
            Get
                Return ResourceManager.GetString("SN_OPENFILE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PROACTIVEMGR() As String
            Get
                Return ResourceManager.GetString("SN_PROACTIVEMGR", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_REPLACEELMS() As String
            Get
                Return ResourceManager.GetString("SN_REPLACEELMS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SAVEAS() As String
            Get
                Return ResourceManager.GetString("SN_SAVEAS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SAVEEXTLINKS() As String
            Get
                Return ResourceManager.GetString("SN_SAVEEXTLINKS", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SAVEFILE() As String
            Get
                Return ResourceManager.GetString("SN_SAVEFILE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_SETDENSITY() As String
            Get
                Return ResourceManager.GetString("SN_SETDENSITY", Culture)
            End Get
        End Property
    End Module
End Namespace
