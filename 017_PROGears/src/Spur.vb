' Computes spur gear dimensions and builds the matching solid in the CAD scene, exposed as a COM
' class. Inputs such as tooth count, module, pressure angle, length, hub, bore and total height
' sit in fields. Each derived property recomputes its value and caches it in a field, and the
' shape builders later read some of those cached fields directly, so those properties must be read
' first. Create or CreateInPart clears the compound shape, CreateComponent adds or refreshes the
' named child extrusions, and setBOMInformations writes names, BOM fields, custom properties and
' the variable slots through SetData. The New(shape) overload and GetData read the same slots
' back, and DblClick opens the edit dialog on an existing gear after checking for open dialogs and
' a license.
Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports System.Windows.Forms
Imports System.Math

''' <summary>
''' Registers the class for COM under this ProgId and Guid. The Guid text equals CLASS_ID, which
''' CreateInPart passes to Utils.SetGearBehavior, so the two must change together.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PROGear.Spur")> _
<Guid("A523A705-DB4E-4500-BAA0-944E51191B20")> _
Public Class Spur

#Region "CLASS MEMBERS"
    ''' <summary>
    ''' Tooth count. The NumeroDenti getter overwrites it with CInt(m_dblD / m_dblM), so it follows
    ''' the stored diameter rather than the last value set.
    ''' </summary>
    Private m_intZ As Integer
    ''' <summary>
    ''' Module. The Modulo getter overwrites it with m_dblD / m_intZ, and both setters keep m_dblD
    ''' equal to m_dblM * m_intZ.
    ''' </summary>
    Private m_dblM As Double
    ''' <summary>
    ''' Pitch diameter, from which tooth count and module are rederived on read. Setting NumeroDenti
    ''' or Modulo recomputes it, and GetData loads it from number slot 10.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Cache written by Passo only; no other member reads it.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Tip diameter cache, written by DiamTesta and GetData. The fast-mode branch of
    ''' CreateComponent and CreateHollows read it directly, so CreateSpurIShape's earlier read of
    ''' DiamTesta is what keeps it current during a build.
    ''' </summary>
    Private m_dblDa As Double
    ''' <summary>
    ''' Root diameter cache, written by DiamPiede and GetData and read directly by CreateHollows.
    ''' </summary>
    Private m_dblDf As Double
    ''' <summary>
    ''' Pressure angle in degrees, converted to radians in DiamBase and stored in number slot 3.
    ''' </summary>
    Private m_dblAp As Double
    ''' <summary>
    ''' Base diameter cache from DiamBase, saved in number slot 13.
    ''' </summary>
    Private m_dblDb As Double
    ''' <summary>
    ''' Addendum cache, which Addendum sets to m_dblM or to 0.8 * m_dblM.
    ''' </summary>
    Private m_dblHa As Double
    Private m_dblHf As Double
    Private m_dblH As Double
    ''' <summary>
    ''' Transmission ratio. It is set through RapportoTrasmissione or by the two CalcRapporto
    ''' methods and read by CalcDentiRuotaCondotta.
    ''' </summary>
    Private m_dblI As Double
    ''' <summary>
    ''' Centre distance last returned by CalcInterasse.
    ''' </summary>
    Private m_dblA As Double
    ''' <summary>
    ''' Length along the extrusion axis. It is the depth of the gear body, the span of the hollows
    ''' and recess strips, the start height of the hub and the default bore depth.
    ''' </summary>
    Private m_dblLen As Double
    ''' <summary>
    ''' Selects the difference of tooth counts instead of the sum in CalcInterasse, and is stored in
    ''' number slot 8.
    ''' </summary>
    Private m_bInternal As Boolean
    Private m_bRibassato As Boolean ' SE E' TRUE I DENTI SONO RIBASSATI: VALORE DI addendum = 0.8 (Invece che 1)
    Private m_dblForo As Double  ' Diametro del Foro
    Private m_dblAltTot As Double ' Altezza della corona
    Private m_dblDMozzo As Double   ' Diametro Mozzo
    ''' <summary>
    ''' Component type id, stored in number slot 0 and returned by GetIDType as a Long.
    ''' </summary>
    Private m_lIDType As Double  ' COMPONENT TYPE GEAR ID
    Private m_dblDensity As Double ' INFORMAZIONE BOM DENSITY
    ''' <summary>
    ''' Reachable only through CompUniqueID; no other member reads it.
    ''' </summary>
    Private m_lngCompID As Long  ' INFORMAZIONE COMP ID UNIVOCO
    Private m_strPartNumber As String 'INFORMAZIONE DI BOM PART NUMBER
    Private m_strDescr As String 'INFORMAZIONE DI BOM DESCRIPTION
    Private m_strMaterial As String 'INFORMAZIONE DI BOM MATERIAL
    ''' <summary>
    ''' Written to name slot 2 by SetData and read back by GetData.
    ''' </summary>
    Private m_strDesCode As String
    ''' <summary>
    ''' Held for callers through FileData; the geometry and BOM code here do not use it.
    ''' </summary>
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Saved in number slot 34 and restored by GetData.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Custom property title and value pairs. GetBOMInformation fills it from the part, and
    ''' setBOMInformations puts the six standard entries in slots 0 to 5 and writes the other
    ''' entries back as custom properties.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' When True, the gear body is a plain tip circle plus thin recess strips instead of the tooth
    ''' outline. It is saved in number slot 30.
    ''' </summary>
    Private m_bFastMode As Boolean
    ''' <summary>
    ''' Copied to the shape's AuthoredState at the end of CreateComponent and of setBOMInformations;
    ''' GetData reads it back from the shape.
    ''' </summary>
    Private m_bAuthoredState As Boolean
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' PRIVATE MEMBERS TO HANDLE STANDARD INFORMATION
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private m_objShapePart As Object
    ''' <summary>
    ''' Host element for the part, obtained through Utils.XformShapeToIZElement. It is cast to
    ''' IZPart and IZPartProperty for the BOM, custom property and material calls.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit of the stored dimensions. Every builder converts the fields to scene units with it, and
    ''' GetData falls back to millimetres when the slot is undefined.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit
    Private Const CLASS_ID As String = "{A523A705-DB4E-4500-BAA0-944E51191B20}"
#End Region

#Region "CLASS CONSTRUCTOR"
    ''' <summary>
    ''' Leaves every field at its default (zero, False or Nothing), so dimensions and unit must be
    ''' set before Create or CreateInPart.
    ''' </summary>
    Public Sub New()
        ' EMPTY CONSTRUCTOR
    End Sub

    ''' <summary>
    ''' Loads an existing gear: first the variable slots, then the BOM data, both from the shape
    ''' stored here.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Initialize object with existing Spur object information
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        m_objShapePart = objShapePart
        Call GetData(m_objShapePart)
        ' GET INFORMATION FROM BOM
        Call GetBOMInformation()
    End Sub
#End Region

#Region "CLASS PROPERTIES"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' CLASS PROPERTIES
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Get the actual unit of measure
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Set the unit of measure
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            m_iUnit = Value
        End Set
    End Property
    Public Property Lunghezza() As Double
        Get
            Lunghezza = m_dblLen
        End Get
        Set(ByVal Value As Double)
            ' A length of zero or below is ignored and the previous length is kept.
            If Value > 0 Then m_dblLen = Value
        End Set
    End Property
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 1) Numero dei denti dell'ingranaggio (z)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property NumeroDenti() As Integer
        Get
            ' The tooth count is rederived from diameter and module on every read; for example, d
            ' 40 and m 2 give 20. With m 0 the quotient is not finite, and CInt raises an
            ' OverflowException.
            m_intZ = CInt(m_dblD / m_dblM)
            NumeroDenti = m_intZ
        End Get
        Set(ByVal Value As Integer)
            ' Counts of zero or below are ignored. The diameter follows the new count at the
            ' current module, so m 2 and z 25 give d 50.
            If Value > 0 Then
                m_intZ = Value
                m_dblD = m_dblM * m_intZ
            End If
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 2) Rapporto di trasmissione tra i due componenti nella coppia 
    ' (I = d1 / d2) 
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property RapportoTrasmissione() As Double
        Get
            RapportoTrasmissione = m_dblI
        End Get
        Set(ByVal Value As Double)
            ' Values of zero or below leave the ratio unchanged.
            If Value > 0 Then m_dblI = Value
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 3) Modulo è il rapporto tra diametro primitivo e z (Modulo = Diametro Primitivo / numero denti)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Modulo() As Double
        Get
            ' The module is rederived as d / z. With z 0 the Double division yields infinity or
            ' NaN instead of raising an exception.
            m_dblM = m_dblD / m_intZ
            Modulo = m_dblM
        End Get
        Set(ByVal Value As Double)
            ' da normativa
            If Value > 0 Then
                m_dblM = Value
                m_dblD = m_dblM * m_intZ
            End If
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 4) Diametro primitivo della ruota dentata (d)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property DiamPrimitivo() As Double
        Get
            ' Recomputes and stores the diameter from module and tooth count, for example 2 * 20 =
            ' 40.
            m_dblD = m_dblM * m_intZ
            DiamPrimitivo = m_dblD
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 5) Passo (= pi*m)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property Passo() As Double
        Get
            ' PI times the module: m 2 gives about 6.283.
            m_dblP = PI * m_dblM
            Passo = m_dblP
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 6) Diametro di testa (da = d + 2m)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property DiamTesta() As Double
        Get
            ' Adds 2 * m_dblM to the stored diameter directly, so Ribassato does not change the
            ' result. Example: d 40 and m 2 give 44.
            m_dblDa = m_dblD + m_dblM * 2
            DiamTesta = m_dblDa
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 7) Diametro di piede (df = d - (hf * 2) )
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property DiamPiede() As Double
        Get
            ' Goes through Dedendum, so the result depends on Ribassato. With m 2 and d 40 it is
            ' 40 - 2 * 2.5 = 35, or 40 - 2 * 2.1 = 35.8 when Ribassato is set.
            m_dblDf = m_dblD - (Dedendum * 2)
            DiamPiede = m_dblDf
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 8) Diametro di base (e circonferenza) (db = d * COS(ap))
    ' db = diametro base
    ' ap = angolo di pressione
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property DiamBase() As Double
        Get
            ' Degrees are converted to radians before Cos; d 40 at 20 degrees gives about 37.59.
            m_dblDb = m_dblD * Cos(m_dblAp * (PI / 180))
            DiamBase = m_dblDb
        End Get
    End Property

    Public Property AngPressione() As Double
        Get
            AngPressione = m_dblAp
        End Get
        Set(ByVal Value As Double)
            ' Angles of zero or below are ignored.
            If Value > 0 Then m_dblAp = Value
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 10) Addendum (hp = 1 * m!!)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property Addendum() As Double
        Get
            ' Ribassato selects 0.8 * m instead of m, so m 2 gives 1.6 rather than 2.
            If m_bRibassato Then ' DENTI RIBASSATI
                m_dblHa = 0.8 * m_dblM
            Else
                m_dblHa = m_dblM
            End If
            Addendum = m_dblHa
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 11) Dedendum (hf = ha + 1/4 de m)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property Dedendum() As Double
        Get
            ' Addendum plus a quarter module: m 2 gives 2.5, or 2.1 with Ribassato.
            m_dblHf = Addendum + m_dblM / 4
            Dedendum = m_dblHf
        End Get
    End Property
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 12) altezze dei denti
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property AltDente() As Double
        Get
            ' Addendum is evaluated twice here, once directly and once inside Dedendum. With m 2
            ' the result is 4.5, or 3.7 with Ribassato.
            m_dblH = Addendum + Dedendum
            AltDente = m_dblH
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 14) interno = 1 o esterno= 0 (rapporto di trasmissione I)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Interno() As Boolean
        Get
            Interno = m_bInternal
        End Get
        Set(ByVal value As Boolean)
            ' Read by CalcInterasse and saved in number slot 8.
            m_bInternal = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' DENTI NORMALI O RIBASSATI
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Ribassato() As Boolean
        Get
            Ribassato = m_bRibassato
        End Get
        Set(ByVal value As Boolean)
            ' Changes Addendum, Dedendum, AltDente and DiamPiede, but not DiamTesta.
            m_bRibassato = value
        End Set
    End Property
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' (OPZIONALE) Diametro del foro
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property DiamForo() As Double
        Get
            DiamForo = m_dblForo
        End Get
        Set(value As Double)
            ' Any value is accepted; CreateComponent builds the bore only when the value is above
            ' zero.
            m_dblForo = value
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Altezza della corona e spessore addizionali
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property AltezzaTotale() As Double
        Get
            AltezzaTotale = m_dblAltTot
        End Get
        Set(value As Double)
            ' When above zero, CreateComponent builds a hub whose height is this value minus
            ' Lunghezza, and CreateHoleIShape uses this value as the bore depth.
            m_dblAltTot = value
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Diametro del mozzo
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property DiametroMozzo() As Double
        Get
            DiametroMozzo = m_dblDMozzo
        End Get
        Set(value As Double)
            ' Used as the hub diameter and as the inner edge of the hollows. Hollows are built
            ' only when this value is above zero and AltezzaTotale is not.
            m_dblDMozzo = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Modalità GRAFICA PIU' RAPIDA SENZA il profilo dei denti
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property FastMode() As Boolean
        Get
            FastMode = m_bFastMode
        End Get
        Set(value As Boolean)
            ' Read by CreateComponent and CreateSpurIShape at build time, and saved in number slot
            ' 30.
            m_bFastMode = value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            AuthoredState = m_bAuthoredState
        End Get
        Set(value As Boolean)
            ' Applied to the shape by CreateComponent and by setBOMInformations.
            m_bAuthoredState = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Density Information propriety
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(value As Double)
            ' Densities of zero or below are ignored, and setBOMInformations overrides the part
            ' density only when this value is above zero.
            If value > 0 Then m_dblDensity = value
        End Set
    End Property
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' SET PARTNAME USING DESCRIPTION
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(value As Boolean)
            ' When True, setBOMInformations names the part and its links after Description instead
            ' of PartNumber.
            m_bSetPartNameUsingDescr = value
        End Set
    End Property

    ' UTILITY PROPERTIES
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' PART OBJECT PROPERTY
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property ShapePart() As Object
        Get
            ' The compound shape last created, loaded, edited or passed to setBOMInformations.
            ShapePart = m_objShapePart
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' IZE PART OBJECT PROPERTY
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property IZElementPart() As Object
        Get
            ' Set by GetBOMInformation, or on first need by setBOMInformations.
            IZElementPart = m_cIZElement
        End Get
    End Property

    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(value As Long)
            m_lngCompID = value
        End Set
    End Property

    Public Property IDTypeComponent() As Double
        Get
            IDTypeComponent = m_lIDType
        End Get
        Set(value As Double)
            m_lIDType = value
        End Set
    End Property

    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(value As String)
            m_strDataFile = value
        End Set
    End Property
    Public Property Material() As String
        Get
            Material = m_strMaterial
        End Get
        Set(value As String)
            m_strMaterial = value
        End Set
    End Property
    Public Property CodeConf() As String
        Get
            CodeConf = m_strDesCode
        End Get
        Set(value As String)
            m_strDesCode = value
        End Set
    End Property
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' PROPERTIES TO HANDLE BOM INFORMATION
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property

    ''' <summary>
    ''' Written to the part's IncludedInBOM by setBOMInformations.
    ''' </summary>
    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag and the prefix below are only stored; no member of this class applies them.
    ''' </summary>
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns and replaces the array reference itself. setBOMInformations writes into slots 0 to
    ''' 5, so an assigned array needs at least six entries.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property
#End Region

#Region "PUBLIC METHODS"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 9) Rapporto di trasmissione tra i due componenti nella coppia (I = d1 / d2) dove d1 < d2
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function CalcRapportoTrasmissioneUsingDiam(ByVal dblDiamRuotaCondotta As Double) As Double
        ' Ratio of this wheel's diameter to the other wheel's, for example 40 / 60 gives 0.667. A
        ' diameter of zero or below leaves m_dblI unchanged and returns 0.
        If dblDiamRuotaCondotta > 0 Then
            m_dblI = m_dblD / dblDiamRuotaCondotta
            CalcRapportoTrasmissioneUsingDiam = m_dblI
        End If
    End Function

    Public Function CalcRapportoTrasmissioneUsingDenti(ByVal iNumDentiRuotaCondotta As Integer) As Double
        If iNumDentiRuotaCondotta > 0 Then
            ' The / operator on Integers yields a Double in VB, so 20 / 30 gives 0.667 rather than
            ' 0.
            m_dblI = m_intZ / iNumDentiRuotaCondotta
            CalcRapportoTrasmissioneUsingDenti = m_dblI
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Funzione per valutare il numero presunto dei denti da dare alla ruota condotta (ZRC)
    ''''''''''''''''''''''''''''''''''''''
    Public Function CalcDentiRuotaCondotta(ByVal iDentiRuotaCondotta As Integer) As Integer
        ' Multiplies the stored ratio by the given count and rounds with CInt, which rounds to the
        ' nearest value with ties to even; 0.667 * 30 gives 20. It returns 0 when either the ratio
        ' or the count is not positive.
        If m_dblI > 0 And iDentiRuotaCondotta > 0 Then CalcDentiRuotaCondotta = CInt(m_dblI * iDentiRuotaCondotta)
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 13) Interasse (centro centro) tra le due ruote
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function CalcInterasse(ByVal iNumDentiRuotaCondotta As Integer) As Double
        ' Half the module times the sum of the tooth counts for an external pair, or their
        ' difference for an internal one. With m 2, z 20 and 30: external (2 * 50) / 2 = 50,
        ' internal (2 * -10) / 2 = -10. A count of zero or below returns 0 and leaves m_dblA
        ' unchanged.
        If iNumDentiRuotaCondotta > 0 Then
            If m_bInternal Then
                m_dblA = (m_dblM * (m_intZ - iNumDentiRuotaCondotta)) / 2
            Else
                m_dblA = (m_dblM * (m_intZ + iNumDentiRuotaCondotta)) / 2
            End If
            CalcInterasse = m_dblA
        End If
    End Function

    Public Function IsSpurShape(ByVal objShape As Object) As Boolean
        ' A gear is recognised by name slot 1 of the first variable component, the tag SetData
        ' writes. Shapes with no variable component return False.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objShapeComponent.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Spur" Then
                IsSpurShape = True
            End If
        End If
    End Function

    ''' <summary>
    ''' These readers use the number slots SetData fills: 1 for teeth, 10 for pitch diameter, 2 for
    ''' module, 0 for type id and 30 for fast mode. Each returns its type's default when the shape
    ''' has no variable component.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetTeethNumbers = objShapeComponent.Variable(EyeVariableComponentVariables.triNumber, 1).Value
        End If
    End Function

    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetPrimitiveDiameter = objShapeComponent.Variable(EyeVariableComponentVariables.triNumber, 10).Value
        End If
    End Function

    Public Function GetModule(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetModule = objShapeComponent.Variable(EyeVariableComponentVariables.triNumber, 2).Value
        End If
    End Function

    Public Function GetIDType(ByVal objShape As Object) As Long
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetIDType = objShapeComponent.Variable(EyeVariableComponentVariables.triNumber, 0).Value
        End If
    End Function

    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objShapeComponent As Object
            objShapeComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Slot 30 holds CInt(m_bFastMode), which is -1 for True, so any nonzero value converts
            ' back to True.
            GetFastMode = objShapeComponent.Variable(EyeVariableComponentVariables.triNumber, 30).Value
        End If
    End Function

    ''' <summary>
    ''' Opens the gear dialog in edit mode on the double-clicked part, but only when no other host
    ''' dialog of the process is open and the license check passes. The x and Y arguments are not
    ''' used.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim IPROLicenseManager As New IPROMain.IPROLic
        Dim ZApp As interop.ICApiIronCAD.IZBaseApp
        Dim lb As Long = 0, lbResp As Long = 0
        Dim bCanRunCOmmand As Boolean = False
        Dim objApp As Object

        ' The host application object exposes its API under one of two properties. Each lookup
        ' runs in its own Try, so a missing property just leaves ZApp Nothing; one lookup must
        ' succeed, because GetProcessID below is called without a check.
        objApp = CType(objPart, Object).application
        ZApp = Nothing
        Try
            ZApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try

        Try
            If ZApp Is Nothing Then
                ZApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        Dim iProcID As Integer = ZApp.GetProcessID()
        'Check if there are others dialogs opened
        Dim GetICOpenWindows As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Returns without doing anything while another dialog of this process is open.
        If Not GetICOpenWindows.AreAllDialogsClosed(iProcID) Then

            Exit Sub
        End If

        ' Add-in builds accept only Network or Full licenses. Other builds verify a license file
        ' in the application folder silently, and the command runs only when the two returned
        ' values differ by the fixed constant.
        If IPROLicenseManager.IsIronCADAddinVersion() Then
            IPROLicenseManager.SilentMode = False
            Dim license As IPROMain.IPROLic.LicenseAddinType
            license = IPROLicenseManager.VerifyIronCADAddInLicense(ZApp)

            Select Case license
                Case IPROMain.IPROLic.LicenseAddinType.Network, IPROMain.IPROLic.LicenseAddinType.Full
                    bCanRunCOmmand = True
            End Select
        Else
            IPROLicenseManager.SilentMode = True
            lb = IPROLicenseManager.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lbResp)
            If (lb - lbResp) <> 15061985 Then
                bCanRunCOmmand = False
            Else
                bCanRunCOmmand = True
            End If
        End If

        If Not bCanRunCOmmand Then
            Exit Sub
        End If


        ' Stored before the dialog opens so that later calls on this object refer to the edited
        ' part.
        m_objShapePart = objPart

        Dim GetForm As New dlgGears
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' PATCH TO MANAGE HARDWARE ENVIRONMENT
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim lHWND As Integer
        Dim objApplication As Object
        Dim WindowHandle As Win32HWNDWrapper
        objApplication = objPart.Application
        ' The host's window handle is wrapped so it can own the modeless dialog.
        lHWND = objApplication.hwnd
        WindowHandle = New Win32HWNDWrapper(New System.IntPtr(lHWND))

        ' OnEdit and PartToEdit are set before Show so the dialog opens on the existing part.
        GetForm.OnEdit = True
        GetForm.PartToEdit = objPart
        GetForm.Show(WindowHandle)

    End Sub

    ''' <summary>
    ''' Adds a new compound shape to the parent's shape history, fills it and returns it; the
    ''' Boolean returned by CreateInPart is discarded.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim oSceneUtil As New ICAOCommon.SceneUtils
        Dim objShapeHistory As Object

        objShapeHistory = oSceneUtil.GetShapeHistory(objParent)
        'Add a MultiShape to the document
        m_objShapePart = objShapeHistory.Shapes(EyeShapeTypes.triCompoundShape).Add

        'Call initilaize routine
        Call CreateInPart(m_objShapePart)

        oSceneUtil = Nothing
        'Return new gear shape
        Create = m_objShapePart
    End Function

    ''' <summary>
    ''' Rebuilds objShape as a gear from the current fields. The steps run in this order: reset
    ''' behaviour, delete children, build geometry, update the page, attach gear behaviour with
    ''' CLASS_ID, then write BOM data and variable slots. The function returns what
    ''' setBOMInformations returns.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim objShapesParent As Object
        Dim objShapesParentCol As Object
        Dim objShapesParentChild As Object
        Dim i As Integer

        Call Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Delete all childs shape and set the main parent struct
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim oSceneUtils As Object = New ICAOCommon.SceneUtils
        objShapesParent = oSceneUtils.GetShapeHistory(objShape)
        objShapesParentCol = objShapesParent.Shapes
        ' Deleting from the last index down keeps the lower indices valid while items are removed.
        For i = objShapesParentCol.Count To 1 Step -1
            objShapesParentChild = objShapesParentCol.Item(i)
            If Not objShapesParentChild Is Nothing Then oSceneUtils.DeleteShape(objShapesParentChild)
        Next

        oSceneUtils = Nothing

        ' Builds the body, the optional recess, hub, hollows and bore from the current fields.
        Call CreateComponent()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Set Gear Component behavior
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Call m_objShapePart.Page.Update()
        Call Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' UPDATE ALL BOM INFORMATIONS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Return setBOMInformations(m_objShapePart)
    End Function


    ''' <summary>
    ''' Builds or refreshes each child extrusion and removes the optional ones whose controlling
    ''' dimension is zero. CreateSpurIShape runs first because its reads of DiamTesta and DiamPiede
    ''' refresh m_dblDa and m_dblDf, which the fast branch and CreateHollows read directly.
    ''' </summary>
    Private Sub CreateComponent()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Create the shape
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim oSceneUtils As New ICAOCommon.SceneUtils
        Dim objShape As Object
        Dim objShapeGearRecess As Object
        Dim objShapeHub As Object
        Dim objShapeHole As Object

        'Create the ICAD Shape
        objShape = CreateSpurIShape(m_objShapePart)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' crea un alloggiamento nella mezzeria dello Spur per il teorico passaggio
        ' delle quadrette...
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim dx As Double, dy As Double, dz As Double
        ' Fast mode adds the thin recess strips and passes three points on the teeth to
        ' Utils.SetSurfaceFinishTeeth. Normal mode deletes any recess left over from an earlier
        ' fast build.
        If m_bFastMode Then ' PER VELOCIZZARE LA VISUALIZZAZIONE ...
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' CREO DELLE GRAFICHE PIENE ...
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Call CreateBitmapRecess(m_objShapePart)
            ' d = DIAMETRO PRIMITIVO
            ' da = DIAMETRO DI TESTA
            ' lun = LUNGHEZZA
            Dim d As Double, da As Double, lun As Double

            d = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)
            da = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)
            lun = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
            ' At angle 0 the first point lies on the tip circle at (da/2, 0), half way along the
            ' length. For example, da 44 and length 20 give (22, 0, 10) before PageUnitsToCent.
            dx = Utils.PageUnitsToCent(objShape.Page, (da / 2) * Cos(0))
            dy = Utils.PageUnitsToCent(objShape.Page, (da / 2) * Sin(0))
            dz = Utils.PageUnitsToCent(objShape.Page, lun / 2)

            Call Utils.SetSurfaceFinishTeeth(objShape, dx, dy, dz, da, 1)

            ' The second point sits one scene unit inside the tip radius in both x and y on the
            ' face at z 0. The third uses the full tip radius at z equal to the length.
            dx = Utils.PageUnitsToCent(objShape.Page, (da / 2) - 1)
            dy = Utils.PageUnitsToCent(objShape.Page, (da / 2) - 1)
            dz = 0.0#

            Call Utils.SetSurfaceFinishTeeth(objShape, dx, dy, dz, d, 2)

            dx = Utils.PageUnitsToCent(objShape.Page, (da / 2))
            dy = Utils.PageUnitsToCent(objShape.Page, (da / 2))
            dz = Utils.PageUnitsToCent(objShape.Page, lun)

            Call Utils.SetSurfaceFinishTeeth(objShape, dx, dy, dz, d, 2)
        Else ' CANCELLO EVENTUALI VOLUMI COMPONENTI IL TLB...
            objShapeGearRecess = Utils.GetIShapeByVarName(m_objShapePart, "Spur GearRecess")
            If Not objShapeGearRecess Is Nothing Then oSceneUtils.DeleteShape(objShapeGearRecess)
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' CREA IL MOZZO...
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If m_dblAltTot > 0 Then
            ' A positive total height gets a hub; in that case the hollows shape is neither built
            ' nor removed here.
            Call CreateMozzoIShape(m_objShapePart)
        Else
            ' Cancellazione del mozzo...
            objShapeHub = Utils.GetIShapeByVarName(m_objShapePart, "Spur Side Hub")
            ' Without a hub, hollows are built only for a positive hub diameter; otherwise any
            ' previous hollows shape is deleted.
            If Not objShapeHub Is Nothing Then oSceneUtils.DeleteShape(objShapeHub)

            If m_dblDMozzo > 0 Then
                Call CreateHollows(m_objShapePart)
            Else
                objShapeHub = Utils.GetIShapeByVarName(m_objShapePart, "Spur Hollows")
                If Not objShapeHub Is Nothing Then oSceneUtils.DeleteShape(objShapeHub)
            End If

        End If


        ' The bore is built for a positive DiamForo and deleted otherwise.
        If m_dblForo > 0 Then
            Call CreateHoleIShape(m_objShapePart)
        Else
            ' Cancellazione del foro...
            objShapeHole = Utils.GetIShapeByVarName(m_objShapePart, "Spur Hole")
            If Not objShapeHole Is Nothing Then oSceneUtils.DeleteShape(objShapeHole)
        End If

        ' Copies the requested authored state onto the part, then regenerates it.
        m_objShapePart.AuthoredState = m_bAuthoredState
        Call m_objShapePart.Update()

    End Sub

    ''' <summary>
    ''' Finds or creates the "Spur Gear" extrusion, sized by tip diameter and length, and redraws
    ''' its profile. The profile is the tooth outline between the root and tip circles, or just the
    ''' tip circle in fast mode. The local d holds the root diameter.
    ''' </summary>
    Private Function CreateSpurIShape(ByVal objParent As Object) As Object
        Dim objShapeGear As Object
        Dim lngCon1 As Integer
        Dim objMultiShape As Object
        Dim objComponent As Object
        Dim objICProfile As Object
        Dim objVariable As Object
        Dim bIsNew As Boolean

        Dim d As Double, da1 As Double, lun As Double

        da1 = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)
        lun = Utils.ConvertToSceneUnit(m_objShapePart.page, Lunghezza, m_iUnit)
        d = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPiede, m_iUnit)

        ''''''''''''''''''''''''''''''''''''''''''''''
        ' Create the Spur shape inside the MultiShape
        ''''''''''''''''''''''''''''''''''''''''''''''
        objShapeGear = Utils.GetIShapeByVarName(objParent, "Spur Gear")

        ' A new child is tagged in name slot 100 so that later builds find it with
        ' GetIShapeByVarName. bIsNew ends up False for a shape created here and True for one that
        ' was found.
        If objShapeGear Is Nothing Then
            'Add a solid shape to the MultiShape
            objMultiShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeGear = objMultiShape.Shapes(EyeShapeTypes.triExtrudeShape).Add
            objShapeGear.Name = "Spur Gear"
            objVariable = objShapeGear.Components(EyeShapeComponentTypes.triVariable).Add
            objVariable.Variable(EyeVariableComponentVariables.triName, 100).Value = "Spur Gear"
            'Sets Anchor Point to global 0,0,0
            Call Utils.SetShapeAnchorPosition(objShapeGear, 0, 0, 0)
            bIsNew = False
        Else
            bIsNew = True
        End If

        'Sets size of shape
        Call Utils.InitializeSizebox(objShapeGear, da1, da1, lun)
        'Sets global position of shape
        Call Utils.SetShapePosition(objShapeGear, 0, 0, 0)
        'Get Objects from the MultiShape
        objComponent = objShapeGear.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objICProfile = objComponent.Profile

        ' Old paths are removed from the last index down, so a rebuild never stacks a second
        ' outline on the first.
        For lngCon1 = objICProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            ' Se la shape è già stata creata
            ' allora rimuove tutti i componenti che hanno generato il profilo
            objICProfile.Components(EyeShapeComponentTypes.triPath).Remove(lngCon1)
        Next

        ' Runs for a shape just created above, because bIsNew is False there.
        If Not bIsNew Then
            ' IF THE SHAPE ALREADY EXIST THEN MOVE IN ABSOLUTE DIRECTION ALL COMPONENTS IN IT
            Call Utils.SetShapePosition(objICProfile, 0, 0, 0)
        End If

        ' Create the components
        Dim objProfileComp As Object

        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add

        If Not m_bFastMode Then

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Disegno il contorno principale.
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim alphaIni As Double
            Dim i As Integer
            Dim ytmp As Double, xtmp As Double
            Dim Ang As Double
            Dim dx As Double, dy As Double

            xtmp = d / 2
            ytmp = 0.0#

            ' Starts on the root circle at angle 0; the last tooth ends at 2*PI on this same
            ' point.
            objProfileComp.SetStartPoint(xtmp, ytmp)

            ''''''''''''''PARAMETRIC SPUR GEAR''''''''''''''''

            alphaIni = 360 / m_intZ * (PI / 180) ' Angolo di un dente

            ' Each tooth spans alphaIni = 2*PI / z radians. Per tooth the path arcs from the root
            ' up to the tip at 0.28 of the span, runs along a tip land of span/6.5, arcs back down
            ' to the root at 0.56 of the span plus span/6.5, then follows the root to the next
            ' tooth. For z 20 (18 degrees) the points fall at 5.04, 7.81, 12.85 and 18 degrees.
            ' The loop bound comes from NumeroDenti, which equals m_intZ only while d = m * z.
            For i = 0 To (NumeroDenti - 1)
                Ang = alphaIni * i  ' Angolo per spostarsi di un dente alla volta
                dx = da1 / 2 * Cos(Ang + alphaIni * 0.28)
                dy = da1 / 2 * Sin(Ang + alphaIni * 0.28)
                objProfileComp.AddArcTo(dx, dy, -0.035)
                dx = da1 / 2 * Cos(Ang + alphaIni * 0.28 + alphaIni / 6.5)
                dy = da1 / 2 * Sin(Ang + alphaIni * 0.28 + alphaIni / 6.5)
                objProfileComp.AddLineTo(dx, dy)
                dx = d / 2 * Cos(Ang + alphaIni * 0.56 + alphaIni / 6.5)
                dy = d / 2 * Sin(Ang + alphaIni * 0.56 + alphaIni / 6.5)
                objProfileComp.AddArcTo(dx, dy, -0.035)
                dx = d / 2 * Cos(Ang + alphaIni)
                dy = d / 2 * Sin(Ang + alphaIni)
                objProfileComp.AddLineTo(dx, dy)
            Next

            ' Closes the outline back at the start point.
            objProfileComp.AddLineTo(xtmp, ytmp)
            ''''''''''''''END SPUR GEAR PARAMETRIC''''''''''''''''
        Else
            ' fast mode
            objProfileComp.SetStartPoint(0, 0)
            ' Fast mode draws one circle of tip radius.
            objProfileComp.AddEllipse(0, 0, da1 / 2)
        End If

        Dim objProfileChildComp As Object
        objProfileChildComp = objShapeGear.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Only the height edit handles are activated on the extrusion.
        objProfileChildComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triHeightEditHandles

        ' Regenerates the shape and fits its size box to the new geometry.
        Call objShapeGear.Update
        Call objShapeGear.ResetSizeBox
        'Return the shape
        Return objShapeGear
    End Function

    ''' <summary>
    ''' Finds or creates the "Spur Side Hub" extrusion. It is a cylinder of DiametroMozzo placed at
    ''' z = Lunghezza with height AltezzaTotale minus Lunghezza, so it rises from the far face of
    ''' the gear up to the total height. For example, length 20 and total 35 give a hub 15 high,
    ''' from 20 to 35. Unlike the other builders, it does not reposition an existing profile.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object
        Dim objShapeCyl As Object
        Dim lngCon1 As Integer
        Dim objMultiShape As Object
        Dim objComponent As Object
        Dim objICProfile As Object
        Dim objVariable As Object
        Dim dblD As Double
        Dim dlen As Double
        Dim dheight As Double
        Dim bIsNew As Boolean

        dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDMozzo, m_iUnit)
        dlen = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        dheight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Creo un cilindro nella parte posteriore.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        objShapeCyl = Utils.GetIShapeByVarName(objParent, "Spur Side Hub")

        If objShapeCyl Is Nothing Then
            ''''''''''''''''''''''''''''''''''''''''''''''
            ' Create the hub shape inside the MultiShape
            ''''''''''''''''''''''''''''''''''''''''''''''
            objMultiShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeCyl = objMultiShape.Shapes(EyeShapeTypes.triExtrudeShape).Add
            ' The displayed name differs from the variable tag; lookups use only the tag.
            objShapeCyl.Name = "Side Hub"
            objVariable = objShapeCyl.Components(EyeShapeComponentTypes.triVariable).Add
            objVariable.Variable(EyeVariableComponentVariables.triName, 100).Value = "Spur Side Hub"
            'Sets Anchor Point to global 0,0,0
            Call Utils.SetShapeAnchorPosition(objShapeCyl, 0, 0, 0)
            bIsNew = False
        Else
            bIsNew = True
        End If

        'Sets size of shape
        Call Utils.InitializeSizebox(objShapeCyl, dblD, dblD, dheight - dlen)
        'Sets global position of shape
        Call Utils.SetShapePosition(objShapeCyl, 0, 0, dlen)
        'Get Objects from the MultiShape
        objComponent = objShapeCyl.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objICProfile = objComponent.Profile

        For lngCon1 = objICProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objICProfile.Components(EyeShapeComponentTypes.triPath).Remove(lngCon1)
        Next


        'Create the components
        Dim objProfileComp As Object

        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add
        objProfileComp.SetStartPoint(0, 0)
        objProfileComp.AddEllipse(0, 0, dblD / 2)

        Dim objProfileChildComp As Object
        objProfileChildComp = objShapeCyl.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objProfileChildComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triHeightEditHandles

        Call objShapeCyl.Update
        Call objShapeCyl.ResetSizeBox
        'Return the shape
        Return objShapeCyl
    End Function

    ''' <summary>
    ''' Finds or creates the "Spur Hollows" extrusion, set to subtract, which cuts recesses into the
    ''' web between the hub and the root circle. It reads m_dblDa and m_dblDf directly, so they must
    ''' hold current values; CreateSpurIShape refreshes both before this runs.
    ''' </summary>
    Private Function CreateHollows(ByVal objParent As Object) As Object
        Dim objShapeCyl As Object
        Dim lngCon1 As Integer
        Dim objMultiShape As Object
        Dim objComponent As Object
        Dim objICProfile As Object
        Dim objVariable As Object
        Dim dblD As Double
        Dim dblDHub As Double
        Dim dlen As Double
        Dim bIsNew As Boolean
        Dim dr As Double

        dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDa, m_iUnit)
        dblDHub = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDMozzo, m_iUnit)
        dlen = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Creo gli alleggerimenti della corona.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        objShapeCyl = Utils.GetIShapeByVarName(objParent, "Spur Hollows")

        If objShapeCyl Is Nothing Then
            ''''''''''''''''''''''''''''''''''''''''''''''
            ' Create the hollows shape inside the MultiShape
            ''''''''''''''''''''''''''''''''''''''''''''''
            objMultiShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeCyl = objMultiShape.Shapes(EyeShapeTypes.triExtrudeShape).Add
            objShapeCyl.Name = "Hollows"
            objVariable = objShapeCyl.Components(EyeShapeComponentTypes.triVariable).Add
            objVariable.Variable(EyeVariableComponentVariables.triName, 100).Value = "Spur Hollows"
            'Sets Anchor Point to global 0,0,0
            Call Utils.SetShapeAnchorPosition(objShapeCyl, 0, 0, 0)
            bIsNew = False
        Else
            bIsNew = True
        End If

        'Sets size of shape
        Call Utils.InitializeSizebox(objShapeCyl, dblD - dblDHub, dblD - dblDHub, dlen)
        'Sets global position of shape
        Call Utils.SetShapePosition(objShapeCyl, 0, 0, 0)
        'Get Objects from the MultiShape
        objComponent = objShapeCyl.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objICProfile = objComponent.Profile

        For lngCon1 = objICProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objICProfile.Components(EyeShapeComponentTypes.triPath).Remove(lngCon1)
        Next

        ' As in CreateSpurIShape, this runs for a shape created just above.
        If Not bIsNew Then
            ' IF THE SHAPE ALREADY EXIST THEN MOVE IN ABSOLUTE DIRECTION ALL COMPONENTS IN IT
            Call Utils.SetShapePosition(objICProfile, 0, 0, 0)
        End If

        ' 0        |
        '          |
        '          |
        '    PDIAM |
        '----------| -----------
        '          |    ^
        '      dr  |    |
        '          |    |
        '      dr  |    V
        '          |
        '          |
        '          |

        dr = ((Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDf, m_iUnit) / 2) - (dblDHub / 2)) / 2

        ' dr is half the radial gap between the hub radius and the root radius. Example: root 35
        ' and hub 15 give (17.5 - 7.5) / 2 = 5.
        Dim objProfileComp As Object

        ' The first closed path starts at the hub radius at y 0, runs out by dr, then arcs to
        ' points 1.5 mm inside each end at y = length/3 and back. With hub 15 and dr 5 the points
        ' are (7.5, 0), (12.5, 0), (11, L/3), (9, L/3) and (7.5, 0).
        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add
        objProfileComp.SetStartPoint(dblDHub / 2, 0)
        objProfileComp.AddLineTo(dblDHub / 2 + dr, 0)
        objProfileComp.AddArcTo((dblDHub / 2 + dr) - Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS), dlen / 3, -0.025)
        objProfileComp.AddArcTo(dblDHub / 2 + Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS), dlen / 3, -0.025)
        objProfileComp.AddArcTo(dblDHub / 2, 0, -0.025)

        ' Mirror path at the far end, running from y = length down to two thirds of it, with the
        ' arc bulge sign flipped.
        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add
        objProfileComp.SetStartPoint(dblDHub / 2, dlen)
        objProfileComp.AddLineTo(dblDHub / 2 + dr, dlen)
        objProfileComp.AddArcTo((dblDHub / 2 + dr) - Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS), dlen / 3 * 2, 0.025)
        objProfileComp.AddArcTo(dblDHub / 2 + Utils.ConvertToSceneUnit(m_objShapePart.page, 1.5, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS), dlen / 3 * 2, 0.025)
        objProfileComp.AddArcTo(dblDHub / 2, dlen, 0.025)

        Dim objProfileChildComp As Object
        objProfileChildComp = objShapeCyl.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objProfileChildComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triHeightEditHandles

        ' Subtract makes this child remove material from the gear body instead of adding it.
        objProfileChildComp.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        Call objShapeCyl.Update
        Call objShapeCyl.ResetSizeBox
        'Return the shape
        Return objShapeCyl
    End Function

    ''' <summary>
    ''' Finds or creates the "Spur Hole" extrusion, a subtracting cylinder of DiamForo starting at z
    ''' 0. Its depth is AltezzaTotale when that is nonzero, so the bore also passes through the hub;
    ''' otherwise the depth is Lunghezza.
    ''' </summary>
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim objShapeCyl As Object
        Dim lngCon1 As Integer
        Dim objMultiShape As Object
        Dim objComponent As Object
        Dim objICProfile As Object
        Dim objVariable As Object
        Dim dblDHole As Double
        Dim dlen As Double
        Dim dheight As Double
        Dim bIsNew As Boolean
        Dim dr As Double

        dblDHole = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblForo, m_iUnit)
        dlen = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)
        dheight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblAltTot, m_iUnit)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Creo il foro centrale.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''

        objShapeCyl = Utils.GetIShapeByVarName(objParent, "Spur Hole")

        If objShapeCyl Is Nothing Then
            ''''''''''''''''''''''''''''''''''''''''''''''
            ' Create the hole shape inside the MultiShape
            ''''''''''''''''''''''''''''''''''''''''''''''
            objMultiShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeCyl = objMultiShape.Shapes(EyeShapeTypes.triExtrudeShape).Add
            objShapeCyl.Name = "Hole"
            objVariable = objShapeCyl.Components(EyeShapeComponentTypes.triVariable).Add
            objVariable.Variable(EyeVariableComponentVariables.triName, 100).Value = "Spur Hole"
            'Sets Anchor Point to global 0,0,0
            Call Utils.SetShapeAnchorPosition(objShapeCyl, 0, 0, 0)
            bIsNew = False
        Else
            bIsNew = True
        End If

        ' Example: length 20 and total 35 give a depth of 35, while a total of 0 gives 20.
        If dheight = 0 Then
            dr = dlen
        Else
            dr = dheight
        End If

        'Sets size of shape
        Call Utils.InitializeSizebox(objShapeCyl, dblDHole, dblDHole, dr)
        'Sets global position of shape
        Call Utils.SetShapePosition(objShapeCyl, 0, 0, 0)
        'Get Objects from the MultiShape
        objComponent = objShapeCyl.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objICProfile = objComponent.Profile

        For lngCon1 = objICProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objICProfile.Components(EyeShapeComponentTypes.triPath).Remove(lngCon1)
        Next

        Dim objProfileComp As Object

        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add
        objProfileComp.SetStartPoint(0, 0)
        objProfileComp.AddEllipse(0, 0, dblDHole / 2)

        Dim objProfileChildComp As Object
        objProfileChildComp = objShapeCyl.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objProfileChildComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triHeightEditHandles

        objProfileChildComp.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        Call objShapeCyl.Update
        Call objShapeCyl.ResetSizeBox
        'Return the shape
        Return objShapeCyl
    End Function

    ''' <summary>
    ''' Finds or creates the "Spur GearRecess" subtracting extrusion used in fast mode. It consists
    ''' of two strips 0.01 mm thick running from the axis to the pitch radius, one at y 0 and one at
    ''' y = length.
    ''' </summary>
    Private Function CreateBitmapRecess(ByVal objParent As Object) As Object
        Dim objShapeRec As Object
        Dim lngCon1 As Integer
        Dim objMultiShape As Object
        Dim objComponent As Object
        Dim objICProfile As Object
        Dim dblD As Double
        Dim dlen As Double
        Dim bIsNew As Boolean
        Dim objProfileComp As Object
        Dim objProfileChildComp As Object
        Dim objVar As Object

        dblD = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)
        dlen = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLen, m_iUnit)

        objShapeRec = Utils.GetIShapeByVarName(objParent, "Spur GearRecess")

        If objShapeRec Is Nothing Then
            ''''''''''''''''''''''''''''''''''''''''''''''
            ' Create the recess shape inside the MultiShape
            ''''''''''''''''''''''''''''''''''''''''''''''
            objMultiShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeRec = objMultiShape.Shapes(EyeShapeTypes.triExtrudeShape).Add
            objShapeRec.Name = "GearRecess"
            objVar = objShapeRec.Components(EyeShapeComponentTypes.triVariable).Add
            objVar.Variable(EyeVariableComponentVariables.triName, 100).Value = "Spur GearRecess"
            'Sets Anchor Point to global 0,0,0
            Call Utils.SetShapeAnchorPosition(objShapeRec, 0, 0, 0)
            bIsNew = False
        Else
            bIsNew = True
        End If


        'Sets size of shape
        Call Utils.InitializeSizebox(objShapeRec, dblD, dblD, dlen)
        'Sets global position of shape
        Call Utils.SetShapePosition(objShapeRec, 0, 0, 0)
        'Get Objects from the MultiShape

        objComponent = objShapeRec.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objICProfile = objComponent.Profile

        ' Here the profile is repositioned before the old paths are removed, the reverse of the
        ' order in CreateSpurIShape; again this runs for a newly created shape.
        If Not bIsNew Then
            ' IF THE SHAPE ALREADY EXIST THEN MOVE IN ABSOLUTE DIRECTION ALL COMPONENTS IN IT
            Call Utils.SetShapePosition(objICProfile, 0, 0, 0)
        End If

        For lngCon1 = objICProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objICProfile.Components(EyeShapeComponentTypes.triPath).Remove(lngCon1)
        Next

        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add

        objProfileComp.SetStartPoint(0, 0) ' PARTE DALL'ORIGINE
        objProfileComp.AddLineTo(dblD / 2, 0) ' VA DIRITTO SULLA X FINO AL PUNTO OMOLOGO DI QUELLO STUDIATO
        objProfileComp.AddLineTo(dblD / 2, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)) ' DISEGNA UNA LINEA FINO AD UN CENTESIMO DI MM
        objProfileComp.AddLineTo(0, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)) ' DISEGNA UNA LINEA FINO AD UN CENTESIMO DI MM
        objProfileComp.AddLineTo(0, 0) ' RIPORTA ALLA ORIGINE

        objProfileComp = objICProfile.Components(EyeShapeComponentTypes.triPath).Add
        objProfileComp.SetStartPoint(0, dlen)
        objProfileComp.AddLineTo(dblD / 2, dlen)
        ' The same kind of strip, stepping back 0.01 mm from the far end.
        objProfileComp.AddLineTo(dblD / 2, dlen - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS))
        objProfileComp.AddLineTo(0, dlen - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS))
        objProfileComp.AddLineTo(0, dlen)

        objProfileChildComp = objShapeRec.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objProfileChildComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triHeightEditHandles

        objProfileChildComp.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        Call objShapeRec.Update
        Call objShapeRec.ResetSizeBox

        Return objShapeRec

    End Function


    ''' <summary>
    ''' Reads description, part number, BOM inclusion, custom properties and material from the host
    ''' part into the fields, and keeps the element in m_cIZElement. Failures while reading custom
    ''' properties or the material are swallowed separately; any other failure makes the function
    ''' return False with the fields partly filled.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        Dim zeShape As interop.ICApiIronCAD.IZElement
        Dim zePart As interop.ICApiIronCAD.IZPart
        Dim zePartProp As interop.ICApiIronCAD.IZPartProperty
        Dim zeProps As interop.ICApiIronCAD.IZCustomPropMgr
        Dim valCustProp As Object
        Dim strCustProp As String
        Dim iCust As Integer
        Try
            'Get part data, material and custom props
            zeShape = Utils.XformShapeToIZElement(m_objShapePart)
            ' The same element serves as IZPart here and as IZPartProperty further down for the
            ' material.
            zePart = CType(zeShape, interop.ICApiIronCAD.IZPart)
            m_cIZElement = zeShape

            'Get Part information
            m_strDescr = zePart.BOMDescription
            m_strPartNumber = zePart.BOMPartNumber
            m_bAddToBOM = zePart.IncludedInBOM

            'Get any custom data
            Try
                ' The element's default indexed member returns the custom property manager. The
                ' array holds 26 entries (0 to 25), or Count + 6 when there are more than 25,
                ' which leaves spare slots.
                zeProps = zeShape(True)
                ReDim m_tDCustoms(25)
                If zeProps.Count > 25 Then ReDim m_tDCustoms(zeProps.Count + 5)

                For iCust = 0 To (zeProps.Count - 1)
                    strCustProp = ""
                    valCustProp = Nothing
                    zeProps.GetAt(iCust, strCustProp, valCustProp)

                    m_tDCustoms(iCust).strTitle = strCustProp
                    ' A value that comes back as Nothing is read as an empty string, so the loop
                    ' goes on to the remaining properties.
                    m_tDCustoms(iCust).strValue = Convert.ToString(valCustProp)
                Next
            Catch ex As Exception
            End Try

            Try
                zePartProp = m_cIZElement
                zePartProp.GetMaterialName(m_strMaterial, True)
            Catch ex As Exception
            End Try

            ' Reached only when no exception escaped the outer block; otherwise the function
            ' returns its default, False.
            GetBOMInformation = True
        Catch ex As Exception

        End Try
    End Function

    ' FUNZIONE PER SETTARE LE INFORMAZIONI DI BOM ALLO SHAPE PART
    Function setBOMInformations(ByVal objShape As Object) As Boolean
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' SET PART INFORMATION ON ACTUAL NEW PART
        Dim strPN As String = ""
        ' Pushes the fields back onto objShape: part and link names, BOM fields, a rebuilt custom
        ' property list, the variable slots through SetData, material and density, then the
        ' authored state. It returns True unless an exception escapes one of the unguarded steps.
        Dim zeProps As interop.ICApiIronCAD.IZCustomPropMgr
        Dim zePart As interop.ICApiIronCAD.IZPart
        Dim zePartProp As interop.ICApiIronCAD.IZPartProperty
        Dim iCust As Integer
        Dim dDens As Double
        Dim strPartName As String = ""

        ' Later steps such as SetData and the authored-state copy work on m_objShapePart, so it is
        ' replaced by the given shape first.
        m_objShapePart = objShape

        ''''''''''''''''''''''''''''
        ' SET PART NAME USING DESCRIPTION
        ''''''''''''''''''''''''''''
        strPartName = m_strPartNumber
        ' Use the description as part name if requested
        If m_bSetPartNameUsingDescr Then strPartName = m_strDescr

        ''''''''''''''''''''''''''''
        ' SET TAG NAME
        ''''''''''''''''''''''''''''
        If strPartName <> "" Then
            ' The part and each of its links get the same name; when no name is available they
            ' keep their current names.
            m_objShapePart.name = strPartName
            Dim oLinks As Object
            Dim i As Integer
            Dim n As Integer

            oLinks = m_objShapePart.Links
            If Not oLinks Is Nothing Then
                i = 1
                n = oLinks.Count
                While i <= n
                    oLinks.Item(i).Name = strPartName
                    i = i + 1
                End While
            End If
        End If

        ''''''''''''''''''''''''''''
        ' SET ALL PART INFORMATION
        ''''''''''''''''''''''''''''
        If m_cIZElement Is Nothing Then m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        ' The element is resolved from the shape only when GetBOMInformation has not already set
        ' it.
        zePart = m_cIZElement
        zePart.BOMDescription = m_strDescr
        zePart.BOMPartNumber = m_strPartNumber
        zePart.IncludedInBOM = m_bAddToBOM

        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)

        ' ADD CUSTOM PROPERTY TO PART
        zeProps = m_cIZElement(True)
        ' The loop bound is read once, so the loop runs Count times, and each RemoveAt(1) takes
        ' the item that has slid to index 1, which empties the list.
        For iCust = 1 To zeProps.Count
            zeProps.RemoveAt(1)
        Next

        ' The six standard properties are written first, from the current fields; reading
        ' DiamTesta also refreshes m_dblDa.
        zeProps.AddCustomProp(My.Resources.CUSTOM_TEETH, m_intZ, True)
        zeProps.AddCustomProp(My.Resources.CUSTOM_MODULUS, m_dblM, True)
        zeProps.AddCustomProp(My.Resources.CUSTOM_PDIAM, m_dblD, True)
        zeProps.AddCustomProp(My.Resources.CUSTOM_ODIAM, DiamTesta, True)
        zeProps.AddCustomProp(My.Resources.CUSTOM_THICKNESS, m_dblLen, True)
        zeProps.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        ' The same six pairs overwrite slots 0 to 5 of m_tDCustoms, replacing whatever
        ' GetBOMInformation read there. The numeric values are converted to strings on assignment.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_TEETH
        m_tDCustoms(0).strValue = m_intZ
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MODULUS
        m_tDCustoms(1).strValue = m_dblM
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_PDIAM
        m_tDCustoms(2).strValue = m_dblD
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_ODIAM
        m_tDCustoms(3).strValue = DiamTesta
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_THICKNESS
        m_tDCustoms(4).strValue = m_dblLen
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(5).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For iCust = 0 To m_tDCustoms.Length - 1
                    ' An entry is re-added only when its title is not one of the six standard
                    ' titles and both its title and value are non-empty, so the standard
                    ' properties are never added twice.
                    If m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_TEETH And _
                       m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_MODULUS And _
                       m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_PDIAM And _
                       m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_ODIAM And _
                       m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_THICKNESS And _
                       m_tDCustoms(iCust).strTitle <> My.Resources.CUSTOM_MATERIAL _
                    Then
                        If m_tDCustoms(iCust).strTitle <> "" And m_tDCustoms(iCust).strValue <> "" Then zeProps.AddCustomProp(m_tDCustoms(iCust).strTitle, m_tDCustoms(iCust).strValue, True)
                    End If

                Next
            End If
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' SET ALL USER DATA ABOUT COMPONENT TYPE
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        SetData(m_objShapePart)

        ' SET MASS DENSITY
        Try
            ' The current density is read first so it can be written back unchanged when Density
            ' has not been set.
            zePartProp = m_cIZElement
            dDens = zePartProp.MassDensity

            ' The material name is set only when the host API version parses to 10 or more; errors
            ' in this step are ignored.
            Try
                ' SET MATERIAL NAME
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then zePartProp.SetMaterialName(m_strMaterial, False)
            Catch ex As Exception
            End Try

            ' A positive Density is scaled by 1000, so 7.85 is written as 7850.
            If m_dblDensity > 0 Then
                zePartProp.MassDensity = m_dblDensity * 1000
            Else
                zePartProp.MassDensity = dDens
            End If
        Catch ex As Exception
        End Try

        m_objShapePart.AuthoredState = m_bAuthoredState
        Return True
    End Function
#End Region

#Region "PRIVATE METHODS"
    ''''''''''''''''''''''''''
    ' UTILITY METHODS
    ''''''''''''''''''''''''''
    Private Sub SetData(ByVal objShape As Object)
        ' Stores the gear in the first variable component, creating one if the shape has none.
        ' Name slots 0 and 1 hold fixed tags, and IsSpurShape checks slot 1. Reading NumeroDenti,
        ' Modulo and DiamPrimitivo here rederives z, m and d in that order, and DiamTesta,
        ' DiamPiede and DiamBase refresh their caches.
        Dim objCompVar As Object

        '''''''''''''''''''''''''''''''''''''''
        ' Save data in shape variables
        '''''''''''''''''''''''''''''''''''''''
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objCompVar = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        With objCompVar
            .Variable(EyeVariableComponentVariables.triName, 0).Value = _
                                "IronPRO"
            .Variable(EyeVariableComponentVariables.triName, 1).Value = _
                                "PROGears.Spur"
            .Variable(EyeVariableComponentVariables.triName, 2).Value = _
                                m_strDesCode
            .Variable(EyeVariableComponentVariables.triNumber, 0).Value = _
                                m_lIDType
            .Variable(EyeVariableComponentVariables.triNumber, 1).Value = _
                                NumeroDenti
            .Variable(EyeVariableComponentVariables.triNumber, 2).Value = _
                               Modulo
            .Variable(EyeVariableComponentVariables.triNumber, 3).Value = _
                                AngPressione
            .Variable(EyeVariableComponentVariables.triNumber, 4).Value = _
                                Lunghezza
            .Variable(EyeVariableComponentVariables.triNumber, 5).Value = _
                                DiametroMozzo
            .Variable(EyeVariableComponentVariables.triNumber, 6).Value = _
                                DiamForo
            .Variable(EyeVariableComponentVariables.triNumber, 7).Value = _
                                AltezzaTotale
            ' The Boolean goes into a number slot, and GetData turns any nonzero value back into
            ' True.
            .Variable(EyeVariableComponentVariables.triNumber, 8).Value = _
                                Interno
            .Variable(EyeVariableComponentVariables.triNumber, 10).Value = _
                                DiamPrimitivo
            .Variable(EyeVariableComponentVariables.triNumber, 11).Value = _
                                DiamTesta
            .Variable(EyeVariableComponentVariables.triNumber, 12).Value = _
                               DiamPiede
            .Variable(EyeVariableComponentVariables.triNumber, 13).Value = _
                               DiamBase
            ' CInt(True) is -1 in VB, so the slot holds -1 or 0.
            .Variable(EyeVariableComponentVariables.triNumber, 30).Value = _
                               CInt(m_bFastMode)
            .Variable(EyeVariableComponentVariables.triNumber, 34).Value = _
                               m_iAutoPartNumber

            ' The unit enum is saved so that GetData can reload it.
            .Variable(EyeVariableComponentVariables.triNumber, 50).Value = _
                               m_iUnit

        End With
    End Sub

    ''' <summary>
    ''' Reverse of SetData: fills the fields from the first variable component. The diameters are
    ''' restored as stored, not recomputed. When the shape has no variable component, every field
    ''' keeps its current value.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        Dim objCompVar As Object

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Get data from shape variables
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objCompVar = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            With objCompVar
                m_strDesCode = .Variable(EyeVariableComponentVariables.triName, 2).Value
                m_lIDType = .Variable(EyeVariableComponentVariables.triNumber, 0).Value
                m_intZ = .Variable(EyeVariableComponentVariables.triNumber, 1).Value
                m_dblM = .Variable(EyeVariableComponentVariables.triNumber, 2).Value
                m_dblAp = .Variable(EyeVariableComponentVariables.triNumber, 3).Value
                m_dblLen = .Variable(EyeVariableComponentVariables.triNumber, 4).Value
                m_dblDMozzo = .Variable(EyeVariableComponentVariables.triNumber, 5).Value
                m_dblForo = .Variable(EyeVariableComponentVariables.triNumber, 6).Value
                m_dblAltTot = .Variable(EyeVariableComponentVariables.triNumber, 7).Value
                m_bInternal = .Variable(EyeVariableComponentVariables.triNumber, 8).Value

                m_dblD = .Variable(EyeVariableComponentVariables.triNumber, 10).Value
                m_dblDa = .Variable(EyeVariableComponentVariables.triNumber, 11).Value
                m_dblDf = .Variable(EyeVariableComponentVariables.triNumber, 12).Value
                m_dblDb = .Variable(EyeVariableComponentVariables.triNumber, 13).Value
                m_bFastMode = .Variable(EyeVariableComponentVariables.triNumber, 30).Value
                m_iAutoPartNumber = .Variable(EyeVariableComponentVariables.triNumber, 34).Value
            End With

            ' The authored state comes from the shape itself, not from a slot.
            m_bAuthoredState = objShape.AuthoredState
            m_iUnit = CType(objCompVar.Variable(EyeVariableComponentVariables.triNumber, 50).Value, ICAOCommon.UnitUtils.ICUnit)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' BACKWARD COMPATIBILITY FOR EXISTING MULTISHAPES
            ' WITHOUT UNIT OF MEASURE DATA
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If m_iUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_UNDEFINED Then
                ' Shapes saved without slot 50 read back as undefined and are treated as
                ' millimetres.
                m_iUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS
            End If

        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' to calculate the gear center position for the new
    ' gear created in internal configuration knowing
    ' the fixed gear position and the interasse
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub setGearPositionRespectGear(ByVal objPartGear As Object, ByVal dInterax As Double, ByVal dPickPointX As Double, ByVal sPickPointY As Double, ByRef dPosX As Double, ByRef dPosY As Double, ByRef dPosZ As Double)
        ' Computes where to place a new gear that meshes with objPartGear. It rebuilds the
        ' existing gear's transform from its position and rotation, then shifts it in that gear's
        ' local frame by dInterax toward the pick point.
        Dim objTransformGear As ICAOCommon.ICTransform
        Dim objTransformNewGear As ICAOCommon.ICTransform
        Dim dAngle As Double, dRelx As Double, dRelY As Double
        Dim dAx As Double, dAy As Double, dAz As Double, dAngleR As Double
        Dim dPx As Double, dPy As Double, dPz As Double

        ' READ ACTUAL GEAR 
        Call Utils.GetShapePosition(objPartGear, dPx, dPy, dPz)
        Call Utils.GetShapeRotation(objPartGear, dAx, dAy, dAz, dAngleR)

        objTransformGear = New ICAOCommon.ICTransform
        Call objTransformGear.SetRotation(dAx, dAy, dAz, dAngleR)
        Call objTransformGear.SetPosition(dPx, dPy, dPz)

        ''''''''''''''''''''''''''''''''''''''''
        ' Pick point is where you click with the mouse.
        ' Compute the right angle considering the ZEROs of math on the X
        ''''''''''''''''''''''''''''''''''''''''
        ' Angle
        dAngle = Utils.GetAngleBetweenTwoPoints(0, 0, dPickPointX, sPickPointY)

        ' Interasse
        ''''''''''''''''''''''''''''''''''''''''''''''
        ' Compute the relative position to the other gear
        ''''''''''''''''''''''''''''''''''''''''''''''
        dRelx = dInterax * Cos((dAngle * PI) / 180)
        ' The angle arrives in degrees and is converted here; a centre distance of 60 at 0 degrees
        ' gives (60, 0).
        dRelY = dInterax * Sin((dAngle * PI) / 180)

        objTransformNewGear = New ICAOCommon.ICTransform
        Call objTransformNewGear.InheritTransform(objTransformGear)

        ' The shift is applied in the gear's local frame, where the hook gives the pick point and the
        ' angle is taken. With a centre distance of 60 and an angle of 90 degrees, the offset is (0, 60).
        Call objTransformNewGear.ShiftLocal(dRelx, dRelY, 0)
        Call objTransformNewGear.GetPosition(dPosX, dPosY, dPosZ)

        Call TransformLocalPosToGlobal(dPosX, dPosY, dPosZ)

    End Sub

    ''''''''''''''''
    ' GET THE CENTER POSITION OF THE GEAR WHEN ITS ATTACH TO THE RACK
    ' REFERENCE IS THE PICK POINT ON THE TEETH
    ''''''''''''''''
    Public Sub setGearPositionRespectRack(ByVal objPartGear As Object, ByVal dHeight As Double, ByVal dPickPointX As Double, ByVal dPickPointY As Double, ByRef dPosX As Double, ByRef dPosY As Double, ByRef dPosZ As Double)
        ' Places a gear against a rack. Starting from the rack part's transform, the new centre
        ' lies at the pick point's x along the rack and dHeight above the rack's local origin.
        Dim objTransformGear As ICAOCommon.ICTransform
        Dim objTransformNewGear As ICAOCommon.ICTransform
        Dim dRelx As Double, dRelY As Double
        Dim dAx As Double, dAy As Double, dAz As Double, dAngleR As Double
        Dim dPx As Double, dPy As Double, dPz As Double

        ' READ ACTUAL GEAR 
        Call Utils.GetShapePosition(objPartGear, dPx, dPy, dPz)
        Call Utils.GetShapeRotation(objPartGear, dAx, dAy, dAz, dAngleR)

        objTransformGear = New ICAOCommon.ICTransform
        Call objTransformGear.SetRotation(dAx, dAy, dAz, dAngleR)
        Call objTransformGear.SetPosition(dPx, dPy, dPz)

        ' GET THE PICKPOINT POSITION AS ABSOLUTE TRANSFORMATION VALUE
        objTransformNewGear = New ICAOCommon.ICTransform
        Call objTransformNewGear.InheritTransform(objTransformGear)
        Call objTransformNewGear.ShiftLocal(dPickPointX, dPickPointY, 0)
        Call objTransformNewGear.GetPosition(dPosX, dPosY, dPosZ)


        dRelx = dPickPointX
        ' SOMMA L'ALTEZZA DEL DENTE
        dRelY = dHeight

        ' Example: pick x 12 and dHeight 25 give a local shift of (12, 25); the pick point's y
        ' plays no part in this shift.
        objTransformNewGear = New ICAOCommon.ICTransform
        Call objTransformNewGear.InheritTransform(objTransformGear)
        Call objTransformNewGear.ShiftLocal(dRelx, dRelY, 0)
        Call objTransformNewGear.GetPosition(dPosX, dPosY, dPosZ)

        Call TransformLocalPosToGlobal(dPosX, dPosY, dPosZ)

    End Sub


    ''''''''''''''''
    'LA STRUTTURA DI ICMATRIX4D DEFINISCE DUE MATRICI CHIAMATE
    ' M  (MATRICE 4x4)
    ' Mr (AL ANCHOR POINT)
    ' MASSA/DENSITA CALCOLATE IN M
    '
    ' SETTARE LA TRASLAZIONE IN Mr ( ANCHOR POINT ) FA MUOVERE AL PUNTO "0,0,0" DI Mr 
    '
    ' SETTARE LA TRASLAZIONE IN M MANDA LO SHAPE ALL'INTERNO ASSOLUTO
    '
    ' PER LASCIARE IMMOBILE Mr E DUNQUE L'ANCHOR POINT, ENTRAMBE LE MATRICI DEVONO CONIVIVERE...
    ' AD Mr collabora la globalità della rotazione C1 * C2 * C3....
    ' IL SETROTATION è DA IMPLEMENTARE CON LA LOCALITA'....( AL MOMENTO LA ROTAZIONE E' LOCALE)
    'M = Rg1 * Rg2 * T  Rg è la rotazione locale nel plugin
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function TransformLocalPosToGlobal(ByVal dx As Double, ByVal dy As Double, ByVal dZ As Double) As ICAOCommon.ICMatrix4d
        ' Builds a matrix from the rotation axis and angle of m_objShapePart, sets the given
        ' translation, multiplies by the shape's size-box-to-parent transform and returns the
        ' result.
        Dim IcUtils As New ICAOCommon.SceneUtils
        Dim ICShapePart As ICAOCommon.ICShape
        Dim ICMatrixGlobal As ICAOCommon.ICMatrix4d
        Dim dRotx As Double, dRoty As Double, dRotz As Double, dAngle As Double
        Dim vectRot As ICAOCommon.ICVector4d
        Dim matrixShapeBox As ICAOCommon.ICMatrix4d

        ' The rotation comes from m_objShapePart, so that field must already refer to a shape when
        ' this runs.
        Call Utils.GetShapeRotation(m_objShapePart, dRotx, dRoty, dRotz, dAngle)
        vectRot = New ICAOCommon.ICVector4d
        ICMatrixGlobal = New ICAOCommon.ICMatrix4d
        vectRot.X = dRotx : vectRot.Y = dRoty : vectRot.Z = dRotz
        ICMatrixGlobal.SetRotationAboutArbitraryAxis(vectRot, dAngle, True)
        Call ICMatrixGlobal.SetTranslation(dx, dy, dZ, False)

        'FOR MULTISHAPE
        ICShapePart = New ICAOCommon.ICShape
        ICShapePart.Shape = m_objShapePart
        matrixShapeBox = ICShapePart.SizeboxToParentTransform

        ' Composing with the size-box transform brings in the compound shape's own placement
        ' relative to its parent.
        Call ICMatrixGlobal.MultiplySelfByMatrix(matrixShapeBox)

        ' FOR MULTISHAPE WITH CHILD I MUST REMOVE ABS TRANSFORMATION OF SIZEBOX TO PARENT SCENE
        ' TO AVOID DOUBLE TRANSFORMATION USED TO SET THE ABSOLUTE POSITION TO WORK...FOR INSTANCE
        ' WE HAVE TO CONVERT THE POSITION FROM LOCAL TO GLOBAL TO MOVE THE SHAPE AND IN THIS FUNCTION
        ' THE WORK WILL BE DONE. BUT IF THE SHAPE IS COPIED OUTSIDE THE SIZEBOX THEN ITS MOVED MORE
        ' OF THE TRANSFORMATION AMOUNT PERFORMED..AND YOU HAVE TO CENTERED YOUR SHAPE TO AVOID
        ' REPOSITIONING...

        Call ICMatrixGlobal.GetTranslation(dx, dy, dZ)

        Return ICMatrixGlobal
    End Function

#End Region

End Class
