' Builds a bevel gear as a compound shape in the host CAD scene, and stores its design values in
' the shape's first variable component so that a later instance can read them back. To build, a
' caller sets the properties and calls Create or CreateInPart. These empty the shape history and
' run CreateComponent, which makes a lofted toothed body, a subtracted recess, a hub extrusion and
' a subtracted bore, in that order. setBOMInformations then writes the name, the BOM fields, the
' custom properties, the variable slots (through SetData), the material and the density. Loading
' runs the other way: the constructor that takes a shape calls GetData and then GetBOMInformation.
' Every geometry step converts stored lengths with m_iUnit against the page of m_objShapePart, so
' both must be set before building. The slot numbers used by SetData, GetData and the Get* helpers
' must stay in step with one another.
Imports System.Runtime.InteropServices
Imports ICAOCommon.UnitUtils
Imports ICAOCommon

<Guid("3A81FB63-9A2B-4C40-BBAF-C142D4EB9DFE")>
<ProgId("PROGear.Bevel")>
<ClassInterface(ClassInterfaceType.None)>
Public Class Bevel

    ''' <summary>
    ''' Gear dimensions are held in the unit given by m_iUnit and are converted to scene units only
    ''' while geometry is built. Each has its own numeric slot in the variable component.
    ''' </summary>
    Private m_intZ As Integer
    Private m_dblM As Double
    Private m_dblD As Double
    Private m_dblDa As Double
    Private m_dblAp As Double
    Private m_dblI As Double
    Private m_dblB As Double
    Private m_dblS As Double
    Private m_dblV As Double
    Private m_dblV1 As Double
    Private m_dblForo As Double
    Private m_dblAltTot As Double
    Private m_dblDMozzo As Double
    Private m_dblHMozzo As Double
    ''' <summary>
    ''' Stored in numeric slot 8.
    ''' </summary>
    Private m_lIDRatio As Long
    ''' <summary>
    ''' Element id of the mating bevel. It is filled only by GetData from numeric slot 20 and
    ''' exposed through AssociatePartID.
    ''' </summary>
    Private m_lIDAssBevel As Double
    Private m_lIDRecord1 As Long
    Private m_lIDRecord2 As Long
    Private m_strTable As String
    ''' <summary>
    ''' When DINFormat is 2, this picks the sign of the twist given to the upper loft sections. It
    ''' is stored in slot 25 as CInt, so True is saved as -1.
    ''' </summary>
    Private m_bIsCorona As Boolean
    ''' <summary>
    ''' Multiplied by 1000 when written to the part's MassDensity. A value of zero keeps the density
    ''' the part already has.
    ''' </summary>
    Private m_dblDensity As Double
    ''' <summary>
    ''' Only the value 2 changes the geometry, by turning the middle and top loft sections.
    ''' </summary>
    Private m_iDINFormat As Integer
    Private m_lIDType As Double
    Private m_lngCompID As Long
    Private m_strPartNumber As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String

    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    ''' <summary>
    ''' Saved in numeric slot 34 and read back by GetData.
    ''' </summary>
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean
    ''' <summary>
    ''' Title/value pairs for the part's custom properties. After setBOMInformations or
    ''' GetBOMInformation it holds at least 26 entries, and entries whose title is empty are never
    ''' written.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    ''' <summary>
    ''' Saved in slot 30. When True, CreateComponent applies a surface finish to the tooth body, and
    ''' the flag is also passed to every CreateSpurProfile call.
    ''' </summary>
    Private m_bFastMode As Boolean
    ''' <summary>
    ''' Copied onto the shape at the end of CreateComponent and again at the end of
    ''' setBOMInformations.
    ''' </summary>
    Private m_bAuthoredState As Boolean
    ''' <summary>
    ''' The compound shape being built or edited. Its page is the reference for every unit
    ''' conversion, so it must be assigned before any geometry method runs.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' API element for m_objShapePart, obtained through Utils.XformShapeToIZElement. It stays
    ''' Nothing until setBOMInformations or GetBOMInformation has run.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement

    Private m_iUnit As ICUnit

    ''' <summary>
    ''' Same GUID as the class attribute, passed to Utils.SetGearBehavior to tag the built shape.
    ''' </summary>
    Private Const CLASS_ID As String = "{3A81FB63-9A2B-4C40-BBAF-C142D4EB9DFE}"

    ''' <summary>
    ''' Used for COM creation. All fields start at their defaults, so a caller must set the
    ''' dimensions and UnitOfMeasure before calling Create.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads an existing gear. The shape is stored first because GetBOMInformation reads
    ''' m_objShapePart rather than taking a parameter.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)

        m_objShapePart = objShapePart
        GetData(m_objShapePart)
        GetBOMInformation()

    End Sub
    ''' <summary>
    ''' The unit the stored dimensions are in. Every ConvertToSceneUnit call in the builders uses
    ''' it.
    ''' </summary>
    Public Property UnitOfMeasure() As ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal Value As ICUnit)
            m_iUnit = Value
        End Set
    End Property
    Public Property IsCorona() As Boolean
        Get
            Return m_bIsCorona
        End Get
        Set(ByVal Value As Boolean)
            m_bIsCorona = Value
        End Set
    End Property
    ''' <summary>
    ''' Reflects slot 20 only as it was read by GetData. A later SetAssociateBevel call changes the
    ''' slot but not this value.
    ''' </summary>
    Public ReadOnly Property AssociatePartID() As Long
        Get
            Return m_lIDAssBevel
        End Get
    End Property
    Public Property LarghezzaDentatura() As Double
        Get
            Return m_dblB
        End Get
        Set(ByVal Value As Double)
            m_dblB = Value
        End Set
    End Property
    Public Property AltezzaScavo() As Double
        Get
            Return m_dblS
        End Get
        Set(ByVal Value As Double)
            m_dblS = Value
        End Set
    End Property
    Public Property AltezzaIntersezione() As Double
        Get
            Return m_dblV
        End Get
        Set(ByVal Value As Double)
            m_dblV = Value
        End Set
    End Property
    Public Property AltezzaIntersezioneAssoc() As Double
        Get
            Return m_dblV1
        End Get
        Set(ByVal Value As Double)
            m_dblV1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero or negative values are ignored and the previous count is kept; for example, setting -3
    ''' on a new instance leaves 0.
    ''' </summary>
    Public Property NumeroDenti() As Integer
        Get
            Return m_intZ
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_intZ = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Non-positive values are ignored. The builders compare this against 1: above 1 the inner size
    ''' is cut by one module, below 1 the outer size is cut by a quarter module, and exactly 1
    ''' changes neither.
    ''' </summary>
    Public Property RapportoTrasmissione() As Double
        Get
            Return m_dblI
        End Get
        Set(ByVal Value As Double)
            If Value > 0.0# Then
                m_dblI = Value
            End If
        End Set
    End Property
    Public Property Modulo() As Double
        Get
            Return m_dblM
        End Get
        Set(ByVal Value As Double)
            m_dblM = Value
        End Set
    End Property

    Public Property DiamPrimitivo() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property
    Public Property DiamTesta() As Double
        Get
            Return m_dblDa
        End Get
        Set(ByVal Value As Double)
            m_dblDa = Value
        End Set
    End Property
    ''' <summary>
    ''' Only positive values are taken. The value is saved in numeric slot 3.
    ''' </summary>
    Public Property AngPressione() As Double
        Get
            Return m_dblAp
        End Get
        Set(ByVal Value As Double)
            If Value > 0.0# Then
                m_dblAp = Value
            End If
        End Set
    End Property
    Public Property DiamForo() As Double
        Get
            Return m_dblForo
        End Get
        Set(ByVal Value As Double)
            m_dblForo = Value
        End Set
    End Property
    Public Property AltezzaTotale() As Double
        Get
            Return m_dblAltTot
        End Get
        Set(ByVal Value As Double)
            m_dblAltTot = Value
        End Set
    End Property
    Public Property DiametroMozzo() As Double
        Get
            Return m_dblDMozzo
        End Get
        Set(ByVal Value As Double)
            m_dblDMozzo = Value
        End Set
    End Property
    Public Property AltezzaMozzo() As Double
        Get
            Return m_dblHMozzo
        End Get
        Set(ByVal Value As Double)
            m_dblHMozzo = Value
        End Set
    End Property
    Public Property RatioID() As Long
        Get
            Return m_lIDRatio
        End Get
        Set(ByVal Value As Long)
            m_lIDRatio = Value
        End Set
    End Property
    Public Property DINFormat() As Integer
        Get
            Return m_iDINFormat
        End Get
        Set(ByVal Value As Integer)
            m_iDINFormat = Value
        End Set
    End Property
    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(ByVal Value As Boolean)
            m_bFastMode = Value
        End Set
    End Property
    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal Value As Boolean)
            m_bAuthoredState = Value
        End Set
    End Property
    ''' <summary>
    ''' Only positive values are taken, so once a density is set it cannot be cleared through this
    ''' property.
    ''' </summary>
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal Value As Double)
            If Value > 0.0# Then
                m_dblDensity = Value
            End If
        End Set
    End Property
    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal Value As Boolean)
            m_bSetPartNameUsingDescr = Value
        End Set
    End Property
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property
    ''' <summary>
    ''' Nothing until setBOMInformations or GetBOMInformation has produced the element.
    ''' </summary>
    Public ReadOnly Property IZElementPart() As Object
        Get
            Return m_cIZElement
        End Get
    End Property
    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    Public Property IDTypeComponent() As Double
        Get
            Return m_lIDType
        End Get
        Set(ByVal Value As Double)
            m_lIDType = Value
        End Set
    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property
    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
        End Set
    End Property
    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(ByVal Value As String)
            m_strDesCode = Value
        End Set
    End Property
    Public Property PartNumber() As String
        Get
            Return m_strPartNumber
        End Get
        Set(ByVal Value As String)
            m_strPartNumber = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal Value As Boolean)
            m_bAddToBOM = Value
        End Set
    End Property
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal Value As Boolean)
            m_bUsePNPrefix = Value
        End Set
    End Property
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal Value As String)
            m_strPNPrefix = Value
        End Set
    End Property
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal value As Integer)
            m_iAutoPartNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Arrays are reference types, so a caller that changes elements of the returned array changes
    ''' what setBOMInformations will write.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal Value() As tCustomData)
            m_tDCustoms = Value
        End Set
    End Property
    ''' <summary>
    ''' Compares name slot 1 of the first variable component with the tag that SetData writes.
    ''' Without a variable component, or on any other text, the function keeps its default False.
    ''' </summary>
    Public Function IsBevelShape(ByVal objShape As Object) As Boolean

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If comp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PROGears.Bevel" Then
                IsBevelShape = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads numeric slot 1. Returns 0 when the shape has no variable component.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetTeethNumbers = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
        End If
    End Function

    ''' <summary>
    ''' Reads numeric slot 10, where SetData stores DiamPrimitivo. Returns 0 without a variable
    ''' component.
    ''' </summary>
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetPrimitiveDiameter = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
        End If
    End Function
    ''' <summary>
    ''' Reads numeric slot 2, where SetData stores Modulo.
    ''' </summary>
    Public Function GetModule(ByVal objShape As Object) As Double

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetModule = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
        End If
    End Function
    ''' <summary>
    ''' Reads numeric slot 0, where SetData stores the component type id.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetIDType = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
        End If

    End Function
    ''' <summary>
    ''' Slot 30 holds CInt of a Boolean (-1 or 0), and converting it back gives True for any nonzero
    ''' value.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetFastMode = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value
        End If

    End Function
    ''' <summary>
    ''' Reads numeric slot 20, the id written by SetAssociateBevel.
    ''' </summary>
    Public Function GetAssociateBevelID(ByVal objShape As Object) As Long

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            GetAssociateBevelID = comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value
        End If

    End Function
    ''' <summary>
    ''' Resolves the id in slot 20 to a shape. It gets the host app from ZIronCADApp, or from
    ''' ZInovateApp if that access throws, then looks up the element by id in the active document
    ''' and converts it to a shape on this shape's page. It returns Nothing when no app is found, no
    ''' element matches, or the lookup throws.
    ''' </summary>
    Public Function GetAssociateBevelShape(ByVal objShape As Object) As Object
        GetAssociateBevelShape = Nothing

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            ' The slot holds a Double, and GetElementById is given it as a Long.
            Dim lVal As Long = CLng(comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value)
            Dim oApp As Object = Nothing
            Try
                oApp = objShape.application.ZIronCADApp
            Catch ex As Exception
                ' The fallback runs only when reading ZIronCADApp raised an exception.
                If oApp Is Nothing Then
                    oApp = objShape.application.ZInovateApp
                End If
            End Try
            If oApp Is Nothing Then Return Nothing
            Try

                Dim objBaseApp As interop.ICApiIronCAD.IZBaseApp
                objBaseApp = oApp
                Dim objDoc As interop.ICApiIronCAD.IZSceneDoc
                objDoc = objBaseApp.ActiveDoc
                ' The scene document is cast to its utility interface because GetElementById is
                ' reached through that interface.
                Dim objSceneDoc As interop.ICApiIronCAD.IZSceneDocUtility = objDoc
                Dim objRemoteEl As interop.ICApiIronCAD.IZElement
                objRemoteEl = objSceneDoc.GetElementById(lVal)

                If Not objRemoteEl Is Nothing Then

                    'Copy XFormIZElement to MVShape
                    Dim objRemoteMV As Object = Utils.XformIZElementToTShape(objShape.page, objRemoteEl)
                    ' The caller receives the instanceshape of the converted object, not the
                    ' converted object itself.
                    GetAssociateBevelShape = objRemoteMV.instanceshape

                End If
            Catch ex As Exception
            End Try
        End If

    End Function
    ''' <summary>
    ''' Writes the mating id into numeric slot 20 only when a variable component already exists;
    ''' otherwise nothing is stored. SetData never writes slot 20, so a value set here survives
    ''' later rebuilds.
    ''' </summary>
    Public Sub SetAssociateBevel(ByVal objShape As Object, ByVal lID As Double)

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            Dim comp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            comp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value = lID

        End If

    End Sub
    ''' <summary>
    ''' Opens the edit dialog for a double-clicked part after three gates in order: a host app can
    ''' be found, no other host dialogs are open, and a license check passes.
    ''' </summary>
    Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim dlgNew As dlgGears
        Dim oAppWnd As Win32HWNDWrapper
        Dim lModule As Long = 0
        Dim lKey As Long = 0
        Dim bStatus As Boolean = False
        Dim objLicense As New IPROMain.IPROLic

        Dim oApp As Object = objPart.application

        Dim oIronCADApp As interop.ICApiIronCAD.IZBaseApp = Nothing
        Try
            oIronCADApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oIronCADApp Is Nothing Then oIronCADApp = oApp.ZInovateApp
        Catch ex As Exception
        End Try
        ' If neither app property yielded an object, oIronCADApp is still Nothing and this call
        ' raises. The value is the host process id, despite the variable name.
        Dim pMainHWND As Integer = oIronCADApp.GetProcessID()
        Dim objControlDialog As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Leaves without opening the editor while AreAllDialogsClosed reports dialogs still open
        ' for that process.
        If objControlDialog.AreAllDialogsClosed(pMainHWND) = False Then Return

        ' The add-in build checks the license through the host with prompts allowed. Other builds
        ' check a license file next to the app silently.
        If objLicense.IsIronCADAddinVersion() Then

            objLicense.SilentMode = False
            ' Only the Full result sets bStatus. Any other result leaves it False, and the method
            ' exits.
            Select Case objLicense.VerifyIronCADAddInLicense(oIronCADApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full, IPROMain.IPROLic.LicenseAddinType.Full
                    bStatus = True
            End Select

        Else

            objLicense.SilentMode = True
            ' verifyLicense returns a value and also fills lKey by reference. The check passes
            ' only when their difference equals the fixed constant on the next line.
            lModule = objLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lKey)
            If lModule - lKey <> 15061985 Then
                bStatus = False
            Else
                bStatus = True
            End If

        End If

        If Not bStatus Then Exit Sub

        ' Records the part on this instance before the dialog opens.
        m_objShapePart = objPart

        dlgNew = New dlgGears
        oApp = objPart.application
        ' The host window handle is wrapped so that the modeless dialog can be shown with the host
        ' window as its owner.
        Dim pHWND As Integer = CInt(oApp.hwnd)
        oAppWnd = New Win32HWNDWrapper(CType(pHWND, IntPtr))
        ' Puts the dialog in edit mode for this part before it is shown.
        dlgNew.OnEdit = True
        dlgNew.PartToEdit = objPart
        dlgNew.Show(oAppWnd)

    End Sub
    ''' <summary>
    ''' Resolves the parent's shape history, adds a new compound shape there, and builds the gear
    ''' into it. The Boolean from CreateInPart is discarded, and the new shape is returned.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object

        Dim objUtils As New SceneUtils
        objParent = objUtils.GetShapeHistory(objParent)
        m_objShapePart = objParent.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add

        CreateInPart(m_objShapePart)

        objUtils = Nothing

        Return m_objShapePart

    End Function
    ''' <summary>
    ''' Rebuilds the gear inside an existing shape. It resets the shape's behavior, deletes every
    ''' shape in its history, builds the geometry, refreshes the page, tags the shape with CLASS_ID,
    ''' and writes the BOM and variable data. objShape is passed ByRef but is not reassigned.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean

        Utils.ResetShapeBehavior(objShape)
        m_objShapePart = objShape

        Dim objUtils As Object = New SceneUtils
        Dim objHistory = objUtils.GetShapeHistory(objShape)
        Dim colShapes = objHistory.Shapes
        Dim lCount As Integer

        lCount = colShapes.Count
        Dim objShapeToDel As Object
        ' Walks backwards from Count to 1, so deleting an item does not shift the indices still to
        ' be visited.
        For i As Integer = lCount To 1 Step -1

            objShapeToDel = colShapes.Item(i)
            If Not objShapeToDel Is Nothing Then
                objUtils.DeleteShape(objShapeToDel)
            End If

        Next
        objUtils = Nothing

        ' Geometry is built only after the history has been emptied and m_objShapePart points at
        ' the target shape.
        CreateComponent()

        'Set shape behavior for sorting by gear
        m_objShapePart.Page.Update()
        Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ' The result is True whenever setBOMInformations finishes without an exception escaping.
        Return setBOMInformations(m_objShapePart)

    End Function
    ''' <summary>
    ''' Writes the name, BOM fields, custom properties, variable slots, material and density of the
    ''' built shape. It also stores objShape in m_objShapePart and replaces m_cIZElement.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean

        Dim cColl As interop.ICApiIronCAD.IZCustomPropMgr
        Dim strvalue As String = ""
        Dim strTitle As String = ""
        m_objShapePart = objShape
        Dim strPartNumber As String = m_strPartNumber

        ' With PartNameUsingDescr set, a part whose number is "A1" and description is "Pinion" is
        ' named "Pinion". BOMPartNumber below still receives "A1".
        If m_bSetPartNameUsingDescr Then strPartNumber = m_strDescr

        'Setto part number in elemento IZ
        If Not strPartNumber = "" Then
            m_objShapePart.name = strPartNumber
            ' Each link of the shape is given the same name as the shape.
            Dim myLink = m_objShapePart.Links
            If Not myLink Is Nothing Then
                For i As Integer = 1 To myLink.Count
                    myLink.Item(i).Name = strPartNumber
                Next i
            End If
        End If

        ' The API element is fetched again so that the BOM writes target the shape just named.
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        Dim objPart As interop.ICApiIronCAD.IZPart
        objPart = m_cIZElement
        objPart.BOMDescription = m_strDescr
        objPart.BOMPartNumber = m_strPartNumber
        objPart.IncludedInBOM = m_bAddToBOM

        ' When the caller supplied no custom data, 26 empty entries (indices 0 to 25) are
        ' allocated. Their titles are empty, so none of them is written.
        If m_tDCustoms Is Nothing Then

            ReDim m_tDCustoms(25)  'Alloco solo 25 custom data

        End If

        'Pulisco tutti i custom data inseriti
        Dim lCount As Integer
        ' The count is taken once and item 1 is removed that many times, which empties the
        ' collection before the array is written back.
        cColl = m_cIZElement.CustomPropMgr(True)
        lCount = cColl.Count
        For i As Integer = 1 To lCount
            cColl.RemoveAt(1)
        Next

        'Riscrivo i custom data dall'array
        For i As Integer = 0 To UBound(m_tDCustoms)
            strTitle = m_tDCustoms(i).strTitle
            strvalue = m_tDCustoms(i).strValue
            If Not String.IsNullOrEmpty(strTitle) Then
                cColl.AddCustomProp(strTitle, strvalue, True)
            End If
        Next

        'Dati di progetto
        SetData(m_objShapePart)
        Try
            Dim objPartProp As interop.ICApiIronCAD.IZPartProperty = m_cIZElement

            'Salvo la densità e setto
            Dim dblTemp As Double = objPartProp.MassDensity

            Try

                ' Val parses the leading number of the version string, for example "10.5" gives
                ' 10.5. Text that does not start with a number gives 0, and then the material name
                ' is not set. A failure here is ignored and the density is still handled.
                If Val(m_cIZElement.Application.ApiVersion) >= 10.0# Then
                    objPartProp.SetMaterialName(m_strMaterial, False)
                End If

            Catch ex As Exception

            End Try

            If m_dblDensity > 0.0# Then
                ' For example, a stored Density of 7.85 is written as 7850.
                objPartProp.MassDensity = m_dblDensity * 1000.0#
            Else
                objPartProp.MassDensity = dblTemp
            End If

        Catch ex As Exception

        End Try
        ' Any exception before this point, apart from those raised inside the two Try blocks,
        ' propagates to the caller.
        m_objShapePart.AuthoredState = m_bAuthoredState

        Return True

    End Function
    ''' <summary>
    ''' Reads the BOM fields, custom properties and material from the element into the fields. It
    ''' returns True on success; if the outer block throws, it falls through and returns the default
    ''' False.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean

        Try
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
            Dim objPart As interop.ICApiIronCAD.IZPart
            objPart = m_cIZElement
            m_strDescr = objPart.BOMDescription
            m_strPartNumber = objPart.BOMPartNumber
            m_bAddToBOM = objPart.IncludedInBOM

            'Leggo tutti i custom data
            Dim cColl As interop.ICApiIronCAD.IZCustomPropMgr
            Dim dData As tCustomData

            Try

                cColl = m_cIZElement.CustomPropMgr(True)

                'Se c'è più di 25 custom data
                ReDim m_tDCustoms(25)

                If cColl.Count > 25 Then

                    ReDim m_tDCustoms(cColl.Count + 5)  'Alloco dove ci sono

                End If

                ' An exception inside this loop leaves the entries read so far in place and moves
                ' on to the material.
                Dim strvalue As Object
                Dim strTitle As String
                ' Properties are read from index 0. A value that comes back as Nothing is read
                ' as an empty string, so the loop goes on to the remaining properties.
                For i = 0 To cColl.Count - 1
                    strTitle = ""
                    strvalue = Nothing
                    cColl.GetAt(i, strTitle, strvalue)
                    m_tDCustoms(i).strTitle = strTitle
                    m_tDCustoms(i).strValue = Convert.ToString(strvalue)
                Next i
            Catch ex As Exception

            End Try
            'M attribute
            Try
                Dim objPartProp As interop.ICApiIronCAD.IZPartProperty
                objPartProp = m_cIZElement
                ' GetMaterialName fills m_strMaterial by reference. On failure the previous value
                ' is kept.
                objPartProp.GetMaterialName(m_strMaterial, Nothing)
            Catch ex As Exception

            End Try
            Return True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds the four parts of the gear in a fixed order: the tooth loft, the subtracted recess,
    ''' the hub, and the subtracted bore. When FastMode is on, the loft returned by
    ''' CreateBevelIShape is given a surface finish sized with the tip diameter in scene units.
    ''' </summary>
    Private Sub CreateComponent()

        Dim dblTS As Double = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)
        Dim objParent As Object = CreateBevelIShape(m_objShapePart)
        CreateRecesses(m_objShapePart)
        CreateMozzoIShape(m_objShapePart)
        CreateHoleIShape(m_objShapePart)
        ' SetSurfaceFinishTeeth receives fixed values of 0.1, 0.1 and 0, with a supersample
        ' density of 5.
        If m_bFastMode Then
            Dim r_intFR As Double
            Dim r_intFD As Double
            Dim r_intFA As Double
            Const r_intSuperSampleDensity As Integer = 5

            'Scelgo tra alta e bassa risoluzione
            r_intFR = 0.1
            r_intFD = 0.1

            r_intFA = 0

            Call Utils.SetSurfaceFinishTeeth(objParent, r_intFR, r_intFD, r_intFA, dblTS, r_intSuperSampleDensity)
        End If

        ' The authored state is set and the shape updated after all four parts exist.
        m_objShapePart.AuthoredState = m_bAuthoredState
        m_objShapePart.Update()

    End Sub
    ''' <summary>
    ''' Makes or reuses a loft named "Bevel Gear" with three toothed sections: one at hub height,
    ''' one at the top, and one inserted at mid height. The section sizes follow from alfa1, the
    ''' angle from (-AltezzaIntersezioneAssoc, 0) to (0, AltezzaIntersezione), which is used in
    ''' degrees. Each section's inner and outer size is its base value minus or plus two modules,
    ''' then adjusted for RapportoTrasmissione.
    ''' </summary>
    Private Function CreateBevelIShape(ByVal objParent As Object) As Object
        Dim bExists As Boolean
        Dim lIndex As Integer
        Dim dblXP As Double
        Dim dblAltI As Double
        Dim dblAltIP As Double
        Dim dblAltTot As Double
        Dim dblAlfa1 As Double
        Dim dblAltSez1 As Double
        Dim dblAltSez2 As Double
        Dim dblAltSez3 As Double
        Dim dblDP As Double
        Dim dblDA As Double
        Dim dblM As Double
        Dim dblHHub As Double
        Dim dblXP1 As Double

        dblAltIP = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        dblAltI = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        dblDP = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblHHub = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaMozzo, m_iUnit)
        dblAltTot = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaTotale, m_iUnit)
        dblDA = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)

        'Cerco se esiste già la shape
        Dim objComp As Object
        Dim objComponents As Object
        Dim objCompsNew As Object
        Dim objBevel As Object
        Dim objCurves As Object
        Dim objLoft As Object
        Dim objProfile As Object
        Dim objHistComp As Object
        Dim objCompRes As Object

        ' The lookup uses the same text that is written to name slot 100 when the shape is
        ' created.
        objComp = Utils.GetIShapeByVarName(objParent, "Bevel Gear")
        If objComp Is Nothing Then

            'Creo la shape
            objComponents = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objComp = objComponents.Shapes(DordaTra.EyeShapeTypes.triLoftShape).Add
            objComp.Name = "Bevel Gear"
            objCompRes = objComp.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            objCompRes.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Bevel Gear"
            bExists = False
        Else

            bExists = True

        End If

        'Imposto sizebox e posizione
        Call Utils.InitializeSizebox(objComp, dblDA, dblDA, dblAltTot)
        Call Utils.SetShapePosition(objComp, 0, 0, 0)
        Call Utils.SetShapeAnchorPosition(objComp, 0, 0, 0)

        objComponents = objComp.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)
        ' Existing profile sections are removed back to front, so a reused loft is rebuilt from an
        ' empty section list.
        For lIndex = objComponents.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Count To 1 Step -1
            objComponents.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Remove(lIndex)
        Next
        objBevel = objComponents.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add
        objCompsNew = objBevel.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add
        dblAlfa1 = Utils.GetAngleBetweenTwoPoints(-(dblAltIP), 0, 0, dblAltI)
        ' The base is (DP/2)·tan(alfa1) plus 3 in the stored unit. Since tan(90-alfa1) =
        ' 1/tan(alfa1), AltSez1 works out to DP + 6/tan(alfa1). For example, DP=40 and alfa1=45
        ' give dblM=23 and AltSez1=46.
        dblM = (dblDP / 2.0#) * Math.Tan((dblAlfa1) * (Math.PI / 180.0#))
        dblM = dblM + Utils.ConvertToSceneUnit(m_objShapePart.page, 3, m_iUnit)
        dblAltSez1 = (dblM * Math.Tan((90.0# - dblAlfa1) * (Math.PI / 180.0#))) * 2.0#
        ' Continuing the example with module 2, dblXP=50 and dblXP1=42. A ratio of 1.5 then lowers
        ' dblXP1 to 40, while a ratio of 0.5 would lower dblXP to 49.5 instead.
        dblXP = dblAltSez1 + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        dblXP1 = dblAltSez1 - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        If RapportoTrasmissione > 1.0# Then
            dblXP1 -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1.0# Then
            dblXP -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4.0#, m_iUnit)
        End If

        ' The first section sits at hub height, which is where the loft body begins.
        Utils.SetShapePosition(objBevel, 0, 0, dblHHub)

        objCurves = objBevel.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

        GearUtils.CreateSpurProfile(objCurves, FastMode, NumeroDenti, dblXP1, dblXP)

        objBevel = objComponents.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add
        objCompsNew = objBevel.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add

        ' The top size is 2·AltI/tan(alfa1). For example, AltI=15 and alfa1=45 give 30, and with
        ' module 2 that makes dblXP=34 and dblXP1=26.
        dblAltSez2 = (dblAltI * Math.Tan((90.0# - dblAlfa1) * (Math.PI / 180.0#))) * 2.0#
        dblXP = dblAltSez2 + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        dblXP1 = dblAltSez2 - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        If RapportoTrasmissione > 1 Then
            dblXP1 -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1.0# Then
            dblXP -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4.0#, m_iUnit)
        End If

        Utils.SetShapePosition(objBevel, 0, 0, dblAltTot)

        ' In format 2 the top section is turned by 10 about the z axis, positive when IsCorona is
        ' set and negative otherwise. The mid section below is turned by half that amount.
        If m_iDINFormat = 2 Then ' Orient
            If m_bIsCorona Then
                Utils.SetShapeRotation(objBevel, 0, 0, 1, 10)
            Else
                Utils.SetShapeRotation(objBevel, 0, 0, 1, -10)
            End If
        End If
        objCurves = objBevel.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

        GearUtils.CreateSpurProfile(objCurves, FastMode, NumeroDenti, dblXP1, dblXP)

        objLoft = objComp.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)
        'Controllo 1-2 function alla fine
        objBevel = objLoft.InsertSection(2)

        ' The mid section size is the average of the bottom and top sizes; with the values above,
        ' (46+30)/2 = 38.
        dblAltSez3 = (dblAltSez1 + dblAltSez2) / 2.0#
        dblM = (dblAltSez3 / 2.0#) * Math.Tan((dblAlfa1) * (Math.PI / 180.0#))
        'Oggetto spur
        dblXP = dblAltSez3 + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        dblXP1 = dblAltSez3 - Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 2.0#, m_iUnit)
        If RapportoTrasmissione > 1 Then
            dblXP1 -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo, m_iUnit)
        ElseIf RapportoTrasmissione < 1.0# Then
            dblXP -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 4.0#, m_iUnit)
        End If

        Utils.SetShapePosition(objBevel, 0, 0, dblHHub + (dblAltTot - dblHHub) / 2.0#)

        If m_iDINFormat = 2 Then ' Orient
            If m_bIsCorona Then
                Utils.SetShapeRotation(objBevel, 0, 0, 1, 5)
            Else
                Utils.SetShapeRotation(objBevel, 0, 0, 1, -5)
            End If
        End If

        objCurves = objBevel.Components(DordaTra.EyeShapeComponentTypes.triPath).Add

        GearUtils.CreateSpurProfile(objCurves, FastMode, NumeroDenti, dblXP1, dblXP)

        ' Runs only when the loft was just created. It sets match points on path items 1 and 2 of
        ' the first two profile shapes, and adds a vertical line in the loft's profile from hub
        ' height up to the total height.
        If Not bExists Then

            For i As Integer = 1 To 2

                objBevel = objComponents.Shapes.Item(i)
                objCurves = objBevel.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)
                objCurves.SetMatchPoint(1, 1)
                objCurves = objBevel.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(2)
                objCurves.SetMatchPoint(2, 1)

            Next i
            If objComp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then
                objHistComp = objComp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
            Else
                objHistComp = objComp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Add
            End If

            objProfile = objHistComp.Profile

            Call Utils.SetShapePosition(objProfile, 0, 0, dblHHub)
            objCompsNew = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
            objCompsNew.SetStartPoint(0, 0)
            objCompsNew.AddLineTo(0, dblAltTot - dblHHub)

        End If

        ' The loft is regenerated before its size box is reset.
        objComp.Update() ' "regen"
        objComp.ResetSizeBox()

        Return objComp

    End Function
    ''' <summary>
    ''' Makes or reuses a subtracting extrusion that cuts a four-sided recess, plus an optional top
    ''' pocket when AltezzaScavo is positive. dblXScavo1 and dblYScavo1 project the face width LB
    ''' along alfa1. Lengths are in scene units, except the 0.1 margin, which is always given in
    ''' millimetres.
    ''' </summary>
    Private Function CreateRecesses(ByVal objParent As Object) As Object

        Dim bExists As Boolean
        Dim objComp As Object
        Dim dblAltIP As Double
        Dim dblAltI As Double
        Dim dblDP As Double
        Dim dblAltTot As Double
        Dim dblM As Double
        Dim dblAlfa1 As Double
        Dim dblXP As Double
        Dim dblDiamScavo As Double
        Dim dblLB As Double
        Dim dblDA As Double
        Dim dblDMType As Double
        Dim dblHHub As Double

        dblAltIP = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        dblAltI = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        dblDP = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblHHub = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaMozzo, m_iUnit)
        dblAltTot = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaTotale, m_iUnit)
        dblLB = Utils.ConvertToSceneUnit(m_objShapePart.page, LarghezzaDentatura, m_iUnit)
        dblDA = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamTesta, m_iUnit)
        dblDMType = Utils.ConvertToSceneUnit(m_objShapePart.page, DiametroMozzo, m_iUnit)
        dblDiamScavo = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaScavo, m_iUnit)

        dblAlfa1 = Utils.GetAngleBetweenTwoPoints(-(dblAltIP), 0, 0, dblAltI)
        ' This is the same value as the top loft section size, 2·AltI/tan(alfa1), here widened by
        ' eight modules. For example, 30 + 16 = 46 with module 2, or 45 when the ratio is below 1.
        dblM = (dblAltI * Math.Tan((90.0# - dblAlfa1) * (Math.PI / 180.0#))) * 2.0#
        dblXP = dblM + Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo * 8.0#, m_iUnit)

        Dim dblXScavo1 = dblLB * Math.Cos(dblAlfa1 * (Math.PI / 180.0#))
        Dim dblYScavo1 = dblLB * Math.Sin(dblAlfa1 * (Math.PI / 180.0#))

        If RapportoTrasmissione < 1 Then
            dblXP -= Utils.ConvertToSceneUnit(m_objShapePart.page, Modulo / 2.0#, m_iUnit)
        End If

        'Cerco se esiste già la shape
        Dim objComponents As Object
        Dim objRecess As Object
        Dim objProfile As Object
        Dim objCompRes As Object

        ' The lookup text matches name slot 100, while the visible shape name is set to
        ' "GearRecess".
        objRecess = Utils.GetIShapeByVarName(objParent, "Bevel GearRecess")
        If objRecess Is Nothing Then

            'Creo la shape
            objComponents = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objRecess = objComponents.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objRecess.Name = "GearRecess"
            objCompRes = objRecess.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            objCompRes.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Bevel GearRecess"
            Utils.SetShapeAnchorPosition(objRecess, 0, 0, 0)
            bExists = False

        Else

            bExists = True

        End If

        'Imposto sizebox e posizione
        Call Utils.InitializeSizebox(objRecess, dblDA, dblDA, dblAltTot - dblHHub)
        Call Utils.SetShapePosition(objRecess, 0, 0, 0)

        objComp = objRecess.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objComp.Profile

        If Not bExists Then

            Call Utils.SetShapePosition(objProfile, 0, 0, 0)

        End If

        ' Example: XP=46 and LB=10 at 45 degrees give dblXScavo1 = dblYScavo1 ≈ 7.07, so
        ' dblXScavoD ≈ 30.67 + 7.07 = 37.74.
        Dim dblXScavoD As Double = dblXP / 1.5 + dblXScavo1
        Dim dblYScavoD As Double = dblAltTot - dblYScavo1
        Dim dblXScavoDD As Double
        ' The lower inner corner is not allowed inside the hub radius. In the example 37.74 - 7.07
        ' = 30.67, so a hub diameter of 70 moves it out to 35.
        If dblXScavoD - dblYScavo1 < dblDMType / 2.0# Then
            dblXScavoDD = dblDMType / 2.0#
        Else
            dblXScavoDD = dblXScavoD - dblYScavo1
        End If
        Dim DBLDELTA As Double = dblXScavo1 * 1
        Dim i As Integer
        For i = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(i)
        Next 'i

        ' The closed path runs from the slanted top point down to the hub height, out by DBLDELTA,
        ' up to the full height, back to XP/1.5, and returns to the start.
        objComponents = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objComponents.SetStartPoint(dblXScavoD, dblYScavoD)
        objComponents.AddLineTo(dblXScavoDD, dblHHub)
        objComponents.AddLineTo(dblXScavoD + DBLDELTA, dblHHub) 'base
        objComponents.AddLineTo(dblXScavoD + DBLDELTA, dblAltTot)
        objComponents.AddLineTo(dblXP / 1.5, dblAltTot)
        objComponents.AddLineTo(dblXScavoD, dblYScavoD)
        ' The raw stored value is tested, but the pocket depth uses the converted value. The
        ' pocket edge is chamfered inward by that depth from 0.1 mm short of XP/2.
        If AltezzaScavo > 0 Then
            objComponents = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
            objComponents.SetStartPoint(0, dblAltTot)
            objComponents.AddLineTo(dblXP / 2.0# - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.1, ICUnit.UNIT_MILLIMETERS), dblAltTot)
            objComponents.AddLineTo(dblXP / 2.0# - dblDiamScavo, dblAltTot - dblDiamScavo)
            objComponents.AddLineTo(0, dblAltTot - dblDiamScavo)
            objComponents.AddLineTo(0, dblAltTot)
        End If

        Dim objVariables As Object
        objVariables = objRecess.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are turned off and the extrusion is set to subtract from the gear.
        objVariables.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        objVariables.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

        objRecess.Update() ' "regen"
        objRecess.ResetSizeBox()

        Return objRecess

    End Function
    ''' <summary>
    ''' Makes or reuses the hub extrusion "Bevel Side Hub": a circle of DiametroMozzo centred on the
    ''' axis. Its operation type is not set here, unlike the recess and the bore.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object
        Dim bExists As Boolean
        Dim objComp As Object
        Dim dblAltIP As Double
        Dim dblAltI As Double
        Dim dblDP As Double
        Dim dblAltTot As Double
        Dim dblM As Double
        Dim dblAlfa1 As Double
        Dim dblXP As Double
        Dim dblDMType As Double
        Dim dblHHub As Double

        dblAltIP = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezioneAssoc, m_iUnit)
        dblAltI = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaIntersezione, m_iUnit)
        dblDP = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblHHub = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaMozzo, m_iUnit)
        dblAltTot = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaTotale, m_iUnit)
        dblDMType = Utils.ConvertToSceneUnit(m_objShapePart.page, DiametroMozzo, m_iUnit)

        dblAlfa1 = Utils.GetAngleBetweenTwoPoints(-(dblAltIP), 0, 0, dblAltI)
        dblM = (dblDP / 2.0#) * Math.Tan((dblAlfa1) * (Math.PI / 180.0#))
        dblM += 3.0#
        dblXP = (dblAltTot + dblAltI) - dblM
        ' The size box height is the hub height plus one percent, for example 20 gives 20.2, so
        ' the hub reaches just above the hub height where the first loft section sits.
        dblXP = dblHHub + dblHHub * 0.01

        'Cerco se esiste già la shape
        Dim objComponents As Object
        Dim objComponent As Object
        Dim objProf As Object
        Dim objExtComp As Object

        Dim objCompRes As Object
        objComp = Utils.GetIShapeByVarName(objParent, "Bevel Side Hub")
        If objComp Is Nothing Then

            'Creo la shape
            objComponents = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objComp = objComponents.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objComp.Name = "Side Hub"
            objCompRes = objComp.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            objCompRes.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Bevel Side Hub"
            Utils.SetShapeAnchorPosition(objComp, 0, 0, 0)
            bExists = False

        Else

            bExists = True

        End If

        'Imposto sizebox e posizione
        Call Utils.InitializeSizebox(objComp, dblDMType, dblDMType, dblXP)
        Call Utils.SetShapePosition(objComp, 0, 0, 0)

        objExtComp = objComp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProf = objExtComp.Profile
        Dim i As Integer
        ' Old paths are removed back to front, so a reused profile ends up with only the new
        ' circle.
        For i = objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(i)
        Next 'i
        objComponent = objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objComponent.SetStartPoint(0, 0)
        objComponent.AddEllipse(0, 0, dblDMType / 2.0#)
        Dim objVariables As Object
        objVariables = objComp.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objVariables.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        objComp.Update() ' "regen"
        objComp.ResetSizeBox()
        Return objComp

    End Function
    ''' <summary>
    ''' Makes or reuses the bore "Bevel Hole": a circle of DiamForo centred on the axis, extruded
    ''' through the total height and set to subtract.
    ''' </summary>
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim bExists As Boolean
        Dim objComp As Object
        Dim dblAltTot As Double
        Dim dblDiamH As Double

        dblAltTot = Utils.ConvertToSceneUnit(m_objShapePart.page, AltezzaTotale, m_iUnit)
        dblDiamH = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamForo, m_iUnit)

        'Cerco se esiste già la shape
        Dim objComponent As Object
        Dim objComponents As Object
        Dim objProf As Object
        Dim objExtComp As Object

        Dim objCompRes As Object
        objComp = Utils.GetIShapeByVarName(objParent, "Bevel Hole")
        If objComp Is Nothing Then

            'Creo la shape
            objComponents = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objComp = objComponents.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
            objComp.Name = "Hole"
            objCompRes = objComp.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
            objCompRes.Variable(DordaTra.EyeVariableComponentVariables.triName, 100).Value = "Bevel Hole"
            Utils.SetShapeAnchorPosition(objComp, 0, 0, 0)
            bExists = False

        Else

            bExists = True

        End If

        'Imposto sizebox e posizione
        Call Utils.InitializeSizebox(objComp, dblDiamH, dblDiamH, dblAltTot)
        Call Utils.SetShapePosition(objComp, 0, 0, 0)

        objExtComp = objComp.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objProf = objExtComp.Profile
        Dim i As Integer
        For i = objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Remove(i)
        Next 'i
        objComponent = objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objComponent.SetStartPoint(0, 0)
        ' The circle's radius is half of DiamForo in scene units, centred on the gear axis.
        objComponent.AddEllipse(0, 0, dblDiamH / 2.0#)

        Dim objVariables As Object
        objVariables = objComp.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objVariables.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles
        objVariables.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract

        objComp.Update() ' "regen"
        objComp.ResetSizeBox()

        Return objComp

    End Function

    ''' <summary>
    ''' Writes the current fields into the first variable component, creating it if none exists.
    ''' Name slots 0 to 2 and numeric slots 0 to 14, 25, 30 and 34 are written, and GetData reads
    ''' the same slot numbers back. Booleans are stored via CInt, so True becomes -1. Slot 20 is
    ''' left untouched.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)

        Dim objVarComp As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVarComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            objVarComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        ' This text is what IsBevelShape checks to recognise the shape.
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PROGears.Bevel"
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = m_strDesCode
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = m_lIDType
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = NumeroDenti
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = Modulo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = AngPressione
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = AltezzaMozzo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = DiametroMozzo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = DiamForo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = AltezzaTotale
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value = RatioID
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = RapportoTrasmissione
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = DiamPrimitivo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = DiamTesta
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = AltezzaIntersezione
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 13).Value = AltezzaScavo
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 14).Value = LarghezzaDentatura
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value = CInt(m_bIsCorona)
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value = CInt(m_bFastMode)
        objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value = m_iAutoPartNumber

    End Sub

    ''' <summary>
    ''' Copies the slots written by SetData, plus slot 20, into the fields and reads the shape's
    ''' authored state. When the shape has no variable component, every field keeps its current
    ''' value. Numeric Boolean slots read as True for any nonzero value.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)

        Dim objVarComp As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then

            objVarComp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            m_strDesCode = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
            m_lIDType = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value
            m_intZ = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
            m_dblM = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            m_dblAp = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
            m_dblHMozzo = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
            m_dblDMozzo = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
            m_dblForo = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
            m_dblAltTot = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value
            m_lIDRatio = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value
            m_dblI = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value
            m_dblD = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
            m_dblDa = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
            m_dblV = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value
            m_dblS = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 13).Value
            m_dblB = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 14).Value
            m_bFastMode = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value
            ' Slot 20 is written only by SetAssociateBevel, so it reads as 0 for a gear that never
            ' had a mate assigned, unless the slot already held another value.
            m_lIDAssBevel = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value
            m_bIsCorona = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value
            m_iAutoPartNumber = objVarComp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value

            m_bAuthoredState = objShape.AuthoredState

        End If

    End Sub

End Class
