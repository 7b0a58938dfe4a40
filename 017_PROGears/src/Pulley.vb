' Builds and edits a timing-belt pulley part in the IronCAD scene, and keeps its parameters and
' bill-of-materials data on the shape itself. Create and CreateInPart clear the target's shape
' history. CreateComponent then rebuilds the toothed body and the optional hub, bore, flanges and
' recesses from the dimension fields. setBOMInformations names the part, writes the BOM fields and
' custom properties, and calls SetData to store every parameter in the shape's first variable
' component. The shape constructor runs the reverse path through GetData and GetBOMInformation, so
' a stored pulley can be reloaded, changed through the properties and rebuilt. All geometry is
' converted from m_iUnit into scene units, so that unit must be set before building.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports System.Math

''' <summary>
''' The Guid and ProgId register the class for COM. CLASS_ID repeats the same Guid in braces and is
''' stamped onto built shapes by CreateInPart, so the two values must be changed together.
''' </summary>
<Guid("F22553B3-67EE-4CAC-899E-CA6161742CB0")> _
<ProgId("PROGear.Pulley")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Pulley

#Region "Routines data declaration"
    ''' <summary>
    ''' Besides counting teeth, this sets the angular step of the toothed outline (360/Z degrees).
    ''' It also leads the composite type string that setBOMInformations writes to the custom
    ''' properties.
    ''' </summary>
    Private m_intZ As Integer 'numero dei denti 
    ''' <summary>
    ''' Used for both the sizebox and the outline diameter of the main body when it is built in full
    ''' (non-fast) mode.
    ''' </summary>
    Private m_dblDe As Double 'diametro esterno
    ''' <summary>
    ''' Only drawn in fast mode, as a plain circle. Stored in number slot 10, which is where
    ''' GetPrimitiveDiameter reads it back.
    ''' </summary>
    Private m_dblDp As Double 'diametro primitivo
    ''' <summary>
    ''' Used only as the sizebox diameter of the flange turn shape.
    ''' </summary>
    Private m_dblDf As Double 'diametro delle flanges
    ''' <summary>
    ''' Sets the hub circle diameter, and also the inner radius of both recess rings in
    ''' CreateHollows.
    ''' </summary>
    Private m_dblDm As Double 'diametro del mozzo
    ''' <summary>
    ''' A value of zero or less makes CreateComponent delete the bore shape instead of building it.
    ''' </summary>
    Private m_dblD As Double 'diametro foro
    ''' <summary>
    ''' Width of the main body's sizebox. It is also the height over which the recesses and flanges
    ''' are laid out, and the bore depth when there is no hub.
    ''' </summary>
    Private m_dblF As Double 'larghezza pulegga
    ''' <summary>
    ''' A value of zero or less deletes the hub and makes the bore span m_dblF instead of this
    ''' length.
    ''' </summary>
    Private m_dblL As Double 'larghezza totale
    ''' <summary>
    ''' Outer diameter of the two recess rings. A value of zero or less deletes the recess shape.
    ''' </summary>
    Private m_dblDi As Double 'diametro incasso
    ''' <summary>
    ''' Passed as the lookup argument to DataUtils.getFlangesDimensions. A value of zero or less
    ''' deletes the flange shape.
    ''' </summary>
    Private m_iNumFlangia As Integer 'numero di flange
    ''' <summary>
    ''' Written to text slot 15 and embedded in the type custom property, for example "20-5M-15".
    ''' </summary>
    Private m_strPasso As String 'passo della cinghia
    Private m_iLargCinghia As Integer 'larghezza della cinghia
    ''' <summary>
    ''' Stored in number slot 0 by SetData; GetIDType reads the same slot back.
    ''' </summary>
    Private m_lIDType As Double 'tipo di pulegge metriche o inch
    Private m_lngCompID As Long
    ''' <summary>
    ''' GetData replaces an empty stored value with "HTD"; the value is saved in text slot 3.
    ''' </summary>
    Private m_strType As String
    'For BOM
    Private m_strPartNumber As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Mirrors the part's custom properties. GetBOMInformation fills it in property order, and
    ''' setBOMInformations overwrites slots 0 to 4 with the five pulley values before re-adding the
    ''' remaining non-empty entries.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Stays 0 until set through Density. A positive value is written to the part scaled by 1000;
    ''' zero keeps the part's current density.
    ''' </summary>
    Private m_dblDensity As Double
    ''' <summary>
    ''' When True, the main body is a plain circle of diameter Dp instead of the toothed outline.
    ''' Stored in number slot 30.
    ''' </summary>
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean 'It indicates if the Shape has been modified by Addin (it's interval parameter)

    ''' <summary>
    ''' The compound shape being built or edited. It is assigned by the shape constructor, DblClick,
    ''' Create, CreateInPart and setBOMInformations, and every builder reads the scene page from it
    ''' for unit conversion.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element view of m_objShapePart obtained through Utils.XformShapeToIZElement. It is refreshed
    ''' by GetBOMInformation and setBOMInformations and exposed through IZElementPart.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement

    ''' <summary>
    ''' Unit in which all dimension fields are expressed. Each builder converts with
    ''' Utils.ConvertToSceneUnit against the part's page. SetData does not store it.
    ''' </summary>
    Private m_iUnit As ICAOCommon.UnitUtils.ICUnit

    Private Const CLASS_ID As String = "{F22553B3-67EE-4CAC-899E-CA6161742CB0}"
#End Region

#Region "Init"
    ''' <summary>
    ''' Leaves every field at its default until properties are assigned or Create is called.
    ''' </summary>
    Public Sub New()
        'do nothing
    End Sub

    ''' <summary>
    ''' Loads an existing pulley. The shape must be stored before GetBOMInformation runs, because
    ''' that method reads m_objShapePart rather than taking an argument.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        Call GetData(m_objShapePart)
        Call GetBOMInformation()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Not saved on the shape by SetData, so a pulley reloaded through the shape constructor has no
    ''' unit until a caller sets one.
    ''' </summary>
    Public Property UnitOfMeasure() As ICAOCommon.UnitUtils.ICUnit
        Get
            UnitOfMeasure = m_iUnit
        End Get
        Set(ByVal Value As ICAOCommon.UnitUtils.ICUnit)
            m_iUnit = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Type = m_strType
        End Get
        Set(ByVal Value As String)
            m_strType = Value
        End Set
    End Property

    Public Property Passo() As String
        Get
            Passo = m_strPasso
        End Get
        Set(ByVal Value As String)
            m_strPasso = Value
        End Set
    End Property

    Public Property LarghezzaCinghia() As Integer
        Get
            LarghezzaCinghia = m_iLargCinghia
        End Get
        Set(ByVal Value As Integer)
            m_iLargCinghia = Value
        End Set
    End Property

    Public Property NumeroDenti() As Integer
        Get
            NumeroDenti = m_intZ
        End Get
        Set(ByVal Value As Integer)
            m_intZ = Value
        End Set
    End Property

    Public Property DiamPrimitivo() As Double
        Get
            DiamPrimitivo = m_dblDp
        End Get
        Set(ByVal Value As Double)
            m_dblDp = Value
        End Set
    End Property

    Public Property DiamEsterno() As Double
        Get
            DiamEsterno = m_dblDe
        End Get
        Set(ByVal Value As Double)
            m_dblDe = Value
        End Set
    End Property

    Public Property DiametroMozzo() As Double
        Get
            DiametroMozzo = m_dblDm
        End Get
        Set(ByVal Value As Double)
            m_dblDm = Value
        End Set
    End Property

    Public Property DiametroFlangia() As Double
        Get
            DiametroFlangia = m_dblDf
        End Get
        Set(ByVal Value As Double)
            m_dblDf = Value
        End Set
    End Property

    Public Property DiametroIncasso() As Double
        Get
            DiametroIncasso = m_dblDi
        End Get
        Set(ByVal Value As Double)
            m_dblDi = Value
        End Set
    End Property

    Public Property DiametroForo() As Double
        Get
            DiametroForo = m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property

    Public Property LarghezzaTotale() As Double
        Get
            LarghezzaTotale = m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property

    Public Property LarghezzaPuleggia() As Double
        Get
            LarghezzaPuleggia = m_dblF
        End Get
        Set(ByVal Value As Double)
            m_dblF = Value
        End Set
    End Property

    Public Property NumeroFlangia() As Integer
        Get
            NumeroFlangia = m_iNumFlangia
        End Get
        Set(ByVal Value As Integer)
            m_iNumFlangia = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing this only affects the next rebuild; CreatePulleyIShape reads it when it draws the
    ''' body outline.
    ''' </summary>
    Public Property FastMode() As Boolean
        Get
            FastMode = m_bFastMode
        End Get
        Set(ByVal Value As Boolean)
            m_bFastMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Loaded by GetData from the shape, and written back onto the shape by CreateComponent and
    ''' setBOMInformations.
    ''' </summary>
    Public Property AuthoredState() As Boolean
        Get
            AuthoredState = m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property

    ''' <summary>
    ''' Non-positive values are ignored, so assigning 0 or a negative number leaves the previous
    ''' density in place.
    ''' </summary>
    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                m_dblDensity = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, setBOMInformations names the part after the BOM description instead of the part
    ''' number.
    ''' </summary>
    Public Property PartNameUsingDescr() As Boolean
        Get
            PartNameUsingDescr = m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            ShapePart = m_objShapePart
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing until GetBOMInformation or setBOMInformations has run.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
    End Property

    ''' <summary>
    ''' Only held in memory here; SetData does not write it to the shape.
    ''' </summary>
    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property IDTypeComponent() As Double
        Get
            IDTypeComponent = m_lIDType
        End Get
        Set(ByVal Value As Double)
            m_lIDType = Value
        End Set
    End Property

    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    Public Property Material() As String
        Get
            Material = m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            CodeConf = m_strDesCode
        End Get
        Set(ByVal Value As String)
            m_strDesCode = Value
        End Set
    End Property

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

    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property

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

    ''' <summary>
    ''' Stored in number slot 34 by SetData and read back by GetData.
    ''' </summary>
    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the field's own array, so a caller holding it sees the changes setBOMInformations
    ''' makes to slots 0 to 4.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get

        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns True only when the first variable component's text slot 1 holds the marker that
    ''' SetData writes. A shape with no variable component returns False.
    ''' </summary>
    Public Function IsPulleyShape(ByVal objShape As Object) As Boolean

        Dim bIsPulley As Boolean
        Dim objComp As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            If objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PROGears.Pulley" Then
                bIsPulley = True
            End If

        End If

        IsPulleyShape = bIsPulley
    End Function

    ''' <summary>
    ''' Reads number slot 1, where SetData stores the tooth count. Returns 0 when the shape has no
    ''' variable component.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        Dim objComp As Object, iNumberTeethOnPulley As Integer

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            iNumberTeethOnPulley = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
        End If

        GetTeethNumbers = iNumberTeethOnPulley
    End Function

    ''' <summary>
    ''' Reads number slot 10, where SetData stores Dp. Returns 0 when the shape has no variable
    ''' component.
    ''' </summary>
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        Dim objComp As Object, dblPrimaryDiameter As Double

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            dblPrimaryDiameter = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
        End If

        GetPrimitiveDiameter = dblPrimaryDiameter
    End Function

    ''' <summary>
    ''' Reads number slot 0, where SetData stores the type id, and converts the stored value to Long
    ''' on assignment.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long
        Dim objComp As Object, lIDType As Long

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            lIDType = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
        End If

        GetIDType = lIDType
    End Function

    ''' <summary>
    ''' Reads number slot 30. SetData stores CInt(True), which is -1, and any nonzero value converts
    ''' back to True.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        Dim objComp As Object, bFastMode As Boolean

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            bFastMode = objComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value
        End If

        GetFastMode = bFastMode
    End Function

    ''' <summary>
    ''' Opens the pulley dialog in edit mode for a double-clicked part. It does so only when the
    ''' host process has no dialog open and the license check grants permission; otherwise the part
    ''' is left untouched.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        Dim fForm2 As dlgGears
        Dim hIcad As Integer
        Dim dblResult As Long = 0
        Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim bPermit As Boolean = False

        Dim intLicTotalDays As Long = 0
        Dim licenseActive As IPROMain.IPROLic.LicenseAddinType
        Dim licSoft As New IPROMain.IPROLic

        Dim objApp As Object = objPart.application
        objBaseApp = Nothing

        ' Tries the ZIronCADApp handle first and then ZInovateApp. Each attempt swallows its own
        ' exception, so a failure of the first still lets the second run.
        Try
            objBaseApp = objApp.ZIronCADApp
        Catch ex As Exception
            ' do nothing
        End Try

        Try
            If objBaseApp Is Nothing Then
                objBaseApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
            ' do nothing
        End Try

        ' The host process id is what AreAllDialogsClosed uses to look for open host windows.
        hIcad = objBaseApp.GetProcessID

        Dim oDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
        ' If any host dialog is open, control jumps to the end label and nothing is edited.
        If Not oDialogs.AreAllDialogsClosed(hIcad) Then
            GoTo Continue1
        End If

        ' There are two license routes. The add-in build asks the host license and permits only
        ' Trial or Full. Other builds read the license file in the application folder silently and
        ' permit only when the two returned counts differ by exactly the fixed constant.
        If licSoft.IsIronCADAddinVersion() Then
            licSoft.SilentMode = False
            licenseActive = licSoft.VerifyIronCADAddInLicense(objBaseApp)
            Select Case licenseActive
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bPermit = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bPermit = True
            End Select
        Else
            licSoft.SilentMode = True
            intLicTotalDays = licSoft.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", dblResult)
            If (intLicTotalDays - dblResult) <> 15061985 Then 'se la licenza non è più valida
                bPermit = False
            Else
                bPermit = True
            End If
        End If

        If Not bPermit Then Exit Sub

        ' The part is remembered here before the dialog appears.
        m_objShapePart = objPart
        fForm2 = New dlgGears

        Dim hwnd As Int32
        Dim win As Win32HWNDWrapper
        objApp = objPart.application
        hwnd = objApp.hwnd
        ' Wraps the host main-window handle so the dialog is shown owned by the host window.
        win = New Win32HWNDWrapper(hwnd)

        ' OnEdit and PartToEdit make the dialog work on this part instead of creating a new one.
        fForm2.OnEdit = True
        fForm2.PartToEdit = objPart

        ' Show with an owner is modeless, so DblClick returns right away and any edits happen
        ' later through the dialog.
        fForm2.Show(win)

Continue1:

    End Sub

    ' INTERFACES METHODS (Entry point from Vbapplication)
    Public Function Create(ByVal objParent As Object) As Object
        ' Adds a new compound shape to the parent's shape history, builds the pulley inside it,
        ' and returns the new shape to the caller.
        Dim sceneHelper As New ICAOCommon.SceneUtils
        Dim shapeHistory As Object = sceneHelper.GetShapeHistory(objParent)

        'Create shape on the same page of the parent (calls CreateInPart)
        m_objShapePart = shapeHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
        ' CreateInPart does the whole build, including BOM data, on the shape just added.
        Call CreateInPart(m_objShapePart)

        'this function must return the object created
        sceneHelper = Nothing
        Create = m_objShapePart

    End Function

    ''' <summary>
    ''' Serves both new parts and modified ones. It empties the shape history, rebuilds every
    ''' sub-shape, tags the shape with CLASS_ID and writes BOM data, returning the result of
    ''' setBOMInformations.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim sceneHelper As Object, objParent As Object, objParentShapes As Object
        Dim nShapesCount As Integer
        Dim strName() As String = Nothing
        Dim nIndex As Integer, objShapeToDelete As Object

        'New and modify case
        Call Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        'First of all, we need to handle "Parent Shape" returned from sceneHelper.GetShapeHistory method
        'that contains just the "Bindings" instead of created shape
        sceneHelper = New ICAOCommon.SceneUtils
        ' The shape history holds the shapes already inside the part. All of them are deleted, so
        ' nothing from a previous build remains before CreateComponent runs.
        objParent = sceneHelper.GetShapeHistory(objShape)
        objParentShapes = objParent.Shapes
        nShapesCount = objParentShapes.Count

        'Start from the last to the first (in order to avoid indexing changes)
        For nIndex = nShapesCount To 1 Step -1
            objShapeToDelete = objParentShapes.Item(nIndex)
            If Not objShapeToDelete Is Nothing Then
                sceneHelper.DeleteShape(objShapeToDelete)
            End If
        Next
        sceneHelper = Nothing

        'Now we need to add to created shape the following variables (stored in "Component Variables")
        Call CreateComponent()

        'Show component on "Part Tree"
        m_objShapePart.Page.Update()
        ' Runs after the page update, and tags the part with this class's id through
        ' Utils.SetGearBehavior.
        Call Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ' setBOMInformations returns True whenever it runs to the end, because its failures are
        ' caught internally.
        CreateInPart = setBOMInformations(m_objShapePart)
    End Function

    ''' <summary>
    ''' Names the part, writes the BOM fields, rebuilds the custom property list, stores the
    ''' parameters with SetData, and sets material, density and authored state. Every later step
    ''' works on the passed shape, which replaces m_objShapePart.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim strID As String
        Dim strIDValue As String

        Dim objZCustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim objZPart As interop.ICApiIronCAD.IZPart
        Dim objZPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim strName As String

        strID = ""
        strIDValue = ""

        m_objShapePart = objShape

        'Check for new part name
        strName = m_strPartNumber 'default name = part number
        ' Part naming: the part number by default, or the BOM description when PartNameUsingDescr
        ' is set. An empty result leaves both the part name and its link names unchanged.
        If m_bSetPartNameUsingDescr Then
            strName = m_strDescr 'default name = BOM Description
        End If
        If strName <> "" Then
            m_objShapePart.name = strName
            'Part may also exist in the link tree
            Dim links As Object = m_objShapePart.Links
            ' Link items are indexed from 1, and each one is given the same name as the part.
            If links IsNot Nothing Then
                For ilinks As Integer = 1 To links.Count
                    links.Item(ilinks).Name = strName
                Next
            End If
        End If

        'BE CAREFUL m_objShapePart.element not work
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        ' The same element is used through its IZPart interface to set the BOM description, part
        ' number and inclusion flag.
        objZPart = m_cIZElement
        objZPart.BOMDescription = m_strDescr
        objZPart.BOMPartNumber = m_strPartNumber
        objZPart.IncludedInBOM = m_bAddToBOM

        ' Provides 26 empty slots when nothing was loaded, which is enough for the five fixed
        ' writes into indexes 0 to 4.
        If m_tDCustoms Is Nothing Then
            ReDim m_tDCustoms(25)
        End If

        'Get properties manager
        objZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

        'first step: cancel all iPros User Data.
        For indexProp As Integer = 1 To objZCustomPropMgr.Count
            ' The loop count is evaluated once. Each pass removes whatever is currently first, so
            ' N passes empty a list of N properties.
            objZCustomPropMgr.RemoveAt(1)
        Next

        ' The five pulley properties are always added first, ahead of any user entries.
        objZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_TEETH, m_intZ, True)
        objZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_PDIAM, m_dblDp, True)
        objZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_ODIAM, m_dblDe, True)
        ' Builds the type string from teeth, pitch and belt width; for example Z=20, pitch "5M"
        ' and width 15 give "20-5M-15".
        objZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_TYPE, m_intZ & "-" & m_strPasso & "-" & m_iLargCinghia, True)
        objZCustomPropMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        'Finally, set UDL values
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_TEETH
        ' Slots 0 to 4 are overwritten with the values just written, whatever GetBOMInformation
        ' had loaded into them.
        m_tDCustoms(0).strValue = m_intZ
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_PDIAM
        m_tDCustoms(1).strValue = m_dblDp
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_ODIAM
        m_tDCustoms(2).strValue = m_dblDe
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_TYPE
        m_tDCustoms(3).strValue = m_intZ & "-" & m_strPasso & "-" & m_iLargCinghia
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(4).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i As Integer = 0 To m_tDCustoms.Length - 1
                    ' Entries whose title matches one of the five fixed titles are skipped, so
                    ' those properties are not added twice.
                    If Not ((m_tDCustoms(i).strTitle = My.Resources.CUSTOM_TEETH) Or (m_tDCustoms(i).strTitle = My.Resources.CUSTOM_PDIAM) Or (m_tDCustoms(i).strTitle = My.Resources.CUSTOM_ODIAM) _
                        Or (m_tDCustoms(i).strTitle = My.Resources.CUSTOM_TYPE) Or (m_tDCustoms(i).strTitle = My.Resources.CUSTOM_MATERIAL)) Then
                        ' Both the title and the value must be non-empty. Unused slots left by
                        ' ReDim have empty titles and are skipped.
                        If (m_tDCustoms(i).strTitle <> "") And (m_tDCustoms(i).strValue <> "") Then
                            objZCustomPropMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                        End If
                    End If
                Next
            End If
        End If

        ' SetData stores every pulley parameter in the shape's variable component, which is what
        ' GetData and IsPulleyShape read later.
        Call SetData(m_objShapePart)

        Dim dDensity As Double
        Try

            ' The current density is read first so it can be written back unchanged when no
            ' positive density was set.
            objZPartProperty = m_cIZElement
            dDensity = objZPartProperty.MassDensity

            Try

                ' Val parses the leading number of the version string, so "10.0" gives 10. The
                ' material name is set only from version 10 upward, and any error is ignored.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
                    Call objZPartProperty.SetMaterialName(m_strMaterial, False)
                End If
            Catch ex As Exception
                'Do nothing
            End Try

            ' A set density is multiplied by 1000 before storing; for example 7.85 is written as
            ' 7850.
            If m_dblDensity > 0 Then
                objZPartProperty.MassDensity = m_dblDensity * 1000.0#
            Else
                objZPartProperty.MassDensity = dDensity
            End If

        Catch ex As Exception
            ' do nothing
        End Try

        ' Copies the authored flag loaded by GetData, or set through AuthoredState, onto the
        ' shape.
        m_objShapePart.AuthoredState = m_bAuthoredState

        setBOMInformations = True

    End Function

    'BOM
    Private Function GetBOMInformation() As Boolean
        ' Reads the BOM fields, custom properties and material from m_objShapePart into the
        ' fields. It returns True on success; an error outside the inner handlers jumps to Err_Sub
        ' and the function returns False.
        Dim strParameter As String
        Dim dblParameterValue As Double
        Dim objZCustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim objParameter As Object
        Dim strName As String
        Dim objElement As interop.ICApiIronCAD.IZElement
        Dim objZPart As interop.ICApiIronCAD.IZPart
        Dim objZPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim bIsFixMaterial As Boolean

        Try

            objElement = Utils.XformShapeToIZElement(m_objShapePart)
            objZPart = objElement
            m_cIZElement = objElement

            m_strDescr = objZPart.BOMDescription
            m_strPartNumber = objZPart.BOMPartNumber
            m_bAddToBOM = objZPart.IncludedInBOM

            'Get properties manager
            Try

                ' A failure anywhere while reading custom properties is ignored, leaving the array
                ' in whatever state it had reached.
                objZCustomPropMgr = objElement.CustomPropMgr(True)

                'set max length of udl array
                ReDim m_tDCustoms(25)
                ' The array starts with 26 slots and grows to Count + 5 when there are more than
                ' 25 properties; for example, 30 properties give indexes 0 to 35.
                If objZCustomPropMgr.Count > 25 Then
                    ReDim m_tDCustoms(objZCustomPropMgr.Count + 5)
                End If

                ' GetAt is indexed from 0, so property i goes into slot i.
                For index As Integer = 0 To objZCustomPropMgr.Count - 1
                    strName = ""
                    objParameter = Nothing
                    Call objZCustomPropMgr.GetAt(index, strName, objParameter)
                    m_tDCustoms(index).strTitle = strName
                    ' Convert.ToString turns a Nothing value into an empty string, which
                    ' setBOMInformations later skips.
                    m_tDCustoms(index).strValue = Convert.ToString(objParameter)
                Next
            Catch ex As Exception
                ' do nothing
            End Try

            Try

                ' GetMaterialName fills m_strMaterial and the fixed-material flag. On failure the
                ' previous material is kept.
                objZPartProperty = m_cIZElement
                ' Check for Fixed material
                objZPartProperty.GetMaterialName(m_strMaterial, bIsFixMaterial)
            Catch ex As Exception
            End Try

            GetBOMInformation = True

        Catch ex As Exception
            GoTo Err_Sub
        End Try
        Exit Function
Err_Sub:
    End Function

    ' PULIGGIA
    Private Sub CreateComponent()
        ' Always rebuilds the main body. Each optional feature is built when its controlling
        ' dimension is positive; otherwise any existing sub-shape with that tag is deleted, so
        ' turning a feature off removes it from the part.
        Dim sceneHelper As New ICAOCommon.SceneUtils
        Dim objTemp1 As Object
        Dim BaseCreated As Object

        BaseCreated = CreatePulleyIShape(m_objShapePart) ' create cylinder and options

        ' The hub exists only when the total length L is positive.
        If m_dblL > 0 Then
            CreateMozzoIShape(m_objShapePart) ' create side hub
        Else
            objTemp1 = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Side Hub")
            If Not objTemp1 Is Nothing Then
                Call sceneHelper.DeleteShape(objTemp1)
            End If
        End If

        ' The bore exists only for a positive bore diameter.
        If m_dblD > 0 Then
            CreateHoleIShape(m_objShapePart) ' create hole
        Else
            objTemp1 = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Hole")
            If Not objTemp1 Is Nothing Then
                Call sceneHelper.DeleteShape(objTemp1)
            End If
        End If

        ' Flanges are built only for a positive flange count, and even then only if DataUtils
        ' returns dimensions for it.
        If m_iNumFlangia > 0 Then
            CreateFlanges(m_objShapePart) ' create flanges
        Else
            objTemp1 = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Flanges")
            If Not objTemp1 Is Nothing Then
                Call sceneHelper.DeleteShape(objTemp1)
            End If
        End If

        ' The recesses exist only for a positive recess diameter.
        If m_dblDi > 0 Then
            CreateHollows(m_objShapePart) ' create hollows
        Else
            objTemp1 = Utils.GetIShapeByVarName(m_objShapePart, "Pulley Hollows")
            If Not objTemp1 Is Nothing Then
                Call sceneHelper.DeleteShape(objTemp1)
            End If
        End If

        m_objShapePart.AuthoredState = m_bAuthoredState

        ' A final update of the compound shape after all sub-shapes have been rebuilt or removed.
        m_objShapePart.Update()
    End Sub

    ''' <summary>
    ''' Finds the "Pulley" extrude by its tag, or creates it, and then replaces its profile with
    ''' either the toothed outline or the fast-mode circle.
    ''' </summary>
    Private Function CreatePulleyIShape(ByVal objParent As Object) As Object
        Dim bAlreadyExist As Boolean
        Dim lIndex As Integer
        Dim dblPulleyDiameter As Double, dblNComponent As Integer, dblComponent As Integer
        Dim dblCenterX As Double, dblPulleyThickness As Double
        Dim dblCenterY As Double
        Dim lCount As Integer
        Dim dblStartComponent As Double, dblToothAngle As Double
        Dim dblRadius As Double

        Dim dDiameter As Double, dblParamBeltWidth As Double, FlangeDiameter As Double
        Dim dblParamBeltHeight As Double, dblParamBeltLength As Double, dblParamBeltBase As Double
        Dim objPulleyShape, objPulleyProfile, objPulleyComp As Object
        Dim strBeltType As String, ish As Object

        ' The lookup uses the tag written to text slot 100 of the sub-shape's own variable
        ' component, not the display name.
        objPulleyShape = Utils.GetIShapeByVarName(objParent, "Pulley")
        If objPulleyShape Is Nothing Then
            'Create shape and sketch placed on YZ plane
            objPulleyComp = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objPulleyShape = objPulleyComp.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objPulleyShape.Name = "Pulley"
            ish = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            ish.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Pulley"
            Utils.SetShapeAnchorPosition(objPulleyShape, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If

        ' The diameter comes from De. The second value holds the pulley width F, which sets the
        ' sizebox's third dimension.
        dDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)
        FlangeDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, LarghezzaPuleggia, m_iUnit)

        'Initialize Sizebox    
        Utils.InitializeSizebox(objPulleyShape, dDiameter, dDiameter, FlangeDiameter)

        'HERE PARAMETER
        Utils.SetShapePosition(objPulleyShape, 0, 0, 0)

        ' The profile is the sketch that gets extruded; its path list is emptied before redrawing.
        objPulleyComp = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objPulleyProfile = objPulleyComp.Profile

        'Save number of Profile Components
        lCount = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

        'reset all Profile component before insert again...
        For dblNComponent = lCount To 1 Step -1
            ' Removing paths from last to first keeps the remaining indexes valid, so no old
            ' outline survives the redraw.
            objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(dblNComponent)
        Next dblNComponent

        ' Only a newly created profile is positioned at the origin; an existing profile keeps its
        ' placement.
        If bAlreadyExist = False Then
            'HERE PARAMETER
            Call Utils.SetShapePosition(objPulleyProfile, 0, 0, 0)
        End If

        strBeltType = m_strPasso
        'Disegno Pulegge
        Select Case strBeltType
            Case "3M"
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 2.41#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Case "5M"
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 3.8#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Case "8M"
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 5.6#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Case "14M"
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 6.1#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Case "20M"
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 8.4#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Case Else
                dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, 1.0#, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        End Select

        objPulleyComp = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        dblParamBeltWidth = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)

        If Not m_bFastMode Then

            ' Full mode starts the outline at angle 0 on the outer radius, De/2.
            dblCenterX = dblParamBeltWidth / 2
            dblCenterY = 0

            objPulleyComp.SetStartPoint(dblCenterX, dblCenterY)

            ' The tooth pitch in radians is 2π/Z; for example Z=20 gives 18°, about 0.314 rad.
            dblToothAngle = (360 / m_intZ) * (Math.PI / 180)
            ' Each tooth adds two arcs. The last tooth ends at angle Z×step, which is 360°, back
            ' on the start point, so the outline closes.
            For dblComponent = 0 To (NumeroDenti - 1)
                'Calcolo il punto di partenza del primo componente da disegnare 
                dblStartComponent = dblToothAngle * dblComponent

                'Disegno dente
                dblCenterX = (dblParamBeltWidth / 2 * Cos(dblStartComponent + dblToothAngle * (3 / 4)))
                ' The first arc ends three quarters of the way through the tooth pitch; with Z=20
                ' the first tooth's arc ends at 13.5°.
                dblCenterY = (dblParamBeltWidth / 2 * Sin(dblStartComponent + dblToothAngle * (3 / 4)))
                objPulleyComp.AddArcTo(dblCenterX, dblCenterY, 0.5)

                ' The second arc ends at the start of the next pitch, 18° in the Z=20 example, on
                ' the same outer radius.
                dblCenterX = (dblParamBeltWidth / 2 * Cos(dblStartComponent + dblToothAngle * (4 / 4)))
                dblCenterY = (dblParamBeltWidth / 2 * Sin(dblStartComponent + dblToothAngle * (4 / 4)))
                objPulleyComp.AddArcTo(dblCenterX, dblCenterY, -0.1)

            Next dblComponent

        Else
            ' Fast mode replaces the teeth with one circle of radius Dp/2 centred on the origin.
            objPulleyComp.SetStartPoint(0, 0)
            objPulleyComp.AddEllipse(0, 0, Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit) / 2)
        End If

        ' Turns off the interactive edit handles on the extrusion, so the body is sized only by
        ' these parameters.
        objPulleyProfile = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objPulleyProfile.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        'NOW update shape
        objPulleyShape.Update()

        'resetta sizebox
        objPulleyShape.ResetSizeBox()

        ' The returned body shape is not used by CreateComponent.
        CreatePulleyIShape = objPulleyShape

    End Function

    ''' <summary>
    ''' Finds or creates the hub extrude and redraws it as a single circle of diameter Dm, with the
    ''' sizebox set to Dm by Dm by L.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object
        Dim bAlreadyExist As Boolean
        Dim lIndex As Integer
        Dim dblNComponent As Integer
        Dim lCount As Integer

        Dim dDiameter As Double, dblParamBeltWidth As Double
        Dim objPulleyShape, objPulleyProfile, objPulleyComp As Object
        Dim ish As Object

        'Find for created shape
        objPulleyShape = Utils.GetIShapeByVarName(objParent, "Pulley Side Hub")
        ' The display name is "Side Hub", but lookups go through the tag "Pulley Side Hub".
        If objPulleyShape Is Nothing Then
            'Create shape and sketch placed on YZ plane
            objPulleyComp = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objPulleyShape = objPulleyComp.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objPulleyShape.Name = "Side Hub"
            ish = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            ish.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Pulley Side Hub"
            Utils.SetShapeAnchorPosition(objPulleyShape, 0, 0, 0)
            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If

        dDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblParamBeltWidth = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblL, m_iUnit)

        'Initialize Sizebox
        Call Utils.InitializeSizebox(objPulleyShape, dDiameter, dDiameter, dblParamBeltWidth)

        'HERE PARAMETER
        Call Utils.SetShapePosition(objPulleyShape, 0, 0, 0)

        ' The old paths are cleared in reverse order before the new circle is added.
        objPulleyComp = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objPulleyProfile = objPulleyComp.Profile

        'Salvo il numeri di Componenti di Profile
        lCount = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

        'Resetto tutti i Componenti di Profile prima di inserirli. 
        For dblNComponent = lCount To 1 Step -1
            objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(dblNComponent)
        Next dblNComponent

        ' A single circle of radius Dm/2 centred on the axis.
        objPulleyComp = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objPulleyComp.SetStartPoint(0, 0)
        objPulleyComp.AddEllipse(0, 0, dDiameter / 2)

        objPulleyProfile = objPulleyShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objPulleyProfile.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        objPulleyShape.Update()
        objPulleyShape.ResetSizeBox()

        CreateMozzoIShape = objPulleyShape

    End Function

    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim bAlreadyExist As Boolean
        Dim lIndex As Integer
        Dim dblNComponent As Integer
        Dim lCount As Integer

        Dim dDiameter As Double, dblParamBeltWidth As Double, FlangeDiameter As Double
        Dim dblParamBeltHeight As Double
        Dim objKeyShape, objKeyProfile, objKeyComp As Object
        Dim ish As Object

        ' Finds or creates the bore extrude, which is set to subtract so it cuts through the body.
        objKeyShape = Utils.GetIShapeByVarName(objParent, "Pulley Hole")

        If objKeyShape Is Nothing Then
            'Creo la shape e sketch posizionandolo sul piano XY
            objKeyComp = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objKeyShape = objKeyComp.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objKeyShape.Name = "Hole"

            ish = objKeyShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            ish.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Pulley Hole"

            Utils.SetShapeAnchorPosition(objKeyShape, 0, 0, 0)

            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If

        ' L and F are both converted here, because the bore depth depends on whether a hub exists.
        dblParamBeltHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblL, m_iUnit)
        FlangeDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)

        dDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD, m_iUnit)
        ' The bore runs through the hub length when there is one, otherwise through the pulley
        ' width; for example L=0 and F=25 give a depth of 25.
        If m_dblL > 0 Then
            dblParamBeltWidth = dblParamBeltHeight
        Else
            dblParamBeltWidth = FlangeDiameter
        End If

        'Inizializzo i valori dello Sketch 
        Call Utils.InitializeSizebox(objKeyShape, dDiameter, dDiameter, dblParamBeltWidth)

        'qui parametri
        Call Utils.SetShapePosition(objKeyShape, 0, 0, 0)

        objKeyComp = objKeyShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objKeyProfile = objKeyComp.Profile

        'Salvo il numeri di Componenti di Profile
        lCount = objKeyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

        'Resetto tutti i Componenti di Profile prima di inserirli. 
        For dblNComponent = lCount To 1 Step -1
            objKeyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(dblNComponent)
        Next dblNComponent

        ' A single circle of radius D/2 centred on the axis.
        objKeyComp = objKeyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objKeyComp.SetStartPoint(0, 0)
        objKeyComp.AddEllipse(0, 0, dDiameter / 2)

        objKeyProfile = objKeyShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objKeyProfile.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        ' Subtract mode makes this extrusion remove material from the part instead of adding it.
        objKeyProfile.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

        objKeyShape.Update()
        objKeyShape.ResetSizeBox()

        CreateHoleIShape = objKeyShape

    End Function

    Private Function CreateHollows(ByVal objParent As Object) As Object
        Dim bAlreadyExist As Boolean
        Dim lIndex As Integer
        Dim dblNComponent As Integer
        Dim lCount As Integer
        Dim dDiameter As Double, dblParamDepth As Double, FlangeDiameter As Double
        Dim objHollowShape, objHollowProfile, objHollowComp As Object
        Dim objParamList As Object

        ' Finds or creates the recess turn shape, whose profile is revolved and subtracted to cut
        ' two annular grooves.
        objHollowShape = Utils.GetIShapeByVarName(objParent, "Pulley Hollows")
        If objHollowShape Is Nothing Then
            'Creo la shape e sketch posizionandolo sul piano XY
            objParamList = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            ' A turn shape revolves its profile, so each rectangle drawn below becomes a ring.
            objHollowShape = objParamList.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
            objHollowShape.Name = "Hollows"

            objHollowProfile = objHollowShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            objHollowProfile.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Pulley Hollows"

            Utils.SetShapeAnchorPosition(objHollowShape, 0, 0, 0)

            bAlreadyExist = False
        Else
            bAlreadyExist = True
        End If

        ' The second value holds the hub diameter, which is the inner radius of each ring.
        dDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDi, m_iUnit)
        dblParamDepth = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)

        FlangeDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)

        'Inizializzo i valori dello Sketch 
        Call Utils.InitializeSizebox(objHollowShape, dDiameter, dDiameter, FlangeDiameter)

        'qui parametri
        Call Utils.SetShapePosition(objHollowShape, 0, 0, 0)

        ' The old profile paths are cleared before the two rectangles are drawn.
        objHollowComp = objHollowShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objHollowProfile = objHollowComp.Profile

        'Salvo il numeri di Componenti di Profile
        lCount = objHollowProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

        'Resetto tutti i Componenti di Profile prima di inserirli. 
        For dblNComponent = lCount To 1 Step -1
            objHollowProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(dblNComponent)
        Next dblNComponent

        'Setto la posizione del Profile
        If bAlreadyExist = False Then
            'qui parametri
            Call Utils.SetShapePosition(objHollowProfile, 0, 0, 0)
        End If

        ' The first rectangle spans radii Dm/2 to Di/2 and heights 0 to F/3; for example F=30
        ' gives 0 to 10.
        objHollowComp = objHollowProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objHollowComp.SetStartPoint(dblParamDepth / 2, 0)
        objHollowComp.AddLineTo(dDiameter / 2, 0)
        objHollowComp.AddLineTo(dDiameter / 2, FlangeDiameter / 3)
        objHollowComp.AddLineTo(dblParamDepth / 2, FlangeDiameter / 3)
        objHollowComp.AddLineTo(dblParamDepth / 2, 0)

        ' The second rectangle mirrors the first at the far face, heights 2F/3 to F (20 to 30 when
        ' F=30), leaving the middle third uncut.
        objHollowComp = objHollowProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objHollowComp.SetStartPoint(dblParamDepth / 2, FlangeDiameter)
        objHollowComp.AddLineTo(dDiameter / 2, FlangeDiameter)
        objHollowComp.AddLineTo(dDiameter / 2, FlangeDiameter / 3 * 2)
        objHollowComp.AddLineTo(dblParamDepth / 2, FlangeDiameter / 3 * 2)
        objHollowComp.AddLineTo(dblParamDepth / 2, FlangeDiameter)

        objHollowProfile = objHollowShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objHollowProfile.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        ' Subtract mode turns both rings into recesses in the body.
        objHollowProfile.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

        objHollowShape.Update()
        objHollowShape.ResetSizeBox()

        CreateHollows = objHollowShape

    End Function

    ''' <summary>
    ''' Builds two flange rings, one at each face of the pulley, from dimensions looked up for the
    ''' flange count.
    ''' </summary>
    Private Function CreateFlanges(ByVal objParent As Object) As Object

        Dim bAlreadyExist As Boolean
        Dim lIndex As Integer
        Dim dblNComponent As Integer
        Dim lCount As Integer
        Dim flangeDiameter1, flangeDiameter2, flangeHeight, flangeDepth, flangePosition As Double
        Dim pulleyPrimitiveDiameter As Double
        Dim objPulleyProfile, objPulleyComp As Object

        ' When DataUtils.getFlangesDimensions returns False, no shape is touched, any existing
        ' flanges stay as they are, and Nothing is returned.
        Dim objFlanges As Object = Nothing

        'Acquisisco le dimensioni delle Flanges
        If (DataUtils.getFlangesDimensions(m_iNumFlangia, flangeDiameter1, flangeDiameter2, flangeHeight, _
                                           flangeDepth) = True) Then
            ' INIZIO CREAZIONE FLANGE

            objFlanges = Utils.GetIShapeByVarName(objParent, "Pulley Flanges")
            ' Lookup by the "Pulley Flanges" tag; a new turn shape is created only when none is
            ' found.
            If objFlanges Is Nothing Then
                'Creo la shape e sketch posizionandolo sul piano XY
                Dim objParamList, objFlanges2 As Object

                objParamList = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
                objFlanges = objParamList.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
                objFlanges.Name = "Flanges"

                objFlanges2 = objFlanges.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
                objFlanges2.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Pulley Flanges"

                Utils.SetShapeAnchorPosition(objFlanges, 0, 0, 0)

                bAlreadyExist = False
            Else
                bAlreadyExist = True
            End If

            ' The looked-up flange dimensions are converted with m_iUnit like every other
            ' dimension.
            flangeDiameter1 = Utils.ConvertToSceneUnit(m_objShapePart.page, flangeDiameter1, m_iUnit)
            flangeDiameter2 = Utils.ConvertToSceneUnit(m_objShapePart.page, flangeDiameter2, m_iUnit)
            flangeHeight = Utils.ConvertToSceneUnit(m_objShapePart.page, flangeHeight, m_iUnit)
            flangeDepth = Utils.ConvertToSceneUnit(m_objShapePart.page, flangeDepth, m_iUnit)

            ' Despite the variable's name, this holds the converted flange diameter Df, used only
            ' for the sizebox; flangePosition holds the pulley width F.
            pulleyPrimitiveDiameter = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDf, m_iUnit)
            flangePosition = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblF, m_iUnit)

            'Inizializzo i valori dello Sketch 
            Call Utils.InitializeSizebox(objFlanges, pulleyPrimitiveDiameter, pulleyPrimitiveDiameter, flangePosition)

            'qui parametri
            Call Utils.SetShapePosition(objFlanges, 0, 0, 0)

            objPulleyComp = objFlanges.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
            objPulleyProfile = objPulleyComp.Profile

            'Salvo il numeri di Componenti di Profile
            lCount = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

            'Resetto tutti i Componenti di Profile prima di inserirli. 
            For dblNComponent = lCount To 1 Step -1
                objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(dblNComponent)
            Next dblNComponent

            'Setto la posizione del Profile
            If bAlreadyExist = False Then
                'qui parametri
                Call Utils.SetShapePosition(objPulleyProfile, 0, 0, 0)
            End If

            ' First ring: from radius d2/2 outward, and from height 0 to the flange depth.
            objPulleyComp = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
            objPulleyComp.SetStartPoint(flangeDiameter2 / 2, 0)
            ' The outer radius expression reduces to d1/2; for example d1=60, h=50, d2=40 gives 20
            ' + 5 + 5 = 30.
            objPulleyComp.AddLineTo(flangeDiameter2 / 2 + (flangeHeight - flangeDiameter2) / 2 + (flangeDiameter1 - flangeHeight) / 2, 0)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2 + (flangeHeight - flangeDiameter2) / 2 + (flangeDiameter1 - flangeHeight) / 2, flangeDepth)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2, flangeDepth)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2, 0)

            ' The second ring mirrors the first, from F minus the flange depth up to F.
            objPulleyComp = objPulleyProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
            objPulleyComp.SetStartPoint(flangeDiameter2 / 2, flangePosition)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2 + (flangeHeight - flangeDiameter2) / 2 + (flangeDiameter1 - flangeHeight) / 2, flangePosition)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2 + (flangeHeight - flangeDiameter2) / 2 + (flangeDiameter1 - flangeHeight) / 2, flangePosition - flangeDepth)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2, flangePosition - flangeDepth)
            objPulleyComp.AddLineTo(flangeDiameter2 / 2, flangePosition)

            objPulleyProfile = objFlanges.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
            objPulleyProfile.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

            objFlanges.Update()
            objFlanges.ResetSizeBox()
        End If

        CreateFlanges = objFlanges

    End Function

    ''' <summary>
    ''' Writes the marker and every parameter into the first variable component, creating it if
    ''' needed. The slot numbers must match GetData and the Get functions above. FastMode is stored
    ''' as CInt, so True becomes -1.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objFTCmponent As Object

        ' Only the first variable component is used, both when writing and when reading back.
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objFTCmponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            objFTCmponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        ' Text slot 1 holds the marker that IsPulleyShape compares against.
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PROGears.Pulley"
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 3).Value = m_strType

        ' Number slots 0 to 8 and 10 to 11 hold the numeric parameters; GetTeethNumbers,
        ' GetPrimitiveDiameter and GetIDType read slots 1, 10 and 0.
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = m_lIDType
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = m_intZ
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = m_dblD
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = m_dblDm
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = m_dblL
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = m_dblF
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = m_dblDf
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = m_dblDi
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value = m_iNumFlangia

        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = m_dblDp
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblDe

        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value = m_strPasso
        ' Belt width goes in number slot 16; the pitch is in text slot 15 just above.
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value = m_iLargCinghia

        'FastMode
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value = CInt(m_bFastMode)

        'Number par
        objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value = m_iAutoPartNumber

    End Sub

    ''' <summary>
    ''' Loads the fields from the slots written by SetData. Without a variable component every field
    ''' keeps its current value, including the authored flag.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        Dim objFTCmponent As Object

        ' Reads the same component index SetData writes: the first one.
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objFTCmponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            m_strDesCode = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
            m_strType = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 3).Value

            ' Defaulting an empty type to "HTD" means the next SetData stores "HTD" explicitly.
            If m_strType = "" Then
                m_strType = "HTD"
            End If

            m_lIDType = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
            m_intZ = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
            m_dblD = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            m_dblDm = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
            m_dblL = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
            m_dblF = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
            m_dblDf = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
            m_dblDi = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value
            m_iNumFlangia = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value

            m_dblDp = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
            m_dblDe = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value

            m_strPasso = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value
            m_iLargCinghia = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value

            ' The stored -1 or 0 converts back to True or False.
            m_bFastMode = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value

            'Get autopartnumber
            m_iAutoPartNumber = objFTCmponent.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value

            ' Reads the authored flag from the shape itself rather than from the variable slots.
            m_bAuthoredState = objShape.AuthoredState 'It indicates if the Shape has been modified by Addin (it's interval parameter)
        End If
    End Sub

#End Region

End Class
