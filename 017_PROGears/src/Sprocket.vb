' Builds and edits a parametric chain sprocket solid inside the CAD host's scene, and keeps every
' parameter on the shape itself so the part can be rebuilt later. Callers set the dimension
' properties and call Create or CreateInPart. CreateInPart clears the compound shape,
' CreateComponent builds the tooth rings, hubs, bore, slot and screw hole from the fields, and
' setBOMInformations writes the BOM fields, custom properties, material and density, then calls
' SetData. The constructor that takes a shape runs the reverse path, GetData and then
' GetBOMInformation, and DblClick reopens the editing dialog on an existing part. Each child shape
' is tagged with a name in its first variable component, and the builders look it up by that name
' to reuse or delete it. Lengths stay in the unit of m_iUnit and are converted to scene units only
' when geometry is drawn.
Imports System.Runtime.InteropServices
Imports ICAOCommon.UnitUtils
Imports DordaTra

<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PROGear.Sprocket")> _
<Guid("8B6EA7D1-7529-4176-B07C-1A974FC44F45")> _
Public Class Sprocket
    ''' <summary>
    ''' Holds the same value as the Guid attribute, in brace form; CreateInPart passes it to
    ''' Utils.SetGearBehavior.
    ''' </summary>
    Private Const CLASS_ID As String = "{8B6EA7D1-7529-4176-B07C-1A974FC44F45}"

    ''' <summary>
    ''' Tooth count. It sets the angular pitch 360 / m_intZ used by CreateSprocketIShape and
    ''' CreateMozzoCoroneIShape. With zero, the Double division gives infinity and the tooth loop
    ''' runs no times.
    ''' </summary>
    Private m_intZ As Integer
    ''' <summary>
    ''' Drives the outer radius where each tooth tip lands and the disk drawn in fast mode; kept in
    ''' m_iUnit like the other lengths.
    ''' </summary>
    Private m_dblDe As Double
    ''' <summary>
    ''' Radius m_dblDp / 2 is the circle on which each tooth gap is centred; it also sizes the
    ''' fast-mode recess and the hub ring between tooth rings.
    ''' </summary>
    Private m_dblDp As Double
    ''' <summary>
    ''' Diameter of the "Sprocket Side Hub" cylinder; half of it is also the radial position and
    ''' start depth of the screw hole.
    ''' </summary>
    Private m_dblDm As Double
    ''' <summary>
    ''' Bore diameter; when it is not positive CreateComponent removes "Sprocket Hole" instead of
    ''' building it.
    ''' </summary>
    Private m_dblD1 As Double
    ''' <summary>
    ''' Height of the side hub; it is also the bore depth when positive, the slot extrusion height,
    ''' and part of the screw hole's height position.
    ''' </summary>
    Private m_dblA As Double
    ''' <summary>
    ''' Extrusion thickness of one tooth ring, and the offset subtracted when the upper rings are
    ''' stacked.
    ''' </summary>
    Private m_dblB1 As Double
    ''' <summary>
    ''' When positive, the stacked ring offsets and the hub-ring height are taken from this value
    ''' instead of from m_dblA.
    ''' </summary>
    Private m_dblBt As Double
    ''' <summary>
    ''' Number of tooth rings; CreateComponent builds extra rings only for the values 2 and 3.
    ''' </summary>
    Private m_iNumCor As Integer
    ''' <summary>
    ''' Written to slot 15 and to a custom property; no geometry in this class reads it.
    ''' </summary>
    Private m_dblPasso As Double
    ''' <summary>
    ''' Written to slot 16 and to a custom property; no geometry in this class reads it.
    ''' </summary>
    Private m_dblLarg As Double
    ''' <summary>
    ''' Diameter of the circle cut at each tooth gap; half of it is the gap arc's radius.
    ''' </summary>
    Private m_dblDRullo As Double
    ''' <summary>
    ''' Stored and reloaded through number slot 8 only.
    ''' </summary>
    Private m_iType As Integer
    ''' <summary>
    ''' Slot extent along Y, centred on the X axis; a positive value is what makes CreateComponent
    ''' build the slot.
    ''' </summary>
    Private m_dblLCava As Double
    ''' <summary>
    ''' How far the slot reaches past the bore radius; the screw hole depth is also shortened by
    ''' this amount.
    ''' </summary>
    Private m_dblPCava As Double
    ''' <summary>
    ''' Screw hole diameter; zero or less means no screw hole is created.
    ''' </summary>
    Private m_dForoVite As Double
    ''' <summary>
    ''' Only positive values get in through the Density setter. Zero leaves the material library's
    ''' density in place in setBOMInformations.
    ''' </summary>
    Private m_dblDensity As Double
    ''' <summary>
    ''' Declared as Double, while GetIDType returns Long; SetData and GetData move it through number
    ''' slot 0.
    ''' </summary>
    Private m_lIDType As Double

    ''' <summary>
    ''' Exposed only through CompUniqueID and not written to the shape by this class.
    ''' </summary>
    Private m_lngCompID As Long
    Private m_strPartNumber As String         'Part Number
    Private m_strDescr As String              'Description (eye property in Part)
    Private m_strMaterial As String
    Private m_strDesCode As String
    Private m_strDataFile As String           'Data file (excel, IMT, GDB...)
    Private m_bAddToBOM As Boolean            'Flag to include part in BOM
    Private m_bUsePNPrefix As Boolean           'Flag to add a prefix to the part number when it is added to the Database
    Private m_strPNPrefix As String           'Prefix to add
    Private m_iAutoPartNumber As Integer        'Flag to set part number to database value (works with PartNumbers configuration)
    Private m_bSetPartNameUsingDescr As Boolean 'Flag to set name part using description
    ''' <summary>
    ''' Index is 0-based. setBOMInformations reserves entries 0 to 5 for the six geometry properties
    ''' and copies the remaining non-empty entries to the part's custom properties.
    ''' </summary>
    Private m_tDCustoms() As tCustomData      ' Custom Data

    ''' <summary>
    ''' When True, each tooth ring is drawn as a plain disk and a thin recess cut is added instead
    ''' of individual teeth.
    ''' </summary>
    Private m_bFastMode As Boolean
    ''' <summary>
    ''' Copied to the shape's AuthoredState after building, and read back from it by GetData.
    ''' </summary>
    Private m_bAuthoredState As Boolean

    ''' <summary>
    ''' The compound shape that every builder works inside; Create, CreateInPart,
    ''' setBOMInformations, DblClick and the loading constructor assign it.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Set by setBOMInformations or GetBOMInformation; IZElementPart returns Nothing before either
    ''' has run.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Unit in which all length fields are held; Utils.ConvertToSceneUnit uses it, so it must be
    ''' set before any geometry is built.
    ''' </summary>
    Private m_iUnit As ICUnit

    ''' <summary>
    ''' Leaves every field at its default; the caller fills the properties and then calls Create or
    ''' CreateInPart.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Loads an existing sprocket. m_objShapePart must be assigned first because GetBOMInformation
    ''' reads it rather than taking a parameter.
    ''' </summary>
    Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        Me.GetData(m_objShapePart)
        GetBOMInformation()
    End Sub

    Public Property UnitOfMeasure() As ICUnit
        Get
            Return m_iUnit
        End Get
        Set(ByVal value As ICUnit)
            m_iUnit = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return m_iType
        End Get
        Set(ByVal value As Integer)
            m_iType = value
        End Set
    End Property

    Public Property NumeroDenti() As Integer
        Get
            Return m_intZ
        End Get
        Set(ByVal value As Integer)
            m_intZ = value
        End Set
    End Property

    Public Property DiamPrimitivo() As Double
        Get
            Return m_dblDp
        End Get
        Set(ByVal value As Double)
            m_dblDp = value
        End Set

    End Property

    Public Property DiamEsterno() As Double
        Get
            Return (m_dblDe)
        End Get
        Set(ByVal value As Double)
            m_dblDe = value
        End Set
    End Property

    Public Property DiametroMozzo() As Double
        Get
            Return (m_dblDm)
        End Get
        Set(ByVal value As Double)
            m_dblDm = value
        End Set
    End Property

    Public Property DiametroForo() As Double
        Get
            Return (m_dblD1)
        End Get
        Set(ByVal value As Double)
            m_dblD1 = value
        End Set
    End Property

    Public Property LarghezzaTotale() As Double
        Get
            Return (m_dblA)
        End Get
        Set(ByVal value As Double)
            m_dblA = value
        End Set
    End Property

    Public Property LarghezzaDenteB1() As Double
        Get
            Return (m_dblB1)
        End Get
        Set(ByVal value As Double)
            m_dblB1 = value
        End Set
    End Property

    Public Property LarghezzaDentiTotale() As Double
        Get
            Return (m_dblBt)
        End Get
        Set(ByVal value As Double)
            m_dblBt = value
        End Set
    End Property

    Public Property NumeroCorone() As Integer
        Get
            Return (m_iNumCor)
        End Get
        Set(ByVal value As Integer)
            m_iNumCor = value
        End Set
    End Property

    Public Property PassoCatena() As Double
        Get
            Return (m_dblPasso)
        End Get
        Set(ByVal value As Double)
            m_dblPasso = value
        End Set
    End Property


    Public Property DiametroRulloCatena() As Double
        Get
            Return (m_dblDRullo)
        End Get
        Set(ByVal value As Double)
            m_dblDRullo = value
        End Set
    End Property

    Public Property LarghezzaCatena() As Double
        Get
            Return (m_dblLarg)
        End Get
        Set(ByVal value As Double)
            m_dblLarg = value
        End Set
    End Property

    Public Property LarghezzaCava() As Double
        Get
            Return (m_dblLCava)
        End Get
        Set(ByVal value As Double)
            m_dblLCava = value
        End Set
    End Property

    Public Property ProfonditaCava() As Double
        Get
            Return (m_dblPCava)
        End Get
        Set(ByVal value As Double)
            m_dblPCava = value
        End Set
    End Property

    Public Property ForoVite() As Double
        Get
            Return (m_dForoVite)
        End Get
        Set(ByVal value As Double)
            m_dForoVite = value
        End Set
    End Property

    Public Property FastMode() As Boolean
        Get
            Return (m_bFastMode)
        End Get
        Set(ByVal value As Boolean)
            m_bFastMode = value
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            Return (m_bAuthoredState)
        End Get
        Set(ByVal value As Boolean)
            m_bAuthoredState = value
        End Set
    End Property

    Public Property Density() As Double
        Get
            Return (m_dblDensity)
        End Get
        Set(ByVal value As Double)
            ' A zero or negative value is ignored silently, so the previous density stays.
            If value > 0 Then m_dblDensity = value
        End Set
    End Property


    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal value As Boolean)
            m_bSetPartNameUsingDescr = value
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    ''' <summary>
    ''' Typed as Object so COM callers get the element without the interop type.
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
        Set(ByVal value As String)
            m_strPNPrefix = value
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            m_iAutoPartNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the setter keeps the caller's array, and later writes by
    ''' setBOMInformations to entries 0 to 5 are visible to that caller.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            Return m_tDCustoms
        End Get
        Set(ByVal value() As tCustomData)
            m_tDCustoms = value
        End Set
    End Property


    ''' <summary>
    ''' Returns False when the shape has no variable component, and False when name slot 1 of the
    ''' first one differs from the marker that SetData writes. All access is late-bound on Object.
    ''' </summary>
    Public Function IsSprocketShape(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If pComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Sprocket" Then
                IsSprocketShape = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads number slot 1 in SetData's layout; returns 0 when the shape carries no variable
    ''' component.
    ''' </summary>
    Public Function GetTeethNumbers(ByVal objShape As Object) As Integer
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetTeethNumbers = pComp.Variable(EyeVariableComponentVariables.triNumber, 1).Value
        End If
    End Function

    ''' <summary>
    ''' Number slot 10 holds the value SetData took from DiamPrimitivo; 0 is returned when no
    ''' variable component exists.
    ''' </summary>
    Public Function GetPrimitiveDiameter(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetPrimitiveDiameter = pComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value
        End If
    End Function

    ''' <summary>
    ''' Number slot 15 holds the value SetData took from PassoCatena.
    ''' </summary>
    Public Function GetPassoCatena(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetPassoCatena = pComp.Variable(EyeVariableComponentVariables.triNumber, 15).Value
        End If
    End Function

    ''' <summary>
    ''' Number slot 16 holds the value SetData took from LarghezzaCatena.
    ''' </summary>
    Public Function GetLargCatena(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetLargCatena = pComp.Variable(EyeVariableComponentVariables.triNumber, 16).Value
        End If
    End Function
    ''' <summary>
    ''' Slot 0 holds m_lIDType, a Double; late binding converts it to Long on return.
    ''' </summary>
    Public Function GetIDType(ByVal objShape As Object) As Long
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetIDType = pComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value
        End If
    End Function

    ''' <summary>
    ''' Slot 30 holds CInt(m_bFastMode), so a stored -1 reads back as True and 0 as False.
    ''' </summary>
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim pComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetFastMode = pComp.Variable(EyeVariableComponentVariables.triNumber, 30).Value
        End If
    End Function


    ''' <summary>
    ''' Runs the license check and then opens dlgGears in edit mode on the clicked part. It does
    ''' nothing when the license is rejected or when another host dialog is open.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
        'Check for License
        Dim objLic As IPROMain.IPROLic
        objLic = New IPROMain.IPROLic

        Dim hwnd As Long
        Dim lExpiration As Long
        Dim lSerial As Long = 0

        ' check for license 
        Dim bLicOK As Boolean
        ' Stays False unless one of the two license paths below explicitly sets it.
        bLicOK = False

        ' check for license - select the current TL
        Dim app As Object = CallByName(objPart, "application", vbGet)

        ' The host application object is tried first as ZIronCADApp and then as ZInovateApp; each
        ' lookup's exception is swallowed so the second name gets its chance.
        Dim pGetApp As Object = Nothing
        Try
            pGetApp = CallByName(app, "ZIronCADApp", vbGet)
        Catch ex As Exception
        End Try
        Try
            If pGetApp Is Nothing Then
                pGetApp = CallByName(app, "ZInovateApp", vbGet)
            End If
        Catch ex As Exception
        End Try

        ' demande au CAD hôte son IDProcess pour déterminer avec précision la fenêtre courante le cas échéant
        Dim lCurrentProcessId As Integer = pGetApp.GetProcessID
        ' Uses the host process id found above, and leaves before any license prompt if any dialog
        ' of that process is still open.
        Dim objICOpenDlgs As New IPROGetICOpenDialogs.GetICOpenWindows
        If Not objICOpenDlgs.AreAllDialogsClosed(lCurrentProcessId) Then
            Exit Sub
        End If
        'Licenze dal 2016 in avanti
        If objLic.IsIronCADAddinVersion Then
            objLic.SilentMode = False
            ' Only results 1 and 4 count as licensed; every other return value leaves bLicOK
            ' False.
            Select Case objLic.VerifyIronCADAddInLicense(pGetApp)
                Case 1, 4
                    bLicOK = True
            End Select
        Else
            objLic.SilentMode = True
            ' Reads the license file from the application folder; lSerial is passed in with the
            ' value 0 and is used in the comparison below.
            lExpiration = objLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lSerial)
            If Not (lExpiration - lSerial = 15061985) Then
                bLicOK = False
            Else
                bLicOK = True
            End If
        End If
        If Not bLicOK Then
            Exit Sub
        End If
        ' Assigned only after the license has passed, so a rejected double-click leaves the
        ' previous shape reference untouched.
        m_objShapePart = objPart
        Dim dlg As dlgGears = New dlgGears()
        app = CallByName(objPart, "application", vbGet)
        ' The host window handle arrives through late binding as a Long and is wrapped below so it
        ' can be passed as the dialog's owner.
        hwnd = CallByName(app, "hwnd", vbGet)
        Dim win As Win32HWNDWrapper = New Win32HWNDWrapper(CType(hwnd, IntPtr))
        ' OnEdit and PartToEdit must be set before Show so the dialog opens on this part rather
        ' than creating a new one.
        dlg.OnEdit = True
        dlg.PartToEdit = objPart
        dlg.Show(win)
    End Sub

    ''' <summary>
    ''' Adds a new compound shape under the parent's shape history, builds the sprocket into it from
    ''' the current fields, and returns that shape to the caller.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        'Return a reference to a shape, so that it can be updated
        'using a preview mechanism
        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objSketchFolder As Object = objSceneUtils.GetShapeHistory(objParent)
        ' The new compound shape becomes m_objShapePart before CreateInPart runs, because the
        ' builders read the field rather than a parameter.
        m_objShapePart = objSketchFolder.Shapes(EyeShapeTypes.triCompoundShape).Add
        CreateInPart(m_objShapePart)
        objSceneUtils = Nothing
        Create = m_objShapePart
    End Function

    ''' <summary>
    ''' Rebuilds the sprocket from scratch inside objShape: it resets the shape's behavior, deletes
    ''' every child shape, runs CreateComponent, attaches the gear behavior with CLASS_ID, and
    ''' returns setBOMInformations' result. Although objShape is passed ByRef, it is never
    ''' reassigned here.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        'This function is used to create the sprocket in part (and adds new  properties
        'such as Part Number, etc.
        Dim Part As Object
        Dim objSceneUtils As Object
        Dim Shapes As Object
        Dim lNumShapes As Integer
        Dim objShapeToDelete As Object
        Dim lIndex As Integer
        Dim arrExceptionList() As String = Nothing

        Call Utils.ResetShapeBehavior(objShape)

        ' Set before the deletions, because CreateComponent and every builder it calls work
        ' through m_objShapePart.
        m_objShapePart = objShape

        objSceneUtils = New ICAOCommon.SceneUtils


        'Elimina tutti gli shape
        Part = objSceneUtils.GetShapeHistory(objShape)

        Shapes = Part.Shapes

        lNumShapes = Shapes.Count

        ' Deletes from the last index down to 1, so each removal only shifts items already visited
        ' and the remaining indexes stay valid.
        For lIndex = lNumShapes To 1 Step -1

            objShapeToDelete = Shapes.Item(lIndex)

            If objShapeToDelete IsNot Nothing Then
                objSceneUtils.DeleteShape(objShapeToDelete)
            End If
        Next

        objSceneUtils = Nothing


        ' All children are gone at this point, so every named lookup in the builders fails and
        ' each feature is created new.
        Call CreateComponent()

        ' The page is refreshed before the gear behavior is attached and before the BOM step
        ' converts the shape to an element.
        m_objShapePart.Page.Update()
        Call Utils.SetGearBehavior(m_objShapePart, CLASS_ID)

        ' setBOMInformations also calls SetData, so the parameters are stored on the shape as part
        ' of this step.
        CreateInPart = setBOMInformations(m_objShapePart)
    End Function

    ''' <summary>
    ''' Writes the part name, the BOM fields, the custom properties, the material and the density,
    ''' then stores the parameters with SetData. It returns True whenever the code reaches its end,
    ''' because failures in the material step are swallowed.
    ''' </summary>
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        'Implementation:
        'Set the following BOM information
        'Part Number
        'Description
        'Add to BOM checkbox
        'Data File?
        'Material

        Dim cCPMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim cActivePart As interop.ICApiIronCAD.IZPart
        Dim Part As Object
        Dim i As Integer
        Dim IZElements As Object
        Dim objPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim dDensity As Double
        Dim strName As String = ""
        Dim strValue As String = ""
        Dim strPartNumber As String

        m_objShapePart = objShape

        ' The name defaults to the part number, and is replaced by the description only when
        ' PartNameUsingDescr is set. An empty result skips renaming altogether.
        strPartNumber = m_strPartNumber


        If m_bSetPartNameUsingDescr = True Then
            strPartNumber = m_strDescr  ' Set Name using Description
        End If


        If strPartNumber <> "" Then
            'Set name
            m_objShapePart.name = strPartNumber

            ' rename part
            Part = m_objShapePart.Links

            ' Every linked item is renamed as well, so the shape and its links carry the same
            ' name.
            If Part IsNot Nothing Then
                For i = 1 To Part.Count
                    Part.Item(i).Name = strPartNumber
                Next i
            End If
        End If

        ' The element form is needed for the BOM, custom property and material interfaces; the
        ' same object is cast to each interface below.
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)

        cActivePart = m_cIZElement

        cActivePart.BOMDescription = m_strDescr
        ' The BOM part number always comes from m_strPartNumber, even when the shape's name was
        ' taken from the description.
        cActivePart.BOMPartNumber = m_strPartNumber
        cActivePart.IncludedInBOM = m_bAddToBOM

        If m_tDCustoms Is Nothing Then
            ' Gives 26 entries, indexes 0 to 25, which is enough for the six reserved geometry
            ' slots written below.
            ReDim m_tDCustoms(25)
        End If


        ' Every existing custom property is removed so the list is rebuilt entirely from the
        ' fields.
        cCPMgr = m_cIZElement.CustomPropMgr(True)

        ' The loop bound is read once at the start, and each pass removes index 1 as the remaining
        ' items shift down. For example, a count of 4 gives four removals and an empty list.
        For i = 1 To cCPMgr.Count
            cCPMgr.RemoveAt(1)
        Next

        ' The six geometry properties are always added first, with the values held in m_iUnit.
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_TEETH, m_intZ, True)
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_PDIAM, m_dblDp, True)
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_ODIAM, m_dblDe, True)
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_PCHAIN, m_dblPasso, True)
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_LCHAIN, m_dblLarg, True)
        cCPMgr.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        'Salva le stesse proprietà in Custom Data
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_TEETH
        ' Entries 0 to 5 are overwritten on every call, so any user data kept in those slots is
        ' replaced. CStr formats Doubles with the current culture's decimal separator.
        m_tDCustoms(0).strValue = CStr(m_intZ)
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_PDIAM
        m_tDCustoms(1).strValue = CStr(m_dblDp)
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_ODIAM
        m_tDCustoms(2).strValue = CStr(m_dblDe)
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_PCHAIN
        m_tDCustoms(3).strValue = CStr(m_dblPasso)
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_LCHAIN
        m_tDCustoms(4).strValue = CStr(m_dblLarg)
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(5).strValue = m_strMaterial


        ' The remaining entries are forwarded. Titles equal to one of the six geometry names are
        ' skipped because those were already added above, and entries with an empty title or value
        ' are dropped.
        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For i = 0 To (m_tDCustoms.Length - 1)
                    If (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_TEETH) And _
                        (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PDIAM) And _
                        (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_ODIAM) And _
                        (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_PCHAIN) And _
                        (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_LCHAIN) And _
                        (m_tDCustoms(i).strTitle <> My.Resources.CUSTOM_MATERIAL) Then
                        If (m_tDCustoms(i).strTitle <> "") And (m_tDCustoms(i).strValue <> "") Then cCPMgr.AddCustomProp(m_tDCustoms(i).strTitle, m_tDCustoms(i).strValue, True)
                    End If
                Next
            End If
        End If
        ' Stores the parameters on the shape's variable component before the material step, so a
        ' failure there cannot prevent them from being saved.
        Call SetData(m_objShapePart)

        ' set density from library

        Try

            objPartProperty = m_cIZElement

            ' Setting the material name first makes the element carry that material's library
            ' density, which is read just below as the fallback.
            objPartProperty.SetMaterialName(m_strMaterial, False)

            dDensity = objPartProperty.MassDensity



            ' An explicit density is scaled by 1000 before it is written. With m_dblDensity at 0,
            ' the library value read above is written back unchanged.
            If m_dblDensity > 0 Then
                objPartProperty.MassDensity = m_dblDensity * 1000
            Else
                objPartProperty.MassDensity = dDensity
            End If
        Catch ex As Exception

        End Try


        ' Applied after the custom properties and material have been written.
        m_objShapePart.AuthoredState = m_bAuthoredState

        setBOMInformations = True
    End Function

    ''' <summary>
    ''' Reverse of setBOMInformations: it refreshes m_cIZElement, the BOM fields, m_tDCustoms and
    ''' m_strMaterial from the part. It returns True only if the element conversion and the BOM
    ''' reads succeed, and any other failure leaves the result False.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        'Implementation:
        'Get the following BOM information
        'Part Number
        'Description
        'Add to BOM checkbox
        'Data File?
        'Material
        'Density
        Dim cCPMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim cActivePart As interop.ICApiIronCAD.IZPart
        Dim cElement As interop.ICApiIronCAD.IZElement
        Dim objPartProperty As interop.ICApiIronCAD.IZPartProperty
        Dim vCustomPropValue As Object
        Dim strCustomPropName As String = ""
        Dim lLoop As Integer

        Try
            cElement = Utils.XformShapeToIZElement(m_objShapePart)
            cActivePart = CType(cElement, interop.ICApiIronCAD.IZPart)
            m_cIZElement = cElement

            m_strDescr = cActivePart.BOMDescription
            m_strPartNumber = cActivePart.BOMPartNumber
            m_bAddToBOM = cActivePart.IncludedInBOM
            Try
                cCPMgr = cElement.CustomPropMgr(True)

                ' By default there are 26 entries. With more than 25 properties the array grows to
                ' Count + 6 entries; for example 30 properties give ReDim 35, which is 36 slots,
                ' of which indexes 0 to 29 are filled.
                ReDim m_tDCustoms(25)

                If cCPMgr.Count > 25 Then
                    ReDim m_tDCustoms(cCPMgr.Count + 5)
                End If

                ' An exception part way through is caught by the inner Try, so the entries already
                ' read are kept and the rest stay empty.
                For lLoop = 0 To (cCPMgr.Count - 1) Step 1
                    strCustomPropName = ""
                    vCustomPropValue = Nothing
                    ' GetAt is indexed from 0 here. A value of Nothing is read as an empty string,
                    ' so the loop goes on to the remaining properties.
                    cCPMgr.GetAt(lLoop, strCustomPropName, vCustomPropValue)
                    m_tDCustoms(lLoop).strTitle = strCustomPropName
                    ' Convert.ToString keeps the conversion from failing on Nothing values.
                    m_tDCustoms(lLoop).strValue = Convert.ToString(vCustomPropValue)
                Next
            Catch ex As Exception
            End Try
            ' get material name 
            Try
                objPartProperty = m_cIZElement
                ' The material name comes back through the ByRef argument straight into
                ' m_strMaterial; a failure leaves the previous name in place.
                objPartProperty.GetMaterialName(m_strMaterial, True)

            Catch ex As Exception

            End Try

            GetBOMInformation = True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds or updates each feature in m_objShapePart from the fields. Ring 1 is always built at
    ''' height 0. The other features are each built when their driving field is positive and deleted
    ''' by name otherwise; the screw hole is always deleted and then recreated.
    ''' </summary>
    Private Sub CreateComponent()
        'Create the gear using the global variables

        Dim objSceneUtils As ICAOCommon.SceneUtils
        Dim dblCorona As Double
        Dim dblProfilo As Double
        Dim dblMozzo As Double
        Dim objSketch As Object = Nothing
        Dim objSprocket As Object

        objSceneUtils = New ICAOCommon.SceneUtils

        ' These three heights are converted once and used only to compute the Z offsets of tooth
        ' rings 2 and 3.
        dblMozzo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)
        dblProfilo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        dblCorona = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)

        ' The first ring sits at Z = 0 and is never removed by this routine.
        objSprocket = CreateSprocketIShape(m_objShapePart, 0, 1)

        'Se il numero di corone > 1
        If m_dblBt > 0 Then

            ' With m_dblBt above zero, the rings are spread inside that width. For example, with
            ' B1 = 7 and Bt = 30, two rings sit at 0 and 23; three rings sit at 0, 11.5 and 23, so
            ' the top face is at 30 in both cases.
            If m_iNumCor = 2 Then
                objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket" & 3)
                If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
                objSprocket = CreateSprocketIShape(m_objShapePart, (dblMozzo - dblProfilo), 2)
            ElseIf m_iNumCor = 3 Then
                objSprocket = CreateSprocketIShape(m_objShapePart, (dblMozzo - dblProfilo), 2)
                objSprocket = CreateSprocketIShape(m_objShapePart, (dblMozzo / 2) - (dblProfilo / 2), 3)
            End If
        Else
            ' With no value in m_dblBt, only a second ring is possible, and it is placed against
            ' the top of the side hub. For example, A = 40 and B1 = 7 put ring 2 at Z = 33, and
            ' ring 3 is removed.
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket" & 3)
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
            If m_iNumCor = 2 Then
                objSprocket = CreateSprocketIShape(m_objShapePart, (dblCorona - dblProfilo), 2)
            Else
                ' With one ring, or with any count other than 2 when m_dblBt is zero, both extra
                ' rings are removed.
                objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket" & 2)
                If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
            End If
        End If


        ' The recess is deleted in both modes; in fast mode it is then rebuilt from the current
        ' pitch diameter and tooth thickness.
        If (m_bFastMode = True) Then
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "SprocketRecess")
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
            CreateBitmapRecess(m_objShapePart)
        Else
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "SprocketRecess")
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
        End If

        'Cerchio esterno
        If (m_iNumCor > 1) And (m_dblBt > 0) Then Call CreateMozzoCoroneIShape(m_objShapePart)
        'Disegna mozzo centrale solo se la larghezza totale > 0
        If m_dblA > 0 Then
            ' The side hub is built only when the total width is positive, and otherwise its named
            ' shape is removed.
            Call CreateMozzoIShape(m_objShapePart)
        Else
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket Side Hub")
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
        End If

        ' A bore diameter of zero or less removes any existing hole.
        If m_dblD1 > 0 Then
            Call CreateHoleIShape(m_objShapePart)
        Else
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket Hole")
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
        End If

        ' The slot depends only on its width; its depth and the bore diameter are read inside
        ' CreateCavaIShape.
        If m_dblLCava > 0 Then
            Call CreateCavaIShape(m_objShapePart)
        Else
            objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket Slot Hole")
            If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)
        End If

        ' The screw hole is not looked up and updated like the other features. The old one is
        ' removed, and a new one is made from the current values.
        objSketch = Utils.GetIShapeByVarName(m_objShapePart, "Sprocket Screw Hole")
        If objSketch IsNot Nothing Then objSceneUtils.DeleteShape(objSketch)

        Dim objFVite As Object = Nothing
        ' CreateForoVite already updates the parent; the hole itself is updated again after the
        ' parent update below.
        If m_dForoVite > 0 Then objFVite = CreateForoVite(m_objShapePart)

        ' The authored state is set before the final update, so the update runs with the state
        ' loaded from the fields.
        m_objShapePart.AuthoredState = m_bAuthoredState
        Call m_objShapePart.Update()

        If m_dForoVite > 0 Then
            If objFVite IsNot Nothing Then
                Call objFVite.Update()
                Call objFVite.Page.Update()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Creates or refreshes tooth ring number iID, tagged "Sprocket" &amp; iID, as an extrusion of
    ''' thickness B1 placed at height dH. Its single profile path is rebuilt every time: either the
    ''' full toothed outline or, in fast mode, a plain circle of the outer diameter.
    ''' </summary>
    Private Function CreateSprocketIShape(ByVal objParent As Object, ByVal dH As Double, ByVal iID As Integer) As Object

        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblAngolaz As Double
        Dim dblAngZ As Double
        Dim dblX As Double
        Dim dblY As Double
        Dim dblX2 As Double
        Dim dblY2 As Double
        Dim dblArcX As Double
        Dim dblArcY As Double
        Dim dblChord As Double
        Dim dblBAlf As Double
        Dim dblDelta As Double
        Dim dblDiamp As Double
        Dim dblBx As Double
        Dim dblDiamt As Double
        Dim dblStartX As Double
        Dim dblStartY As Double

        Dim objUCS As Object
        Dim objCurve As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim objComponent As Object

        'Diametro esterno
        dblDiamt = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamEsterno, m_iUnit)
        'Diametro primitivo
        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, DiamPrimitivo, m_iUnit)
        dblDelta = Utils.ConvertToSceneUnit(m_objShapePart.page, DiametroRulloCatena, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, LarghezzaDenteB1, m_iUnit)

        ' The lookup uses the tag stored in the variable component and not the visible name, which
        ' is "Sprocket" for every ring.
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "Sprocket" & iID)

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triExtrudeShape).Add

            cSketch.Name = "Sprocket"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket" & iID
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        ' The size box fixes the extrusion height at B1, and setting the position moves an
        ' existing ring to the new dH as well.
        Utils.InitializeSizebox(cSketch, dblDiamt, dblDiamt, dblBx)
        Utils.SetShapePosition(cSketch, 0, 0, dH)

        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        ' All old paths are removed, last to first, so the profile holds only the outline drawn
        ' below.
        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex

        ' The profile is placed at the origin only when the ring was just created; an existing
        ' profile keeps its placement.
        If Not bExisting Then Utils.SetShapePosition(objProfile, 0, 0, 0)

        objCurve = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        If Not m_bFastMode Then
            'Append arcs and lines to main sketch
            dblStartX = dblDiamt / 2
            dblStartY = 0
            ' The outline starts at the tip on the +X axis, at the outer radius.
            objCurve.SetStartPoint(dblStartX, dblStartY)

            '
            'create teeth. A triangle for each tooth
            '
            dblAngolaz = 360 / m_intZ * (Math.PI / 180)

            ' Each pass draws one tooth gap and the flank to the next tip. For example, with 20
            ' teeth the pitch is 18 degrees (0.314 rad), the gap centres sit at 9, 27, 45 degrees
            ' and so on on the pitch circle, and the tips sit at 18, 36 degrees and so on.
            For lIndex = 0 To NumeroDenti - 1
                dblAngZ = dblAngolaz * lIndex
                'Add in and out arcs for tooth
                dblX = (dblDiamp / 2) * Math.Cos(dblAngZ + dblAngolaz / 2)
                ' (dblX, dblY) is the centre of the roller seat on the pitch circle, halfway
                ' between two tips.
                dblY = (dblDiamp / 2) * Math.Sin(dblAngZ + dblAngolaz / 2)
                ' The gap starts on the roller circle at 120 degrees clockwise from the outward
                ' direction of the gap centre.
                dblX2 = dblX + (dblDelta / 2) * Math.Cos(dblAngZ + (dblAngolaz / 2) - (120 * (Math.PI / 180)))
                dblY2 = dblY + (dblDelta / 2) * Math.Sin(dblAngZ + (dblAngolaz / 2) - (120 * (Math.PI / 180)))

                ' A small fixed bulge of -0.05 gives a slightly curved flank from the previous tip
                ' down to the gap.
                objCurve.AddArcTo(dblX2, dblY2, -0.05)

                dblArcX = dblX2
                dblArcY = dblY2

                ' The matching point lies 120 degrees on the other side of the outward direction,
                ' so the two points are symmetric about the gap's radial line.
                dblX2 = dblX + (dblDelta / 2) * Math.Cos(dblAngZ + (dblAngolaz / 2) + (120 * (Math.PI / 180)))
                dblY2 = dblY + (dblDelta / 2) * Math.Sin(dblAngZ + (dblAngolaz / 2) + (120 * (Math.PI / 180)))
                dblChord = Utils.GetPointDistance(dblArcX, dblArcY, dblX2, dblY2)
                ' The arc's sagitta is taken for a circle of the roller's radius r. The two points
                ' are 240 degrees apart around the seat centre, so the chord is r times the square
                ' root of 3 and the sagitta is r / 2. The ratio passed below is therefore about
                ' 0.289 whatever the roller size.
                dblBAlf = dblDelta / 2 - Math.Sqrt((dblDelta / 2) * (dblDelta / 2) - dblChord / 2 * dblChord / 2)
                objCurve.AddArcTo(dblX2, dblY2, dblBAlf / dblChord)


                ' The next tip lands on the outer circle at the end of this tooth's pitch angle,
                ' which is where the next pass starts.
                dblX2 = (dblDiamt / 2) * Math.Cos(dblAngZ + dblAngolaz)
                dblY2 = (dblDiamt / 2) * Math.Sin(dblAngZ + dblAngolaz)
                objCurve.AddArcTo(dblX2, dblY2, -0.05)
            Next lIndex

            objCurve.AddArcTo(dblStartX, dblStartY, -0.05)
        Else
            ' Fast mode replaces the whole toothed outline with one circle of the outer radius.
            objCurve.SetStartPoint(0, 0)
            objCurve.AddEllipse(0, 0, dblDiamt / 2)
        End If

        'Convert shape back to extruded shape
        objComponent = cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are switched off so the user cannot resize the ring directly in the scene.
        objComponent.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        ' Update rebuilds the solid from the new profile, and ResetSizeBox then fits the box to
        ' the result.
        cSketch.Update()
        cSketch.ResetSizeBox()


        CreateSprocketIShape = cSketch
    End Function

    ''' <summary>
    ''' Creates or refreshes the "SprocketRecess" turn shape in subtract mode. Its profile is two
    ''' rectangles, each 0.01 mm tall and reaching from the axis to half the pitch diameter, one
    ''' resting on Z = 0 and one just below the B1 face. It is only built in fast mode.
    ''' </summary>
    Private Function CreateBitmapRecess(ByVal objParent As Object) As Object

        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblDiamp As Double
        Dim dblBx As Double

        Dim objUCS As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim objComponent As Object
        ' The lookup finds the recess by its tag, so repeated rebuilds refresh the same shape.
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "SprocketRecess")

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triTurnShape).Add

            cSketch.Name = "SprocketRecess"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "SprocketRecess"
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDp, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)
        ' The size box uses the pitch diameter and the ring thickness B1 in scene units.
        Utils.InitializeSizebox(cSketch, dblDiamp, dblDiamp, dblBx)
        Utils.SetShapePosition(cSketch, 0, 0, 0)


        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex

        If Not bExisting Then Utils.SetShapePosition(objProfile, 0, 0, 0)

        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        objCircle.SetStartPoint(0, 0)

        ' The 0.01 mm height is converted from millimetres directly, so it stays the same whatever
        ' m_iUnit is.
        objCircle.AddLineTo(dblDiamp / 2, 0)
        objCircle.AddLineTo(dblDiamp / 2, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICUnit.UNIT_MILLIMETERS))
        objCircle.AddLineTo(0, Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICUnit.UNIT_MILLIMETERS))
        objCircle.AddLineTo(0, 0)

        ' The second path mirrors the first against the top face, at height dblBx less 0.01 mm.
        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        objCircle.SetStartPoint(0, dblBx)

        objCircle.AddLineTo(dblDiamp / 2, dblBx)
        objCircle.AddLineTo(dblDiamp / 2, dblBx - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICUnit.UNIT_MILLIMETERS))
        objCircle.AddLineTo(0, dblBx - Utils.ConvertToSceneUnit(m_objShapePart.page, 0.01, ICUnit.UNIT_MILLIMETERS))
        objCircle.AddLineTo(0, dblBx)

        'Convert shape back to extruded shape
        objComponent = cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objComponent.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Subtract mode makes the two thin bands cut into the solid rather than add to it.
        objComponent.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
        cSketch.Update()
        cSketch.ResetSizeBox()

        CreateBitmapRecess = cSketch
    End Function

    ''' <summary>
    ''' Builds the "Sprocket Side HubC" cylinder between stacked rings, with height Bt. Its radius
    ''' is kept inside the tooth gaps: (pitch radius minus roller diameter) times the cosine of half
    ''' the pitch angle.
    ''' </summary>
    Private Function CreateMozzoCoroneIShape(ByVal objParent As Object) As Object

        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblDiamp As Double
        Dim dblDiamt As Double
        Dim dblDelta As Double
        Dim dblBx As Double
        Dim dblAngolaz As Double

        Dim objUCS As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim objComponent As Object
        ' This tag differs from "Sprocket Side Hub", so this cylinder and the side hub exist side
        ' by side.
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "Sprocket Side HubC")

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triExtrudeShape).Add

            cSketch.Name = "Side Hub"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket Side HubC"
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDp, m_iUnit)
        dblDelta = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDRullo, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)

        dblAngolaz = (360 / m_intZ) * (Math.PI / 180)

        ' dblDiamt holds a radius here. For example, with pitch diameter 100, roller 10 and 20
        ' teeth: (50 - 10) * cos(9 degrees) = 40 * 0.9877 = 39.51.
        dblDiamt = ((dblDiamp / 2) - dblDelta) * System.Math.Cos(dblAngolaz / 2)
        ' Because dblDiamt is a radius, the size box uses twice its value, and AddEllipse below
        ' takes it unhalved.
        Utils.InitializeSizebox(cSketch, dblDiamt * 2, dblDiamt * 2, dblBx)
        Utils.SetShapePosition(cSketch, 0, 0, 0)


        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex

        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        objCircle.SetStartPoint(0, 0)

        objCircle.AddEllipse(0, 0, dblDiamt)

        'Convert shape back to extruded shape
        objComponent = cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objComponent.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        cSketch.Update()
        cSketch.ResetSizeBox()

        CreateMozzoCoroneIShape = cSketch
    End Function


    ''' <summary>
    ''' Builds the "Sprocket Side Hub" cylinder of diameter Dm and height A, starting at Z = 0.
    ''' CreateComponent calls it only when A is positive.
    ''' </summary>
    Private Function CreateMozzoIShape(ByVal objParent As Object) As Object

        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblDiamp As Double
        Dim dblBx As Double

        Dim objUCS As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim objComponent As Object
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "Sprocket Side Hub")

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triExtrudeShape).Add

            cSketch.Name = "Side Hub"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket Side Hub"
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        ' Unlike the hub ring, this routine treats the value as a diameter, so the circle below
        ' uses half of it.
        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        Utils.InitializeSizebox(cSketch, dblDiamp, dblDiamp, dblBx)
        Utils.SetShapePosition(cSketch, 0, 0, 0)


        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex

        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        objCircle.SetStartPoint(0, 0)

        objCircle.AddEllipse(0, 0, dblDiamp / 2)

        'Convert shape back to extruded shape
        objComponent = cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objComponent.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        cSketch.Update()
        cSketch.ResetSizeBox()

        CreateMozzoIShape = cSketch
    End Function

    ''' <summary>
    ''' Builds the "Sprocket Hole" bore as a subtracting extrusion of diameter D1, deep enough to
    ''' pass through the tallest feature present.
    ''' </summary>
    Private Function CreateHoleIShape(ByVal objParent As Object) As Object
        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblCorona As Double
        Dim dblProfilo As Double
        Dim dblBx As Double
        Dim dblDiamp As Double
        Dim dblHoleDiamp As Double

        Dim objUCS As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "Sprocket Hole")

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triExtrudeShape).Add

            cSketch.Name = "Hole"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket Hole"
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        dblCorona = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblBt, m_iUnit)
        dblProfilo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)

        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD1, m_iUnit)

        ' The depth is A when there is a side hub, otherwise Bt when there are several rings,
        ' otherwise one ring thickness B1. For example, A = 0, 2 rings and Bt = 30 give a depth of
        ' 30.
        If dblCorona > 0 Then
            dblHoleDiamp = dblCorona
        ElseIf m_iNumCor > 1 Then
            dblHoleDiamp = dblBx
        Else
            dblHoleDiamp = dblProfilo
        End If
        Utils.InitializeSizebox(cSketch, dblDiamp, dblDiamp, dblHoleDiamp)
        Utils.SetShapePosition(cSketch, 0, 0, 0)


        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex

        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        objCircle.SetStartPoint(0, 0)

        ' The bore stays centred on the axis, since the profile path is started at the origin.
        objCircle.AddEllipse(0, 0, dblDiamp / 2)

        'Convert shape back to extruded shape
        With cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
            .Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
            ' Subtract mode turns the extrusion into a cut through the solid.
            .Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
        End With

        cSketch.Update()
        cSketch.ResetSizeBox()

        CreateHoleIShape = cSketch
    End Function

    ''' <summary>
    ''' Builds the "Sprocket Slot Hole" slot as a subtracting rectangle extruded to height A. It
    ''' runs along +X from just inside the bore out to the bore radius plus the slot depth, and is
    ''' centred on the X axis.
    ''' </summary>
    Private Function CreateCavaIShape(ByVal objParent As Object) As Object
        Dim bExisting As Boolean
        Dim lIndex As Integer
        Dim dblProfilo As Double
        Dim dblDiamp As Double
        Dim dblLcava As Double
        Dim dblPcava As Double

        Dim objUCS As Object
        Dim objCircle As Object
        Dim objProfile As Object
        Dim objExtrude As Object
        Dim objComponent As Object
        Dim cSketch As Object = Utils.GetIShapeByVarName(objParent, "Sprocket Slot Hole")

        If cSketch Is Nothing Then

            objUCS = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            cSketch = objUCS.Shapes(EyeShapeTypes.triExtrudeShape).Add

            cSketch.Name = "Hole"


            With cSketch.Components(EyeShapeComponentTypes.triVariable).Add
                .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket Slot Hole"
            End With

            Utils.SetShapeAnchorPosition(cSketch, 0, 0, 0)
            bExisting = False
        Else
            bExisting = True
        End If

        dblLcava = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblLCava, m_iUnit)
        dblPcava = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblPCava, m_iUnit)
        dblProfilo = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD1, m_iUnit)
        ' The size box is the slot width by its depth by the side hub height A.
        Utils.InitializeSizebox(cSketch, dblLcava, dblPcava, dblProfilo)
        Utils.SetShapePosition(cSketch, 0, 0, 0)


        objExtrude = cSketch.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objExtrude.Profile

        For lIndex = objProfile.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfile.Components(EyeShapeComponentTypes.triPath).Remove(lIndex)
        Next lIndex


        objCircle = objProfile.Components(EyeShapeComponentTypes.triPath).Add

        ' For example, with D1 = 20, depth 3 and width 6, the rectangle spans X from 8 to 13 and Y
        ' from -3 to 3, and the path starts at (13, 0).
        objCircle.SetStartPoint(dblDiamp / 2 + dblPcava, 0)

        objCircle.AddLineTo(dblDiamp / 2 + dblPcava, dblLcava / 2)
        ' The inner edge sits 2 mm inside the bore radius, so the cut overlaps the hole instead of
        ' meeting it edge to edge.
        objCircle.AddLineTo(dblDiamp / 2 - Utils.ConvertToSceneUnit(Me.m_objShapePart.page, 2, ICUnit.UNIT_MILLIMETERS), dblLcava / 2)
        objCircle.AddLineTo(dblDiamp / 2 - Utils.ConvertToSceneUnit(Me.m_objShapePart.page, 2, ICUnit.UNIT_MILLIMETERS), -dblLcava / 2)
        objCircle.AddLineTo(dblDiamp / 2 + dblPcava, -dblLcava / 2)
        objCircle.AddLineTo(dblDiamp / 2 + dblPcava, 0)

        'Convert shape back to extruded shape
        objComponent = cSketch.Components(EyeShapeComponentTypes.triSweep).Item(1)
        objComponent.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Subtract mode makes the slot a cut through the solid.
        objComponent.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
        cSketch.Update()
        cSketch.ResetSizeBox()

        CreateCavaIShape = cSketch
    End Function

    ''' <summary>
    ''' Adds a threaded blind hole through Holes.HoleSimple, tags it "Sprocket Screw Hole" so
    ''' CreateComponent can remove it on the next rebuild, and places it on the hub's outer surface.
    ''' </summary>
    Private Function CreateForoVite(ByVal objParent As Object) As Object
        Dim objHoleSubtract As New Holes.HoleSimple()

        Dim dblDiamp As Double
        Dim dblBx As Double
        Dim dblHoleDiamp As Double
        Dim dblForoVite As Double
        Dim dblzMozzoCentrale As Double
        Dim dblzMozzoLaterale As Double

        dblDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblDm, m_iUnit)
        dblHoleDiamp = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblD1, m_iUnit)
        dblzMozzoLaterale = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblPCava, m_iUnit)
        dblForoVite = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dForoVite, m_iUnit)
        dblzMozzoCentrale = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblA, m_iUnit)
        dblBx = Utils.ConvertToSceneUnit(m_objShapePart.page, m_dblB1, m_iUnit)

        ' The hole is blind and threaded over its full depth; the thread pitch is fixed at 0.5 and
        ' is not converted from m_iUnit, unlike the other lengths.
        objHoleSubtract.isThrough = False
        objHoleSubtract.isThread = True
        objHoleSubtract.Diameter = dblForoVite
        ' The depth runs from the hub surface to the slot floor. For example, Dm = 50, D1 = 20 and
        ' slot depth 3 give 25 - 10 - 3 = 12.
        objHoleSubtract.Depth = (dblDiamp / 2 - dblHoleDiamp / 2 - dblzMozzoLaterale)
        objHoleSubtract.ThreadDepth = objHoleSubtract.Depth
        objHoleSubtract.ThreadPitch = 0.5

        Dim objPart As Object
        objPart = objHoleSubtract.CreateInPart(objParent)

        ' The tag is written into the first variable component of the shape that HoleSimple
        ' returns.
        With objPart.Components(EyeShapeComponentTypes.triVariable).Item(1)
            .Variable(EyeVariableComponentVariables.triName, 100).Value = "Sprocket Screw Hole"
        End With
        ' X = Dm / 2 puts the hole on the hub's outer surface; Z is midway between A and B1.
        Utils.SetShapePosition(objPart, dblDiamp / 2, 0, (dblzMozzoCentrale + dblBx) / 2)
        ' The axis (0.577, 0.577, 0.577) is the unit diagonal, and a 120 degree turn about it maps
        ' the coordinate axes into one another cyclically, which reorients the hole's own axis.
        Utils.SetShapeRotation(objPart, 0.577, 0.577, 0.577, 120)

        ' The parent and the page are updated here so the hole is part of the solid before
        ' CreateComponent's final update.
        objParent.Update()
        objParent.Page.Update()
        CreateForoVite = objPart

    End Function

    ''' <summary>
    ''' Writes the parameter block to the shape's first variable component, creating that component
    ''' when the shape has none. GetData and the Get functions read the same slot numbers, so a
    ''' change to the layout has to be made in all of them together.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        'This routine is used to set data in 
        'Part Level custom data
        '"PROGears.Sprocket.PartNumber"
        Dim objCustomData As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objCustomData = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Name slot 1 holds the marker that IsSprocketShape tests; name slot 2 holds the
        ' configuration code.
        objCustomData.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objCustomData.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Sprocket"
        objCustomData.Variable(EyeVariableComponentVariables.triName, 2).Value = Me.m_strDesCode
        ' Number slots hold lengths exactly as the fields store them, in m_iUnit and unconverted,
        ' so the reader has to know the unit.
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 0).Value = m_lIDType
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 1).Value = NumeroDenti
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 2).Value = DiametroForo
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 3).Value = DiametroMozzo
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 4).Value = LarghezzaTotale
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 5).Value = LarghezzaDenteB1
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 6).Value = LarghezzaDentiTotale
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 7).Value = NumeroCorone
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 8).Value = m_iType
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 10).Value = DiamPrimitivo
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 11).Value = DiamEsterno
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 15).Value = PassoCatena
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 16).Value = LarghezzaCatena
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 17).Value = DiametroRulloCatena
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 18).Value = LarghezzaCava
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 19).Value = ProfonditaCava
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 20).Value = ForoVite
        ' CInt(True) is -1 in Visual Basic, so fast mode is stored as -1 or 0.
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 30).Value = CInt(m_bFastMode)
        ' Slot 34 holds the automatic part number flag next to the geometry data.
        objCustomData.Variable(EyeVariableComponentVariables.triNumber, 34).Value = m_iAutoPartNumber

    End Sub

    ''' <summary>
    ''' Loads every field that SetData writes back from the first variable component, plus
    ''' AuthoredState. With no variable component, it changes nothing. m_iUnit and the density are
    ''' not stored on the shape and must be set by the caller.
    ''' </summary>
    Public Sub GetData(ByVal objShape As Object)
        'This routine is used to get data in 
        Dim objCustomData As Object

        'Check for existing property
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            ' Name slots 0 and 1 are not read back; only the configuration code in slot 2 is.
            m_strDesCode = objCustomData.Variable(EyeVariableComponentVariables.triName, 2).Value


            ' Late binding converts each stored number to the field's type, so Integer fields such
            ' as the tooth and ring counts are rounded from the stored Double.
            m_lIDType = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 0).Value

            m_intZ = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 1).Value
            m_dblD1 = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 2).Value
            m_dblDm = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 3).Value
            m_dblA = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 4).Value
            m_dblB1 = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 5).Value
            m_dblBt = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 6).Value
            m_iNumCor = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 7).Value
            m_iType = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 8).Value

            m_dblDp = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 10).Value
            m_dblDe = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 11).Value

            m_dblPasso = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 15).Value
            m_dblLarg = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 16).Value
            m_dblDRullo = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 17).Value
            m_dblLCava = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 18).Value
            m_dblPCava = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 19).Value
            m_dForoVite = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 20).Value
            ' Any nonzero stored value, such as -1, converts to True.
            m_bFastMode = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 30).Value

            m_iAutoPartNumber = objCustomData.Variable(EyeVariableComponentVariables.triNumber, 34).Value

            ' Read from the shape itself and not from the variable component, so it follows
            ' whatever state the host last gave the part.
            m_bAuthoredState = objShape.AuthoredState

        End If
    End Sub

End Class
