' The part's resources: texts and blank placeholder images (My Project/Resources.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("NorveNix.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property
        Friend Property Culture() As Global.System.Globalization.CultureInfo
        Friend ReadOnly Property AddRow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddRow", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Addcustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Addcustom", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Apply() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Apply", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property BOMCustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOMCustom", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property BOMData() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOMData", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Cancel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Conferma() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Conferma", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Conferma1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Conferma1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property DXF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DXF", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Export() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Export_2D() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export_2D", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Gridedit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Gridedit", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Info32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info32", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Param() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Param", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Rowdown() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rowdown", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Rowup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rowup", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Settings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property TriBall() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TriBall", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property UpdateExcel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateExcel", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property addrow16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("addrow16x16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_redo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_redo", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property arrow_undo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_undo", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property copy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cut() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cut", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property cvs() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cvs", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property deletecustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deletecustom", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property deletecustom16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deletecustom16x16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property deleterow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deleterow", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property deleterow_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deleterow_16x16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edititlecolumn() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edititlecolumn", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property edittitlecolumn16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edittitlecolumn16x16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property excel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("excel", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property exclamation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exclamation", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property expand_side_DX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("expand_side_DX", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property image_capture() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_capture", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property image_preview() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_preview", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property image_select() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_select", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property import() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("import", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property info() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property paste() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("paste", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property table_refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_refresh", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property weight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("weight", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME", Culture)
            End Get
        End Property
        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_CELL() As String
            Get
                Return ResourceManager.GetString("SN_CELL", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_COLUMN_ALREADYEXIST() As String
            Get
                Return ResourceManager.GetString("SN_COLUMN_ALREADYEXIST", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_DATAEXPORTED() As String
            Get
                Return ResourceManager.GetString("SN_DATAEXPORTED", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("SN_DESCRIPTION", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_EXPORTFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFOLDER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_FIELDNAME() As String
            Get
                Return ResourceManager.GetString("SN_FIELDNAME", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_FILE() As String
            Get
                Return ResourceManager.GetString("SN_FILE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_FOLDER() As String
            Get
                Return ResourceManager.GetString("SN_FOLDER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_FORMAT() As String
            Get
                Return ResourceManager.GetString("SN_FORMAT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPOSSIBLE_REMOVE_COLUMN() As String
            Get
                Return ResourceManager.GetString("SN_IMPOSSIBLE_REMOVE_COLUMN", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPOSSIBLE_REMOVE_SYSTEMPARAM() As String
            Get
                Return ResourceManager.GetString("SN_IMPOSSIBLE_REMOVE_SYSTEMPARAM", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_IMPOSSIBLE_RENAME_SYSTEMPARAM() As String
            Get
                Return ResourceManager.GetString("SN_IMPOSSIBLE_RENAME_SYSTEMPARAM", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_INHERIT_FROM_CHILDREN() As String
            Get
                Return ResourceManager.GetString("SN_INHERIT_FROM_CHILDREN", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_LIMITVALUES() As String
            Get
                Return ResourceManager.GetString("SN_LIMITVALUES", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARAMETER() As String
            Get
                Return ResourceManager.GetString("SN_PARAMETER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_AUTO() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_AUTO", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM1() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM1", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM2() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM2", Culture)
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
        Friend ReadOnly Property SN_STOPEXPORT() As String
            Get
                Return ResourceManager.GetString("SN_STOPEXPORT", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_UNITOFDATA() As String
            Get
                Return ResourceManager.GetString("SN_UNITOFDATA", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_VALUE() As String
            Get
                Return ResourceManager.GetString("SN_VALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_WRONGVALUE() As String
            Get
                Return ResourceManager.GetString("SN_WRONGVALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property SN_WRONG_VALUE() As String
            Get
                Return ResourceManager.GetString("SN_WRONG_VALUE", Culture)
            End Get
        End Property
        Friend ReadOnly Property TAB_DATAPROACTIVE() As String
            Get
                Return ResourceManager.GetString("TAB_DATAPROACTIVE", Culture)
            End Get
        End Property
        Friend ReadOnly Property TAB_EXCELDRIVEDFIELDS() As String
            Get
                Return ResourceManager.GetString("TAB_EXCELDRIVEDFIELDS", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_CENTIMETERS() As String
            Get
                Return ResourceManager.GetString("UOM_CENTIMETERS", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_FEETS() As String
            Get
                Return ResourceManager.GetString("UOM_FEETS", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_INCHES() As String
            Get
                Return ResourceManager.GetString("UOM_INCHES", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_METERS() As String
            Get
                Return ResourceManager.GetString("UOM_METERS", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_MILLIMETERS() As String
            Get
                Return ResourceManager.GetString("UOM_MILLIMETERS", Culture)
            End Get
        End Property
        Friend ReadOnly Property UOM_YARDS() As String
            Get
                Return ResourceManager.GetString("UOM_YARDS", Culture)
            End Get
        End Property
    End Module
End Namespace
