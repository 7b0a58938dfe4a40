Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TalreNia.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Catagory24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Catagory24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LandeRel_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LandeRel 04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NumConfig() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NumConfig", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NumReserve() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NumReserve", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NumSet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NumSet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_CATEGORY() As String
            Get
                Return ResourceManager.GetString("SN_CATEGORY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_PROJECTNAME() As String
            Get
                Return ResourceManager.GetString("SN_PROJECTNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_PROJECTNUMBER() As String
            Get
                Return ResourceManager.GetString("SN_PROJECTNUMBER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIAL_POSTFIX() As String
            Get
                Return ResourceManager.GetString("SN_SERIAL_POSTFIX", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIAL_PREFIX() As String
            Get
                Return ResourceManager.GetString("SN_SERIAL_PREFIX", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSCURRENT() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSCURRENT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSEND() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSEND", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSFILLCHAR() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSFILLCHAR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSLENGTH() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSLENGTH", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSNAME() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_SERIALSSTART() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSSTART", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_ASSEMBLY() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_ASSEMBLY", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_DATE() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_DATE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_DESCRIPTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_ELEMENTNAME() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_ELEMENTNAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_ELEMENTTYPE() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_ELEMENTTYPE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_FILENAME() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_FILENAME", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_MATERIAL() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_MATERIAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_PART() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_PART", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_PN() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_PN", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_PROJECT() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_PROJECT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_RESERVED() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_RESERVED", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_TABLE_USER() As String
            Get
                Return ResourceManager.GetString("SN_TABLE_USER", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SN_WOULDYOUSAVECHANGES() As String
            Get
                Return ResourceManager.GetString("SN_WOULDYOUSAVECHANGES", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
