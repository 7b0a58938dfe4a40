Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Math
Imports DordaTra
Imports ICAOCommon

<Guid("3BF11AFD-9C4D-4CF2-AC2F-101481BCB203"), ClassInterface(ClassInterfaceType.None), ProgId("PROGear.Rack")> _
Public Class Rack
#Region " Private data \ properties "
    'Rack
    Private m_dblM As Double
    ''' <summary>
    ''' Cache for Passo; it is overwritten on every read of that property, so reading the field
    ''' directly may give a stale or zero value.
    ''' </summary>
    Private m_dblP As Double
    Private m_dblAp As Double
    ''' <summary>
    ''' Addendum, dedendum and tooth-depth caches, each recomputed by its property getter; only the
    ''' getters keep them current.
    ''' </summary>
    Private m_dblHa As Double
    Private m_dblHf As Double
    Private m_dblHd As Double
    Private m_dblH As Double
    Private m_dblB As Double
    ''' <summary>
    ''' Primitive (pitch line) height, stored in number slot 10 of the shape's variable component
    ''' and read back by GetPrimitiveHeight.
    ''' </summary>
    Private m_dblHo As Double
    Private m_dblL As Double
    ''' <summary>
    ''' Switches Addendum between the fixed value 0.8 and the module, which also shifts Dedendum and
    ''' AltDente.
    ''' </summary>
    Private m_bRibassato As Boolean  'True = Ribassato (addendum=0.8)

    'PROGear
    Private m_lIDType As Double
    ''' <summary>
    ''' Density as entered; setBOMInformations multiplies it by 1000 before writing MassDensity, and
    ''' zero means keep the part's existing density.
    ''' </summary>
    Private m_dblDensity As Double

    Private m_lngCompID As Long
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
    ''' BOM custom property pairs; setBOMInformations reserves indices 0 to 5 for the six fixed
    ''' properties and appends the rest from this array.
    ''' </summary>
    Private m_tDCustoms() As tCustomData
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean

    ''' <summary>
    ''' Late-bound scene shape that every build and BOM method works on; set by the shape
    ''' constructor, DblClick, Create, CreateInPart and setBOMInformations.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element view of the shape used for BOM and material calls; filled by GetBOMInformation or
    ''' lazily by setBOMInformations.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Source unit for ConvertToSceneUnit; it must be set before CreateComponent or
    ''' CreateRackIShape converts lengths.
    ''' </summary>
    Private m_iUnit As UnitUtils.ICUnit
    'NB. L' ID viene preso in automatico dalle API
    Const CLASS_ID As String = "{3BF11AFD-9C4D-4CF2-AC2F-101481BCB203}"

#End Region

    ' Encapsulates the PROGear custom objects properties.
#Region "Public properties"

    ''' <summary>
    ''' Leaves all fields at their defaults (zero, False, Nothing), so callers set geometry,
    ''' UnitOfMeasure and BOM data before calling Create.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Wraps an existing rack shape: geometry comes from its variable component and BOM data from
    ''' the element API, so an edit starts from the stored values.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart

        ' If the shape has no variable component, GetData changes nothing and the geometry fields
        ' keep their zero defaults.
        GetData(m_objShapePart)     'Live

        '-- Setta le proprieta' della barra di SB a quelle globali
        GetBOMInformation() 'Input InfoBox ICAD ultima versione!
    End Sub

    Public Property UnitOfMeasure() As UnitUtils.ICUnit
        Get
            Return m_iUnit
        End Get
        Set(value As UnitUtils.ICUnit)
            m_iUnit = value
        End Set
    End Property
    ' Modulo SBox
    Public Property Modulo() As Double
        Get
            Return m_dblM
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative input is ignored, so the previous module, or 0 on a new instance,
            ' is kept.
            If Value > 0 Then m_dblM = Value
        End Set
    End Property
    ' Passo
    Public ReadOnly Property Passo() As Double
        Get
            ' Pitch is π times the module, e.g. module 2 gives 6.283; CreateRackIShape uses this
            ' value as the tooth spacing.
            m_dblP = PI * m_dblM
            Return m_dblP
        End Get
    End Property
    ' Angolo di pressione
    Public Property AngPressione() As Double
        Get
            Return m_dblAp
        End Get
        Set(ByVal Value As Double)
            ' Non-positive angles are ignored, leaving the previous value.
            If Value > 0 Then m_dblAp = Value
        End Set
    End Property
    ' Addendum
    Public ReadOnly Property Addendum() As Double
        Get
            ' In the lowered case the addendum is the constant 0.8 whatever the module; otherwise
            ' it equals the module, e.g. 2 for module 2.
            If m_bRibassato = True Then
                m_dblHa = 0.8      'Se ribassato 0.8
            Else
                m_dblHa = m_dblM    'Se Standard = modulo
            End If
            Return m_dblHa
        End Get
    End Property
    ' Dedendum
    Public ReadOnly Property Dedendum() As Double
        Get
            ' Dedendum is addendum plus a quarter module: module 2, standard, gives 2 + 0.5 = 2.5.
            m_dblHf = Addendum() + m_dblM / 4   'Se standard addendum +0.25, se ribassata 0.8+0.25=1,05 
            Return m_dblHf
        End Get
    End Property
    ' Altezza dente
    Public ReadOnly Property AltDente() As Double
        Get
            ' Sums Addendum and Dedendum, which itself contains the addendum, so module 2 standard
            ' gives 2 + 2.5 = 4.5; CreateRackIShape subtracts this from Altezza to get the root
            ' line.
            m_dblHd = Addendum() + Dedendum()   'Addendum + Dedendum
            Return m_dblHd
        End Get
    End Property
    ' Ribassato
    Public Property Ribassato() As Boolean
        Get
            Return m_bRibassato
        End Get
        Set(ByVal value As Boolean)
            m_bRibassato = value
        End Set
    End Property
    ' Spessore
    Public Property Spessore() As Double
        Get
            Return m_dblB
        End Get
        Set(ByVal value As Double)
            ' No range check here, unlike Modulo and Lunghezza; the value goes straight into the
            ' sizebox depth and number slot 12.
            m_dblB = value
        End Set
    End Property
    ' Altezza
    Public Property Altezza() As Double
        Get
            Return m_dblH
        End Get
        Set(ByVal value As Double)
            ' Total rack height used as the tooth tip line in the profile; no range check.
            m_dblH = value
        End Set
    End Property
    ' Altezza Primitiva
    Public Property AltezzaPrimitiva() As Double
        Get
            Return m_dblHo
        End Get
        Set(ByVal value As Double)
            m_dblHo = value
        End Set
    End Property
    ' Lunghezza bandella
    Public Property Lunghezza() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal value As Double)
            ' Non-positive lengths are ignored; the length divided by pitch sets the tooth count
            ' in CreateRackIShape.
            If value > 0 Then m_dblL = value
        End Set
    End Property
    'Set/Get Fast Mode 
    Public Property FastMode() As Boolean
        Get
            Return m_bFastMode
        End Get
        Set(ByVal value As Boolean)
            ' When True, CreateRackIShape draws two plain rectangles instead of teeth and
            ' CreateComponent applies surface finish marks; persisted in number slot 30.
            m_bFastMode = value
        End Set
    End Property

    'Set/Get Authored State 
    Public Property AuthoredState() As Boolean
        Get
            Return m_bAuthoredState
        End Get
        Set(ByVal value As Boolean)
            ' Copied onto the shape at the end of CreateComponent and setBOMInformations; GetData
            ' reloads it from the shape rather than from a variable.
            m_bAuthoredState = value
        End Set
    End Property

    '/////////////
    'Densita' 
    Public Property Density() As Double
        Get
            Return m_dblDensity
        End Get
        Set(ByVal value As Double)
            ' Non-positive input is ignored, so the field stays at 0 unless set, which makes
            ' setBOMInformations restore the existing density.
            If value > 0 Then m_dblDensity = value
        End Set
    End Property
    '~~
    Public Property PartNameUsingDescr() As Boolean
        Get
            Return m_bSetPartNameUsingDescr
        End Get
        Set(ByVal value As Boolean)
            ' When True, setBOMInformations names the part and its links after the description
            ' instead of the part number.
            m_bSetPartNameUsingDescr = value
        End Set
    End Property

    ' The IronCAD part.
    Public ReadOnly Property ShapePart() As Object
        Get
            Return m_objShapePart
        End Get
    End Property

    ' The IronCAD part.
    Public ReadOnly Property IZElementPart() As Object
        Get
            ' Nothing until GetBOMInformation or setBOMInformations has resolved the element.
            Return m_cIZElement
        End Get
    End Property


#End Region

    'Old Properties
#Region "Public properties for Progear"

    Public Property CompUniqueID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    '/////////////////////////////////
    'Identifica il tipo di componente
    Public Property IDTypeComponent() As Double
        Get
            ' Written to number slot 0 by SetData and compared there by AreDataChanged.
            Return m_lIDType
        End Get
        Set(ByVal value As Double)
            m_lIDType = value
        End Set
    End Property
    '-
    ' Data File Path - needed only for swap file
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~


    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal value As String)
            m_strMaterial = value
        End Set
    End Property

    ''' <summary>
    ''' Persisted as text in name slot 2 of the variable component.
    ''' </summary>
    Public Property CodeConf() As String
        Get
            Return m_strDesCode
        End Get
        Set(ByVal value As String)
            m_strDesCode = value
        End Set
    End Property
    '-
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

    ' AddToBOM
    Public Property AddToBOM() As Boolean
        Get
            Return m_bAddToBOM
        End Get
        Set(ByVal value As Boolean)
            ' Pushed to the element's IncludedInBOM flag by setBOMInformations.
            m_bAddToBOM = value
        End Set
    End Property
    '-
    ' Add prefix to PartNumber
    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            Return m_bUsePNPrefix
        End Get
        Set(ByVal value As Boolean)
            m_bUsePNPrefix = value
        End Set
    End Property
    '-
    ' PartNumber prefix
    Public Property PrefixPartNumber() As String
        Get
            Return m_strPNPrefix
        End Get
        Set(ByVal value As String)
            m_strPNPrefix = value
        End Set
    End Property
    '-
    'Auto PartNumber
    Public Property PartNumberAuto() As Integer
        Get
            Return m_iAutoPartNumber
        End Get
        Set(ByVal Value As Integer)
            ' Persisted in number slot 34 by SetData and reloaded by GetData.
            m_iAutoPartNumber = Value
        End Set
    End Property
    '-
    ' Custom Data to be included in BOM
    Public Property CustomData() As tCustomData()
        Get
            ' Returns the array itself, so a caller's edits change the same entries
            ' setBOMInformations writes out.
            Return m_tDCustoms
        End Get
        Set(ByVal value As tCustomData())
            m_tDCustoms = value
        End Set
    End Property

#End Region

    'Check bandella

    'Routine che verifica se la shape è una bandella sulla base delle variabili 
    Public Function IsRackShape(ByVal objShape As Object) As Boolean
        ' A shape counts as a rack only when its first variable component holds, in name slot 1,
        ' the same text SetData writes; with no variable component the result stays False.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Rack" Then 'PR 6854
                IsRackShape = True
            End If
        End If
    End Function

    'Legge l'altezza primitiva dalle variabili della shape
    Public Function GetPrimitiveHeight(ByVal objShape As Object) As Double
        ' Reads number slot 10, filled from AltezzaPrimitiva by SetData; returns 0 when the shape
        ' has no variable component.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetPrimitiveHeight = objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value
        End If
    End Function

    'Legge il modulo dalle variabili della shape
    Public Function GetModule(ByVal objShape As Object) As Double
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Reads the module from number slot 2; returns 0 when no variable component exists.
            GetModule = objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value
        End If
    End Function

    'FastMode
    Public Function GetFastMode(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Slot 30 holds CInt of a Boolean (True is -1), and any nonzero value converts back to
            ' True.
            GetFastMode = objComp.Variable(EyeVariableComponentVariables.triNumber, 30).Value
        End If
    End Function

    'Legge il tipo di componente dalle variabili della shape
    Public Function GetIDType(ByVal objShape As Object) As Long
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Slot 0 is stored as Double and converted to Long on return.
            GetIDType = objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value
        End If
    End Function
    'DblClick
    Public Sub DblClick(objPart As Object, x As Long, Y As Long)
        ' Opens the edit dialog for a double-clicked rack: it finds the host application, stops
        ' while any of its dialogs are open or the license check fails, then reloads BOM data and
        ' shows dlgGears owned by the host window.
        Dim LIC As New IPROMain.IPROLic
        Dim iID As Long = 0
        Dim lTime As Long = 0
        Dim bResult As Boolean = False
        Dim w As Object = objPart.application
        Dim zapp As interop.ICApiIronCAD.IZBaseApp
        zapp = Nothing
        ' Each application property is tried in its own Try so that a missing one is swallowed and
        ' the other can still be used.
        Try
            zapp = w.ZIronCADApp
        Catch ex As Exception
            'do nothing
        End Try
        Try
            If zapp Is Nothing Then
                zapp = w.ZInovateApp
            End If
        Catch ex As Exception
            'do nothing
        End Try
        ' The process ID lets the dialog check below look only at windows of this host process.
        Dim processID As Integer = zapp.GetProcessID()

        Dim getICoBJ As New IPROGetICOpenDialogs.GetICOpenWindows

        ' Returns quietly when any dialog of the host is still open, before the license is
        ' checked.
        If (getICoBJ.AreAllDialogsClosed(processID) = False) Then
            'Esce senza licenza....
            Exit Sub
        End If

        'Verifica se è una versione Addin o stand-alone 
        If LIC.IsIronCADAddinVersion() = True Then
            ' In the add-in case, the license check may show its own messages.
            LIC.SilentMode = False
            ' Trial and Full licenses both enable editing; any other result leaves bResult False.
            Select Case LIC.VerifyIronCADAddInLicense(zapp)
                Case IPROMain.IPROLic.LicenseAddinType.Trial, _
                    IPROMain.IPROLic.LicenseAddinType.Full
                    bResult = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bResult = True
            End Select
        Else    'Versione Stand-Alone
            'Se versione Stand-Alone
            LIC.SilentMode = True
            ' In the stand-alone case, the license file in the application folder is checked
            ' silently, and only a fixed difference between the returned ID and lTime counts as
            ' valid.
            iID = LIC.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lTime)
            If iID - lTime <> 15061985 Then
                bResult = False
            Else
                bResult = True
            End If
        End If

        ' Without a valid license nothing is changed, not even the stored part.
        If Not bResult Then Exit Sub

        ' Must be set before GetBOMInformation, which reads the element from this field.
        m_objShapePart = objPart

        '-- Setta le proprieta' della barra di SB a quelle globali
        GetBOMInformation() 'Input InfoBox ICAD ultima versione!

        ' The dialog gets the part and edit mode before it is shown, so it opens on the existing
        ' rack instead of a new one.
        Dim f As New dlgGears()
        Dim hwnd As Integer = objPart.application.hwnd
        ' Wrapping the host window handle makes it the owner of the modeless dialog.
        Dim g As New Win32HWNDWrapper(hwnd)
        f.OnEdit = True
        f.PartToEdit = objPart
        f.Show(g)
    End Sub

    ''' <summary>
    ''' Creates a new rack under objParent's history group as a compound shape and returns it;
    ''' geometry and BOM values must already be set on this instance.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        '-/ Create part per IZSceneShape
        Dim m_oUtil As New ICAOCommon.SceneUtils
        Dim part As Object = m_oUtil.GetShapeHistory(objParent)
        ' The new shape becomes m_objShapePart before CreateInPart, which rebuilds everything
        ' inside it.
        m_objShapePart = part.Shapes(EyeShapeTypes.triCompoundShape).Add

        CreateInPart(m_objShapePart)

        'Goodbye!
        m_oUtil = Nothing
        Return m_objShapePart
    End Function

    '- Rack Part - - - - - - - - - - - - - - - - - - - - - 
    Public Function CreateInPart(ByRef objShape As Object) As Boolean

        ' CreateInPart rebuilds a rack inside an existing shape: it resets behaviors, deletes all
        ' history children, draws the geometry, updates the page, attaches the behavior and writes
        ' BOM data.
        Dim objToDelete As Object, objParentForErase As Object, objCollChildren As Object, lCount As Integer
        Dim strVarSubstring() As String = Nothing

        'Rimuove tutti i comandi presenti (compatibilita')
        ResetShapeBehavior(objShape)

        'Reset Part ed aggiunzione Gruppo con SceneHistory!
        m_objShapePart = objShape

        'Cancella eventuali elementi con lo stesso nome
        Dim m_oUtil As Object = New ICAOCommon.SceneUtils
        ' The history group of the shape holds the children that are removed here.
        objParentForErase = m_oUtil.GetShapeHistory(objShape)   'Mantiene la gestione degli storici, ma ritorna item
        objCollChildren = objParentForErase.Shapes
        ' Deleting from the last index down keeps the indices not yet visited valid, e.g. with 3
        ' children it deletes 3, then 2, then 1.
        For lCount = objCollChildren.Count To 1 Step -1
            objToDelete = objCollChildren.Item(lCount)
            If objToDelete IsNot Nothing Then
                m_oUtil.DeleteShape(objToDelete)
            End If
        Next
        m_oUtil = Nothing

        '-- Aggiunge Shape e Componenti
        CreateComponent()

        'Update Part
        m_objShapePart.Page.Update(True)

        ' SetBehavior
        'PR 6997
        SetGearBehavior(m_objShapePart, CLASS_ID)

        ' The result is that of setBOMInformations, which returns True whenever it completes
        ' without an unhandled exception.
        Return setBOMInformations(m_objShapePart)
    End Function
#Region " Create and update Progear part "

    '/////////////////////////////////////////////////////////////////
    ' Create Rack Gear
    Public Sub CreateComponent()

        'Crea Shape e Component
        Dim objShapeGearTooth As Object = CreateRackIShape(Me.m_objShapePart) 'Componente 1
        ' CreateComponent draws the rack shape; in fast mode it also adds three surface finish
        ' marks at positions converted first to scene units and then through PageUnitsToCent.
        Dim dblHeight As Double, dblDepthY As Double, dblSpine As Double

        '-- Le grandezze passate dal COM sono relative all'ingranaggio, convertito senza scalare!
        '-- All'interno sono scalate l priorita'!
        'Unita' di misura

        If m_bFastMode Then
            ' Each value goes from UnitOfMeasure to the page's scene unit before any geometry is
            ' placed.
            Dim dblThickness As Double = ConvertToSceneUnit(Me.m_objShapePart.page, m_dblB, m_iUnit)
            Dim dblHeightRack As Double = ConvertToSceneUnit(Me.m_objShapePart.page, m_dblH, m_iUnit)
            Dim dblLength As Double = ConvertToSceneUnit(Me.m_objShapePart.page, m_dblL, m_iUnit)
            Dim dblAltezzaPrimitiva As Double = ConvertToSceneUnit(Me.m_objShapePart.page, m_dblHo, m_iUnit)

            ' First mark, code 3: half the length, the thickness, and half the rack height.
            dblHeight = PageUnitsToCent(Me.m_objShapePart.Page, dblLength / 2)
            dblSpine = PageUnitsToCent(Me.m_objShapePart.Page, dblThickness)
            dblDepthY = PageUnitsToCent(Me.m_objShapePart.Page, dblHeightRack / 2) 'A causa dello scalamento, montato con calcolo allineato!
            SetSurfaceFinishTeeth(objShapeGearTooth, dblHeight, dblSpine, dblDepthY, dblHeightRack, 3)
            dblHeight = PageUnitsToCent(Me.m_objShapePart.Page, dblLength / 2)
            dblSpine = PageUnitsToCent(Me.m_objShapePart.Page, dblAltezzaPrimitiva)
            dblDepthY = PageUnitsToCent(Me.m_objShapePart.Page, dblHeightRack)
            ' Second mark, code 4: at the primitive height, with depth at full rack height.
            SetSurfaceFinishTeeth(objShapeGearTooth, dblHeight, dblSpine, dblDepthY, dblHeightRack, 4)
            dblHeight = PageUnitsToCent(Me.m_objShapePart.Page, dblLength / 2)
            dblSpine = PageUnitsToCent(Me.m_objShapePart.Page, dblAltezzaPrimitiva)
            dblDepthY = 0
            ' Third mark, code 4: same primitive height but at zero depth.
            SetSurfaceFinishTeeth(objShapeGearTooth, dblHeight, dblSpine, dblDepthY, dblHeightRack, 4)

        End If

        ' Authored state is applied before the forced update so the update sees the intended
        ' state.
        Me.m_objShapePart.AuthoredState = m_bAuthoredState
        Me.m_objShapePart.Update(True)   'Force Update - L' ID viene preso in automatico dalle API
    End Sub

    ''' <summary>
    ''' Finds or creates the child extrusion named "SpurGear Rack", sizes and places it, replaces
    ''' its profile paths with either a toothed outline or two rectangles, and returns the shape.
    ''' </summary>
    Private Function CreateRackIShape(ByVal objParent As Object) As Object
        'NB. Si parte dal componente 3D circonferenza, aggiunto nuovo Componnte tipo Sweep (Shape per passare il transform)
        Dim bShapeExists As Boolean, lCount As Integer
        ' All lengths below are in scene units; dblModulus holds the converted Passo (pitch), not
        ' the module, and dblAddendum holds AltDente.
        Dim dblCirconferenceD2 As Double, dblEquidistD2 As Double, dblHeightD2 As Double, dblHo As Double
        Dim dblLenght As Double = ConvertToSceneUnit(Me.m_objShapePart.page, Me.Lunghezza, m_iUnit)
        Dim dblDepth As Double = ConvertToSceneUnit(Me.m_objShapePart.page, Me.Spessore, m_iUnit)
        Dim dblHeight As Double = ConvertToSceneUnit(Me.m_objShapePart.page, Me.Altezza, m_iUnit)
        Dim dblAddendum As Double = ConvertToSceneUnit(Me.m_objShapePart.page, Me.AltDente, m_iUnit)
        Dim dblModulus As Double = ConvertToSceneUnit(Me.m_objShapePart.page, Me.Passo, m_iUnit)

        Dim dblToothX As Double, dblEquidistZ As Double
        'Oggetti
        Dim objComp3, objShapeNew, objSweep1, objSweep2, objSweep3, objSolid As Object, objTD As Object

        '-- Verifica che non esista l'oggetto!
        objShapeNew = Utils.GetIShapeByVarName(objParent, "SpurGear Rack")
        ' A new shape is added to the parent's first history component, named, and tagged in name
        ' slot 100 so the lookup above finds it on the next rebuild.
        If objShapeNew Is Nothing Then
            objComp3 = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objShapeNew = objComp3.Shapes(EyeShapeTypes.triExtrudeShape).Add

            objShapeNew.Name = "SpurGear Rack"
            objTD = objShapeNew.Components(EyeShapeComponentTypes.triVariable).Add
            objTD.Variable(EyeVariableComponentVariables.triName, 100).Value = "SpurGear Rack"
            Utils.SetShapeAnchorPosition(objShapeNew, 0, 0, 0)
            bShapeExists = False
        Else
            bShapeExists = True
        End If

        'Aggiunge il DOF
        Utils.InitializeSizebox(objShapeNew, dblLenght, dblDepth, dblHeight)

        'Posizione 0,0,0
        Utils.SetShapePosition(objShapeNew, 0, 0, 0)
        '-
        'Aggiunta profilo componente allow
        Dim objProfile2 As Object = objShapeNew.Components(EyeShapeComponentTypes.triProfile).Item(1)
        ' Existing paths are removed below from the last index down, so every rebuild starts from
        ' an empty profile.
        Dim objProfileDTH2 As Object = objProfile2.Profile

        'Search only at level 0
        For lCount = objProfileDTH2.Components(EyeShapeComponentTypes.triPath).Count To 1 Step -1
            objProfileDTH2.Components(EyeShapeComponentTypes.triPath).Remove(lCount)
        Next

        'Profile position and rotation at level 0
        Utils.SetShapePosition(objProfileDTH2, 0, 0, 0)
        ' Profile position and rotation are zeroed so the path coordinates are used as given.
        Utils.SetShapeRotation(objProfileDTH2, 0, 0, 0, 0)

        'Componente Profile: Sagoma bandella
        objSweep2 = objProfileDTH2.Components(EyeShapeComponentTypes.triPath).Add
        ' Root line height, e.g. height 20 and tooth depth 4.5 give 15.5.
        dblHo = dblHeight - dblAddendum
        dblEquidistD2 = 0

        dblHeightD2 = 0

        ' The outline starts at the origin and rises along x = 0 to the root line.
        objSweep2.SetStartPoint(dblEquidistD2, dblHeightD2)
        If Not m_bFastMode Then
            ' Non-fast mode: teeth start from the root at the left edge.
            objSweep2.AddLineTo(0, dblHo)

            'Creo la bandella piena
            For iTooth As Integer = 0 To Int(dblLenght / dblModulus) - 1
                ' The tooth count is Int(length / pitch): length 100 and pitch 6.283 give
                ' Int(15.9) = 15 teeth, with iTooth running 0 to 14 from x0 = pitch × iTooth.
                dblCirconferenceD2 = dblModulus * iTooth
                ' Rise to the tip at x0 + 0.28p; with p = 6.283 this is x0 + 1.759.
                dblToothX = dblCirconferenceD2 + dblModulus * 0.28
                dblEquidistZ = dblHeight
                objSweep2.AddLineTo(dblToothX, dblEquidistZ)

                ' The flat tip is p/6.5 wide, ending at x0 + 2.726 for p = 6.283.
                dblToothX = dblCirconferenceD2 + dblModulus * 0.28 + dblModulus / 6.5
                dblEquidistZ = dblHeight
                objSweep2.AddLineTo(dblToothX, dblEquidistZ)

                ' Fall to the root at x0 + 0.56p + p/6.5, i.e. x0 + 4.485 for p = 6.283.
                dblToothX = dblCirconferenceD2 + dblModulus * 0.56 + dblModulus / 6.5
                dblEquidistZ = dblHo
                objSweep2.AddLineTo(dblToothX, dblEquidistZ)

                ' The flat root runs to the start of the next tooth; dblEquidistZ keeps the root
                ' height.
                dblToothX = dblCirconferenceD2 + dblModulus
                dblEquidistZ = dblEquidistZ
                objSweep2.AddLineTo(dblToothX, dblEquidistZ)
            Next

            ' The root continues to the full length (5.75 leftover in the 100 / 6.283 example) and
            ' the path closes down to the origin.
            objSweep2.AddLineTo(dblLenght, dblHo)
            objSweep2.AddLineTo(dblLenght, 0)
            objSweep2.AddLineTo(dblEquidistD2, dblHeightD2)

        Else
            ' Fast mode: a plain rectangle up to the root line stands in for the toothed body.
            objSweep2.AddLineTo(0, dblHo)
            objSweep2.AddLineTo(dblLenght, dblHo)
            objSweep2.AddLineTo(dblLenght, 0)
            objSweep2.AddLineTo(0, 0)

            'Blocco profilo
            objSweep3 = objProfileDTH2.Components(EyeShapeComponentTypes.triPath).Add
            ' A second closed rectangle covers the tooth band from just above the root line to
            ' full height; the 0.01 offset keeps the two loops from sharing an edge.
            objSweep3.SetStartPoint(0, dblHo + 0.01)
            objSweep3.AddLineTo(0, dblHeight)
            objSweep3.AddLineTo(dblLenght, dblHeight)
            objSweep3.AddLineTo(dblLenght, dblHo + 0.01)
            objSweep3.AddLineTo(0, dblHo + 0.01)
        End If

        'Gear face
        objSolid = objShapeNew.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are turned off on the sweep component.
        objSolid.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        'Profile Sizebox
        If m_bFastMode Then
            ' The sizebox display is hidden in fast mode by writing 0 and then the no-display
            ' value.
            objSweep1 = objShapeNew.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
            objSweep1.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = 0
            objSweep1.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triNoDisplay
        End If

        ' The shape is updated before ResetSizeBox so the sizebox fits the new profile.
        objShapeNew.Update()
        objShapeNew.ResetSizeBox()


        Return objShapeNew
    End Function

#End Region

    'Bom Info details
    Private Function GetBOMInformation() As Boolean
        ' GetBOMInformation loads the BOM description, part number, include flag, custom
        ' properties and material name from the element; any exception is swallowed and the result
        ' stays False unless the end is reached.
        Dim objICADPart As interop.ICApiIronCAD.IZPart
        Dim objICADPartDensity As interop.ICApiIronCAD.IZPartProperty
        Dim objICADPartCustom As interop.ICApiIronCAD.IZCustomPropMgr
        Dim strData As String, strTitle As String, lCount As Integer
        Dim bIsMaterSet As Boolean

        ' Errors inside are swallowed, so fields not yet read keep their previous values.
        Try

            '-/ Create ICAD API for part 
            '   PR 7294
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart) 'PR7294
            ' The same element is used through its part interface to read the BOM fields.
            objICADPart = m_cIZElement

            'Set vars
            m_cIZElement = m_cIZElement
            m_strDescr = objICADPart.BOMDescription
            m_strPartNumber = objICADPart.BOMPartNumber
            m_bAddToBOM = objICADPart.IncludedInBOM

            'Custom property
            Try
                ' Custom properties have their own Try, so a failure here still lets the material
                ' be read.
                objICADPartCustom = m_cIZElement(True)

                'Data vars
                ReDim m_tDCustoms(25)   'Aarray max 25 pip (fix)
                'Verifica se la lunghezza dell'Array deve essere aumentata
                If objICADPartCustom.Count > 25 Then ReDim m_tDCustoms(objICADPartCustom.Count + 5)  '5 Customs prop
                'Preleva Dati dal custom object
                For lCount = 0 To objICADPartCustom.Count - 1

                    'Reset data
                    strData = "" : strTitle = "" : strTitle = Nothing

                    'BugFix Nullo
                    Try
                        ' GetAt fills strData and then strTitle; strData goes into .strTitle and
                        ' strTitle into .strValue, and a failing index leaves that entry at its
                        ' default. The array holds 26 entries (0 to 25), or Count + 6 when there
                        ' are more than 25 properties.
                        objICADPartCustom.GetAt(lCount, strData, strTitle)
                        m_tDCustoms(lCount) = New tCustomData With {
                            .strTitle = strData,
                            .strValue = strTitle
                        }
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
            End Try

            'Density
            Try   'Nov2011 PR 3920
                ' The same element is used through its property interface; only the material name
                ' is kept and the set flag is ignored.
                objICADPartDensity = m_cIZElement
                'Default materiale
                objICADPartDensity.GetMaterialName(m_strMaterial, bIsMaterSet)
            Catch ex As Exception
            End Try

            '-- Inizilizzata tutte le variabili
            GetBOMInformation = True
        Catch ex As Exception
        End Try

    End Function

    '############################
    Public Function setBOMInformations(ByVal objShape As Object) As Boolean
        ' setBOMInformations writes the part name, BOM fields, the six fixed custom properties
        ' plus the extra ones, the shape variables and the density, then reapplies the authored
        ' state; errors outside the inner Try blocks propagate to the caller.
        Dim objProps As interop.ICApiIronCAD.IZCustomPropMgr
        Dim objICADPart As interop.ICApiIronCAD.IZPart
        Dim objICADPartDensity As interop.ICApiIronCAD.IZPartProperty
        Dim lCount As Integer, strData As String, strTitle As String = ""
        Dim dblDensity As Double
        Dim m_strPrefix As String = "" 'Prefisso vuoto inserito per nuovi pezzi
        m_strPrefix = ""

        'Update part
        Me.m_objShapePart = objShape

        ' 6997: #15 Name Assign
        Dim strPartName As String = m_strPartNumber
        ' The name comes from the part number, or from the description when PartNameUsingDescr is
        ' set; an empty name leaves the part and link names unchanged.
        If m_bSetPartNameUsingDescr Then strPartName = m_strDescr
        If strPartName <> "" Then
            Me.m_objShapePart.name = strPartName
            'Aggiorna i link
            Dim ole As Object = Me.m_objShapePart.Links
            If Not ole Is Nothing Then
                ' Each link is renamed to match the part, using indices 1 to Count.
                For lCount = 1 To ole.Count
                    ole.Item(lCount).Name = strPartName
                Next
            End If
        End If
        '~


        'Part information
        If m_cIZElement Is Nothing Then
            ' The element is resolved only when GetBOMInformation has not already cached it.
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart) 'PR7294
        End If
        objICADPart = m_cIZElement
        objICADPart.BOMDescription = m_strDescr
        objICADPart.BOMPartNumber = m_strPartNumber
        objICADPart.IncludedInBOM = m_bAddToBOM


        'Verifica che sia inizializzato
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)   'Array al max di 25 Pip fisso

        'Default aggiunti
        ' Modulus
        objProps = m_cIZElement(True)

        'Rimuove tutti i pip ICAD
        Dim lCountMax As Integer = objProps.Count
        ' Removing index 1 lCountMax times empties the collection, since the remaining items shift
        ' down after each removal.
        For lCount = 1 To lCountMax
            objProps.RemoveAt(1)
        Next

        'Modulus
        objProps.AddCustomProp(My.Resources.CUSTOM_MODULUS, m_dblM, True)
        'Altezza
        objProps.AddCustomProp(My.Resources.CUSTOM_PHEIGHT, m_dblHo, True) 'PR2668
        ' The fixed properties are written first, so they appear ahead of the extra ones added
        ' from m_tDCustoms.
        objProps.AddCustomProp(My.Resources.CUSTOM_HEIGHT, m_dblH, True)
        'Spessore
        objProps.AddCustomProp(My.Resources.CUSTOM_THICKNESS, m_dblB, True)
        'Lunghezza
        objProps.AddCustomProp(My.Resources.CUSTOM_LENGTH, m_dblL, True)
        'Material
        objProps.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        'Imposta i Pip di default che non vengono sovrascritti
        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_MODULUS
        ' Indices 0 to 5 are overwritten with the fixed pairs, so values read from the part into
        ' those slots are replaced; the array must hold at least six entries.
        m_tDCustoms(1).strValue = m_dblM
        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_PHEIGHT
        m_tDCustoms(2).strValue = m_dblHo
        m_tDCustoms(3).strTitle = My.Resources.CUSTOM_HEIGHT
        m_tDCustoms(3).strValue = m_dblH
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_THICKNESS
        m_tDCustoms(0).strValue = m_dblB
        m_tDCustoms(4).strTitle = My.Resources.CUSTOM_LENGTH
        m_tDCustoms(4).strValue = m_dblL
        m_tDCustoms(5).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(5).strValue = m_strMaterial

        'Assume che tutti i custom abbiano un certo titolo e che quelli non gestiti siano il restante
        If Not m_tDCustoms Is Nothing Then
            ' Every entry is scanned, including the reserved ones, which the title test below
            ' filters out.
            If m_tDCustoms.Length > 0 Then
                For lCount = 0 To m_tDCustoms.Length - 1
                    ' Entries titled like any fixed property are skipped so they are not added
                    ' twice; VB compares Nothing equal to "", so an empty entry passes this test
                    ' and is stopped by the next one.
                    If m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_MODULUS And
                            m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_PHEIGHT And
                            m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_HEIGHT And
                            m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_THICKNESS And
                            m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_LENGTH And
                            m_tDCustoms(lCount).strTitle <> My.Resources.CUSTOM_MATERIAL Then
                        ' Only pairs with both a title and a value are added as custom properties.
                        If (m_tDCustoms(lCount).strTitle <> "") And _
                        (m_tDCustoms(lCount).strValue <> "") Then
                            objProps.AddCustomProp(m_tDCustoms(lCount).strTitle, m_tDCustoms(lCount).strValue, True)
                        End If
                    End If
                Next
            End If
        End If
        '---------------
        'Parametri proprieta' oggetto
        SetData(m_objShapePart)

        'Density materials
        Try
            ' SetData has already run when density is handled; a failure here skips only the
            ' density step.
            objICADPartDensity = m_cIZElement

            'Save default density (V0.1f PR670)
            dblDensity = objICADPartDensity.MassDensity

            'Rimuove la densita dal Material
            Try
                ' On API version 10 and above the material name is set with False; an error in
                ' this call is swallowed so density is still written.
                If Val(m_cIZElement.Application.ApiVersion) >= 10 Then objICADPartDensity.SetMaterialName(m_strMaterial, False)  'Unites the part
            Catch ex As Exception
            End Try

            'Update part
            If m_dblDensity > 0 Then
                ' The stored density is scaled by 1000, e.g. 7.85 becomes 7850; otherwise the
                ' density read above is written back.
                objICADPartDensity.MassDensity = m_dblDensity * 1000 'Kg/m^3
            Else
                objICADPartDensity.MassDensity = dblDensity
            End If

        Catch ex As Exception
        End Try
        'FIX PR 7091: Comando SG - Annulla incorporato
        m_objShapePart.AuthoredState = m_bAuthoredState

        ' Reaching this line always returns True.
        Return True
    End Function

    ' Set all data to schelton group
    Private Sub SetData(ByVal objShape As Object)
        'Parte
        'Verifica se esiste Istanziata
        Dim objComp As Object
        ' SetData adds a variable component when none exists; otherwise it overwrites the first
        ' one, the same one all readers use.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        objComp.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objComp.Variable(EyeVariableComponentVariables.triName, 1).Value = "PROGears.Rack"
        objComp.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strDesCode    'PR  6997
        objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value = m_lIDType        'Codice Gear Type (Rack Not Hide, Hide)
        objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value = Modulo
        objComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value = AngPressione
        objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value = AltezzaPrimitiva
        objComp.Variable(EyeVariableComponentVariables.triNumber, 11).Value = Me.Altezza
        objComp.Variable(EyeVariableComponentVariables.triNumber, 12).Value = Spessore
        objComp.Variable(EyeVariableComponentVariables.triNumber, 13).Value = Lunghezza
        ' CInt(True) stores -1, which GetFastMode and GetData read back as True.
        objComp.Variable(EyeVariableComponentVariables.triNumber, 30).Value = CInt(m_bFastMode)
        'Stringa di codice per uso futuro!
        objComp.Variable(EyeVariableComponentVariables.triNumber, 34).Value = m_iAutoPartNumber

    End Sub

    '- Get data from schelton group
    Public Sub GetData(ByVal objShape As Object)
        ' GetData leaves every field unchanged when the shape has no variable component.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            'Componenti
            Dim objComp As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            'Ricerca la stringa di Codice
            m_strDesCode = objComp.Variable(EyeVariableComponentVariables.triName, 2).Value  'PR 6997
            m_lIDType = objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value

            m_dblM = objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value
            m_dblAp = objComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value
            m_dblHo = objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value
            m_dblH = objComp.Variable(EyeVariableComponentVariables.triNumber, 11).Value
            m_dblB = objComp.Variable(EyeVariableComponentVariables.triNumber, 12).Value
            m_dblL = objComp.Variable(EyeVariableComponentVariables.triNumber, 13).Value
            ' Any nonzero stored number converts to True.
            m_bFastMode = objComp.Variable(EyeVariableComponentVariables.triNumber, 30).Value
            m_iAutoPartNumber = objComp.Variable(EyeVariableComponentVariables.triNumber, 34).Value 'Stringa Codice

            'NEw PR7091 
            m_bAuthoredState = objShape.AuthoredState

        End If
    End Sub

    '-/ Verifica che il pezzo sia cambiato rispetto l'originale (se variato!)
    Private Function AreDataChanged(ByVal objShape As Object) As Boolean
        ' AreDataChanged reports a change unless the type, module, angle, primitive height,
        ' height, thickness, length and fast mode all equal the stored slots; a shape with no
        ' variable component counts as changed.
        AreDataChanged = True
        Dim objComp As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objComp = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            ' Comparisons are exact Double equality, so any stored rounding counts as a change.
            If m_lIDType = objComp.Variable(EyeVariableComponentVariables.triNumber, 0).Value Then 'Codice Type
                'Stoc
                If m_dblM = objComp.Variable(EyeVariableComponentVariables.triNumber, 2).Value Then
                    If m_dblAp = objComp.Variable(EyeVariableComponentVariables.triNumber, 3).Value Then
                        If m_dblHo = objComp.Variable(EyeVariableComponentVariables.triNumber, 10).Value Then
                            If m_dblH = objComp.Variable(EyeVariableComponentVariables.triNumber, 11).Value Then
                                If m_dblB = objComp.Variable(EyeVariableComponentVariables.triNumber, 12).Value Then
                                    If m_dblL = objComp.Variable(EyeVariableComponentVariables.triNumber, 13).Value Then
                                        ' Code text and the auto part number are not compared, so
                                        ' changes to them alone leave the result False.
                                        If m_bFastMode = CBool(objComp.Variable(EyeVariableComponentVariables.triNumber, 30).Value) Then
                                            'Non ha cambiato nulla
                                            AreDataChanged = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

End Class
