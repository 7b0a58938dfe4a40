Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PROSprings.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property Bild006_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bild006_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property Bild008_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bild008_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property Bild009_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bild009_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property Bild010_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bild010_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property Bild011_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bild011_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die mean coil diam. ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_COILDIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_COILDIAM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Material ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_MATERIAL() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MATERIAL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Name ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die pitch ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_PITCH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PITCH", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die value#1 ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die wire diam. ähnelt.
        '''</summary>
        Friend ReadOnly Property CUSTOM_WIREDIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_WIREDIAM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property EditTable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EditTable", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property IpMech_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IpMech 02", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property IpMech_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IpMech 03", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property IpMech_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IpMech 04", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property IpMech_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IpMech 05", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap..
        '''</summary>
        Friend ReadOnly Property IpMech_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IpMech 06", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Der Wert ist zu gering ähnelt.
        '''</summary>
        Friend ReadOnly Property MSG_ValueIsTooLower() As String
            Get
                Return ResourceManager.GetString("MSG_ValueIsTooLower", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Der Wert muss größer als Null sein ähnelt.
        '''</summary>
        Friend ReadOnly Property MSG_ValueMustBeGreatherThanZero() As String
            Get
                Return ResourceManager.GetString("MSG_ValueMustBeGreatherThanZero", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die compressions ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_COMPRESSION() As String
            Get
                Return ResourceManager.GetString("SN_COMPRESSION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die extension ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_EXTENSION() As String
            Get
                Return ResourceManager.GetString("SN_EXTENSION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die left ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_LEFT() As String
            Get
                Return ResourceManager.GetString("SN_LEFT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die mode1 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_MODE1() As String
            Get
                Return ResourceManager.GetString("SN_MODE1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die mode2 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_MODE2() As String
            Get
                Return ResourceManager.GetString("SN_MODE2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die on ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_ON() As String
            Get
                Return ResourceManager.GetString("SN_ON", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die auto ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_PARTNUMBER_AUTO() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_AUTO", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die custom ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die custom1 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM1() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die custom2 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM2() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die right ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_RIGHT() As String
            Get
                Return ResourceManager.GetString("SN_RIGHT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die torsion ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TORSION() As String
            Get
                Return ResourceManager.GetString("SN_TORSION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die type1 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TYPE1() As String
            Get
                Return ResourceManager.GetString("SN_TYPE1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die type2 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TYPE2() As String
            Get
                Return ResourceManager.GetString("SN_TYPE2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die type3 ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TYPE3() As String
            Get
                Return ResourceManager.GetString("SN_TYPE3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die endless ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TYPEENDLESS() As String
            Get
                Return ResourceManager.GetString("SN_TYPEENDLESS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die normal ähnelt.
        '''</summary>
        Friend ReadOnly Property SN_TYPENORMAL() As String
            Get
                Return ResourceManager.GetString("SN_TYPENORMAL", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
