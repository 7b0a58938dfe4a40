' Builds and edits a torsion spring as a shape in an IronCAD scene. Lengths entered in millimeters
' or inches (Dw, Di, LK0, St, LS) are converted to the page's system units. The coil body becomes
' either a lofted helix of circular sections or, in fast mode, an extruded tube, and two straight
' legs are added. Create or CreateInPart clears the target compound shape, runs CreateComponent,
' tags the shape with CLASS_ID, then calls setBOMInformations, which names the part, fills BOM
' data and custom properties and calls SetData to save every parameter on the shape. The
' constructor that takes a shape does the reverse (GetData, then GetBOMInformation), so a saved
' spring can be reloaded; DblClick opens the editing dialog on it. CreateHelix leaves its end
' height and angle in m_dLastZ and m_dLastAngle, which CreateComponent reads afterwards to place
' the second leg.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Namespace PROSprings
''' <summary>
''' Registered for COM under this ProgId and GUID; CLASS_ID below repeats the same GUID as the
''' behavior identifier written onto created shapes.
''' </summary>
<ProgId("PROSpring.SpringTorsion"), Guid("FD12145C-3556-426A-A85A-1916EF57155D"), ClassInterface(ClassInterfaceType.None)> Public Class SpringTorsion

    ''' <summary>
    ''' Angle inputs in degrees. The coil ends at m_alfa past its whole turns; when m_bApplyTorsion
    ''' is set and m_alfan differs from m_alfa, m_alfan is added to that end angle. m_alfa1, m_alfa2
    ''' and m_alfan round-trip through SetData and GetData.
    ''' </summary>
    Private m_alfa As Double
    Private m_alfa1 As Double
    Private m_alfa2 As Double
    Private m_alfah As Double
    Private m_alfan As Double

    ''' <summary>
    ''' Lengths in millimeters, or inches when m_bIsImperial is set; every geometry routine converts
    ''' them to system length units first. The Dw, De and Di setters keep m_De equal to m_Di + m_Dw.
    ''' The F and M values take no part in the geometry and are only stored and persisted.
    ''' </summary>
    Private m_Dw As Double
    Private m_Ddmin As Double
    Private m_Ddmax As Double
    Private m_De As Double
    Private m_Di As Double
    Private m_F1 As Double
    Private m_F2 As Double
    Private m_Fn As Double
    Private m_Lk0 As Double
    Private m_LS As Double
    Private m_M1 As Double
    Private m_M2 As Double
    Private m_Mn As Double
    Private m_n As Double
    Private m_RH As Double
    Private m_St As Double

    ''' <summary>
    ''' m_bFastMode picks the extruded tube over the lofted helix, m_bReverseDir flips the helix
    ''' turning direction and which way the legs extrude, and m_bUseACIS selects the modeling kernel
    ''' written onto the shape.
    ''' </summary>
    Private m_bFastMode As Boolean
    Private m_bAuthoredState As Boolean
    Private m_bReverseDir As Boolean
    Private m_bApplyTorsion As Boolean
    Private m_bUseACIS As Boolean

    ''' <summary>
    ''' Backing field for IDTypeComponent, which exposes it as a Double.
    ''' </summary>
    Private m_lIDType As Long
    Private m_dblDensity As Double

    ''' <summary>
    ''' Naming and BOM settings read from and written to the part by GetBOMInformation and
    ''' setBOMInformations; m_strDesCode also goes into name slot 2 of the shape's variable
    ''' component.
    ''' </summary>
    Private m_strCode As String
    Private m_strDescr As String
    Private m_strMaterial As String
    Private m_lngCompID As Long
    Private m_strPartNumber As String
    Private m_strDesCode As String
    Private m_strDataFile As String
    Private m_bAddToBOM As Boolean
    Private m_bUsePNPrefix As Boolean
    Private m_strPNPrefix As String
    Private m_iAutoPartNumber As Integer
    Private m_bSetPartNameUsingDescr As Boolean

    ''' <summary>
    ''' Custom property title/value pairs. Slots 0 to 2 are reserved for wire diameter, coil
    ''' diameter and material; any other slot with both a title and a value is written back as a
    ''' custom property.
    ''' </summary>
    Private m_tDCustoms() As tCustomData

    ''' <summary>
    ''' The compound shape the spring is built into or edited in; set by the shape constructor,
    ''' DblClick, Create, CreateInPart and setBOMInformations, and read by every geometry routine
    ''' for its page and components.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Element view of m_objShapePart used for BOM, custom property and mass density calls; filled
    ''' by setBOMInformations and GetBOMInformation.
    ''' </summary>
    Private m_cIZElement As IZElement

    ''' <summary>
    ''' Output of geometry building: CreateHelix stores its final section height and angle here, and
    ''' CreateComponent fills the X/Y pair before placing the right leg.
    ''' </summary>
    Private m_dLastX As Double
    Private m_dLastY As Double
    Private m_dLastZ As Double
    Private m_dLastAngle As Double

    ''' <summary>
    ''' Chooses the unit all stored lengths are read in; changing it does not convert the values
    ''' already held.
    ''' </summary>
    Private m_bIsImperial As Boolean

    ''' <summary>
    ''' Passed to Utils.SetSpringBehavior so the shape is linked back to this class.
    ''' </summary>
    Const CLASS_ID As String = "{FD12145C-3556-426A-A85A-1916EF57155D}"

    ''' <summary>
    ''' Leaves every field at its default; callers set the properties and then call Create or
    ''' CreateInPart.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads an existing spring. GetData must run first because it restores the geometry fields,
    ''' while GetBOMInformation fills m_cIZElement, the BOM fields and the custom array from the
    ''' same shape.
    ''' </summary>
    Public Sub New(ByVal objShapePart As Object)
        m_objShapePart = objShapePart
        GetData(m_objShapePart)
        GetBOMInformation()
    End Sub

    Public Property IsImperial As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(value As Boolean)
            m_bIsImperial = value
        End Set
    End Property

    Public Property UseACIS As Boolean
        Get
            Return m_bUseACIS
        End Get
        Set(value As Boolean)
            m_bUseACIS = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to m_bReverseDir: when True the helix steps by -45 degrees instead of +45 and both legs
    ''' extrude the other way.
    ''' </summary>
    Public Property LeftDirection As Boolean
        Get
            Return m_bReverseDir
        End Get
        Set(value As Boolean)
            m_bReverseDir = value
        End Set
    End Property

    ''' <summary>
    ''' When True and alfan differs from alfa, the coil's end angle grows by alfan, and
    ''' CreateComponent colors the part red and appends a name suffix.
    ''' </summary>
    Public Property ApplyTorsion As Boolean
        Get
            Return m_bApplyTorsion
        End Get
        Set(value As Boolean)
            m_bApplyTorsion = value
        End Set
    End Property


    ''' <summary>
    ''' Recomputes De from the current Di, so setting Dw after Di keeps De consistent; for example
    ''' Di 10 and Dw 2 give De 12.
    ''' </summary>
    Public Property dW() As Double
        Get
            dW = m_Dw
        End Get
        Set(ByVal RHS As Double)
            m_Dw = RHS
            m_De = m_Di + m_Dw
        End Set
    End Property

    Public Property Ddmin() As Double
        Get
            Ddmin = m_Ddmin
        End Get
        Set(ByVal RHS As Double)
            m_Ddmin = RHS
        End Set
    End Property

    Public Property Ddmax() As Double
        Get
            Ddmax = m_Ddmax
        End Get
        Set(ByVal RHS As Double)
            m_Ddmax = RHS
        End Set
    End Property

    Public Property De() As Double
        Get
            ' If De was never set or is zero or negative, it is derived on read, e.g. Di 10 + Dw 2
            ' = 12.
            If m_De <= 0 Then m_De = m_Di + m_Dw
            De = m_De
        End Get
        Set(ByVal RHS As Double)
            ' Setting De derives Di from the current Dw (De 12, Dw 2 gives Di 10), so Dw has to be
            ' set before De for the result to be right.
            m_De = RHS
            m_Di = m_De - m_Dw
        End Set
    End Property

    Public Property Di() As Double
        Get
            Di = m_Di
        End Get
        Set(ByVal RHS As Double)
            ' Keeps De in step with Di; setting De afterwards overrides Di again.
            m_Di = RHS
            m_De = m_Di + m_Dw
        End Set
    End Property

    Public Property F1() As Double
        Get
            F1 = m_F1
        End Get
        Set(ByVal RHS As Double)
            m_F1 = RHS
        End Set
    End Property

    Public Property F2() As Double
        Get
            F2 = m_F2
        End Get
        Set(ByVal RHS As Double)
            m_F2 = RHS
        End Set
    End Property

    Public Property Fn() As Double
        Get
            Fn = m_Fn
        End Get
        Set(ByVal RHS As Double)
            m_Fn = RHS
        End Set
    End Property

    Public Property LK0() As Double
        Get
            LK0 = m_Lk0
        End Get
        Set(ByVal RHS As Double)
            m_Lk0 = RHS
        End Set
    End Property

    Public Property LS() As Double
        Get
            LS = m_LS
        End Get
        Set(ByVal RHS As Double)
            m_LS = RHS
        End Set
    End Property

    Public Property M1() As Double
        Get
            M1 = m_M1
        End Get
        Set(ByVal RHS As Double)
            m_M1 = RHS
        End Set
    End Property

    Public Property M2() As Double
        Get
            M2 = m_M2
        End Get
        Set(ByVal RHS As Double)
            m_M2 = RHS
        End Set
    End Property

    Public Property Mn() As Double
        Get
            Mn = m_Mn
        End Get
        Set(ByVal RHS As Double)
            m_Mn = RHS
        End Set
    End Property

    Public Property n() As Double
        Get
            n = m_n
        End Get
        Set(ByVal RHS As Double)
            m_n = RHS
        End Set
    End Property

    Public Property St() As Double
        Get
            St = m_St
        End Get
        Set(ByVal RHS As Double)
            m_St = RHS
        End Set
    End Property

    Public Property Rh() As Double
        Get
            Rh = m_RH
        End Get
        Set(ByVal RHS As Double)
            m_RH = RHS
        End Set
    End Property

    Public Property alfa() As Double
        Get
            alfa = m_alfa
        End Get
        Set(ByVal RHS As Double)
            m_alfa = RHS
        End Set
    End Property


    Public Property alfa1() As Double
        Get
            alfa1 = m_alfa1
        End Get
        Set(ByVal RHS As Double)
            m_alfa1 = RHS
        End Set
    End Property

    Public Property alfa2() As Double
        Get
            alfa2 = m_alfa2
        End Get
        Set(ByVal RHS As Double)
            m_alfa2 = RHS
        End Set
    End Property

    Public Property alfah() As Double
        Get
            alfah = m_alfah
        End Get
        Set(ByVal RHS As Double)
            m_alfah = RHS
        End Set
    End Property

    Public Property alfan() As Double
        Get
            alfan = m_alfan
        End Get
        Set(ByVal RHS As Double)
            m_alfan = RHS
        End Set
    End Property

    Public Property FastMode() As Boolean
        Get
            FastMode = m_bFastMode
        End Get
        Set(ByVal RHS As Boolean)
            m_bFastMode = RHS
        End Set
    End Property

    Public Property AuthoredState() As Boolean
        Get
            AuthoredState = m_bAuthoredState
        End Get
        Set(ByVal RHS As Boolean)
            m_bAuthoredState = RHS
        End Set
    End Property

    Public Property Density() As Double
        Get
            Density = m_dblDensity
        End Get
        Set(ByVal RHS As Double)
            ' Zero or negative values are ignored, so the previous density stays;
            ' setBOMInformations only writes a density to the part when this is positive.
            If RHS > 0 Then m_dblDensity = RHS
        End Set
    End Property

    Public Property PartNameUsingDescr() As Boolean
        Get
            PartNameUsingDescr = m_bSetPartNameUsingDescr
        End Get
        Set(ByVal RHS As Boolean)
            m_bSetPartNameUsingDescr = RHS
        End Set
    End Property

    Public ReadOnly Property ShapePart() As Object
        Get
            ShapePart = m_objShapePart
        End Get
    End Property

    Public ReadOnly Property IZElementPart() As Object
        Get
            IZElementPart = m_cIZElement
        End Get
    End Property

    ''' <summary>
    ''' Stored and returned only; no other member of the class reads it.
    ''' </summary>
    Public Property CompUniqueID() As Long
        Get
            CompUniqueID = m_lngCompID
        End Get
        Set(ByVal RHS As Long)
            m_lngCompID = RHS
        End Set
    End Property

    ''' <summary>
    ''' The value is kept in a Long field, so any fractional part is rounded off when it is stored.
    ''' </summary>
    Public Property IDTypeComponent() As Double
        Get
            IDTypeComponent = m_lIDType
        End Get
        Set(ByVal RHS As Double)
            m_lIDType = RHS
        End Set
    End Property

    Public Property FileData() As String
        Get
            FileData = m_strDataFile
        End Get
        Set(ByVal RHS As String)
            m_strDataFile = RHS
        End Set
    End Property

    Public Property Material() As String
        Get
            Material = m_strMaterial
        End Get
        Set(ByVal RHS As String)
            m_strMaterial = RHS
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            CodeConf = m_strDesCode
        End Get
        Set(ByVal RHS As String)
            m_strDesCode = RHS
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            PartNumber = m_strPartNumber
        End Get
        Set(ByVal RHS As String)
            m_strPartNumber = RHS
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_strDescr
        End Get
        Set(ByVal RHS As String)
            m_strDescr = RHS
        End Set
    End Property

    Public Property AddToBOM() As Boolean
        Get
            AddToBOM = m_bAddToBOM
        End Get
        Set(ByVal RHS As Boolean)
            m_bAddToBOM = RHS
        End Set
    End Property

    Public Property AddPrefixTOPartNumber() As Boolean
        Get
            AddPrefixTOPartNumber = m_bUsePNPrefix
        End Get
        Set(ByVal RHS As Boolean)
            m_bUsePNPrefix = RHS
        End Set
    End Property

    Public Property PrefixPartNumber() As String
        Get
            PrefixPartNumber = m_strPNPrefix
        End Get
        Set(ByVal RHS As String)
            m_strPNPrefix = RHS
        End Set
    End Property

    Public Property PartNumberAuto() As Integer
        Get
            PartNumberAuto = m_iAutoPartNumber
        End Get
        Set(ByVal RHS As Integer)
            m_iAutoPartNumber = RHS
        End Set
    End Property

    ''' <summary>
    ''' Slot layout as described on m_tDCustoms. setBOMInformations writes slots 0 to 2 without
    ''' checking the length, so an array assigned here needs at least three elements.
    ''' </summary>
    Public Property CustomData() As tCustomData()
        Get
            CustomData = m_tDCustoms
        End Get
        Set(ByVal RHS() As tCustomData)
            m_tDCustoms = RHS
        End Set
    End Property

    ''' <summary>
    ''' Runs when the user double-clicks the spring part. Any open application dialog, or a failed
    ''' license check, ends the call silently; otherwise the spring dialog opens in edit mode, owned
    ''' by the application's main window. The x and Y arguments are not used.
    ''' </summary>
    Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)

        Dim IPROLIC As New IPROMain.IPROLic
        Dim refIRONSDK As Object
        Dim hwnd As Integer
        Dim ldays As Long = 0
        Dim lcrt As Long = 0
        Dim bOK As Boolean
        bOK = False

        ' The application is reached late-bound through the part; which property exposes the API
        ' object depends on the host, so the first lookup may throw and is ignored.
        Dim objApplication = objPart.application
        Dim objICApp As IZBaseApp = Nothing
        Try
            objICApp = objApplication.ZIronCADApp            '' we are in IronCAD
        Catch ex As Exception
        End Try

        ' Falls back to the second host property only if the first lookup gave nothing.
        Try
            If (objICApp Is Nothing) Then
                objICApp = objApplication.ZInovateApp   ''we are in Inovate
            End If
        Catch ex As Exception
        End Try

        ' hwnd holds the process ID at this point; it is reused for the window handle further
        ' down.
        hwnd = objICApp.GetProcessID()

        Dim objCheckDialog As New IPROGetICOpenDialogs.GetICOpenWindows
        ' Editing is refused while any dialog of the process is still open.
        If (objCheckDialog.AreAllDialogsClosed(hwnd) = False) Then Exit Sub

        'IronPro cannot be called by other addin that are running using macros
        If (IPROLIC.IsIronCADAddinVersion()) Then
            '''' NEW PROTECTION     10-06-2015
            IPROLIC.SilentMode = False
            ' bOK starts False, and editing goes ahead only if this branch or the other one sets
            ' it True.
            Select Case IPROLIC.VerifyIronCADAddInLicense(objApplication)
                Case IPROMain.IPROLic.LicenseAddinType.Expired_License
                    bOK = True
                Case IPROMain.IPROLic.LicenseAddinType.Expired_Maintenance
                    bOK = True
            End Select
        Else
            '''' OLD PROTECTION ''''''''''''''''''''
            IPROLIC.SilentMode = False
            ' The older check passes only when the returned value minus lcrt equals a fixed
            ' constant.
            ldays = IPROLIC.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lcrt)
            If (ldays - lcrt <> 15061985) Then
                bOK = False
            Else
                bOK = True
            End If
        End If
        If Not bOK Then Exit Sub

        ' Remember the double-clicked part so later calls work on it.
        m_objShapePart = objPart

        Dim dlgSpring As New dlgSprings
        refIRONSDK = objPart.application
        ' The main window handle is wrapped so the dialog can be shown modelessly with the
        ' application as its owner.
        hwnd = refIRONSDK.hwnd

        Dim thwnd As Win32HWNDWrapper
        thwnd = New Win32HWNDWrapper(hwnd)

        dlgSpring.OnEdit = True
        dlgSpring.PartToEdit = objPart
        dlgSpring.Show(thwnd)

    End Sub


    ''' <summary>
    ''' Adds a new empty compound shape to the parent's scene history, builds the spring in it
    ''' through CreateInPart and returns the new shape. CreateInPart's result (False if BOM setup
    ''' failed) is not passed on.
    ''' </summary>
    Public Function Create(ByVal objParent As Object) As Object
        Dim objUtils As New ICAOCommon.SceneUtils
        Dim objSceneHistory As Object = objUtils.GetShapeHistory(objParent)
        m_objShapePart = objSceneHistory.Shapes(DordaTra.EyeShapeTypes.triCompoundShape).Add
        Call CreateInPart(m_objShapePart)
        objUtils = Nothing
        Return m_objShapePart
    End Function

    ''' <summary>
    ''' Rebuilds the spring inside objShape from the current field values: it clears all existing
    ''' child shapes, creates the body and legs, tags the shape with CLASS_ID and writes the BOM
    ''' data. The return value is setBOMInformations' result, which is True whenever that method
    ''' returns normally.
    ''' </summary>
    Public Function CreateInPart(ByRef objShape As Object) As Boolean
        Dim objScene As Object
        Dim objSceneHistory As Object
        Dim objShapes As Object
        Dim i As Integer
        Dim objShapeDeleted() As String = Nothing

        ' Drop the shape's existing behavior before rebuilding; SetSpringBehavior re-attaches it
        ' once the geometry exists.
        Utils.ResetShapeBehavior(objShape)

        m_objShapePart = objShape

        objSceneHistory = New ICAOCommon.SceneUtils
        objScene = objSceneHistory.GetShapeHistory(objShape)
        objShapes = objScene.Shapes

        ' Deleting from the last index down to 1 keeps the remaining indices valid while items are
        ' removed.
        i = objShapes.Count
        Do While i >= 1
            Dim obj2Delete = objShapes.Item(i)
            If obj2Delete IsNot Nothing Then
                objSceneHistory.DeleteShape(obj2Delete)
            End If
            i -= 1
        Loop
        objSceneHistory = Nothing

        ' CreateComponent reads m_objShapePart, which was set to objShape above.
        CreateComponent()

        m_objShapePart.Page.Update()

        Utils.SetSpringBehavior(m_objShapePart, CLASS_ID)
        ' Also saves all parameters on the shape through SetData.
        Return setBOMInformations(m_objShapePart)
    End Function

    ''' <summary>
    ''' Pushes naming, BOM fields, custom properties, the saved parameters, material and density
    ''' onto objShape. Custom properties on the part are rebuilt from scratch each time, so anything
    ''' not in m_tDCustoms or the three fixed entries is lost. Errors while setting material and
    ''' density are swallowed, so the method returns True once it gets past the custom properties.
    ''' </summary>
    Public Function setBOMInformations(objShape As Object) As Boolean
        Dim objCustoms As IZCustomPropMgr
        Dim objPart As IZPart
        Dim objPartProperty As IZPartProperty
        Dim strTitle As String = ""
        Dim value As String = ""

        m_objShapePart = objShape

        ' The part is named from the part number, or from the description when PartNameUsingDescr
        ' is set; if the chosen string is empty, the current name and link names are left alone.
        Dim strPartName As String = m_strPartNumber
        If m_bSetPartNameUsingDescr Then strPartName = m_strDescr
        If strPartName <> "" Then
            m_objShapePart.name = strPartName
            Dim objLinks = m_objShapePart.Links
            If Not objLinks Is Nothing Then
                ' Each link of the shape gets the same name, so every placement of the part shows
                ' it.
                For lLnkIdx As Integer = 1 To objLinks.Count
                    objLinks.Item(lLnkIdx).Name = strPartName
                Next lLnkIdx
            End If
        End If

        ' Converts the shape to its element interface; m_cIZElement is then used for all BOM and
        ' property calls below.
        m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        objPart = m_cIZElement
        objPart.BOMDescription = m_strDescr
        objPart.BOMPartNumber = m_strPartNumber
        objPart.IncludedInBOM = m_bAddToBOM

        ' 26 slots (0 to 25). Slots 0, 1 and 2 hold wire diameter, coil diameter and material, in
        ' the order they are read back.
        If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)

        ' The For bound is evaluated once, so this removes as many entries as the manager held
        ' when the loop began, always taking the one at index 1.
        objCustoms = m_cIZElement.CustomPropMgr(True)
        For i As Integer = 1 To objCustoms.Count
            objCustoms.RemoveAt(1)
        Next i

        ' The three fixed properties are added first, from the live field values, not from the
        ' array.
        objCustoms.AddCustomProp(My.Resources.CUSTOM_WIREDIAM, m_Dw, True)
        objCustoms.AddCustomProp(My.Resources.CUSTOM_COILDIAM, m_Di, True)
        objCustoms.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)

        ' Overwrite slots 0 to 2 so the array matches the fixed properties just written.
        m_tDCustoms(0).strTitle = My.Resources.CUSTOM_WIREDIAM
        m_tDCustoms(0).strValue = CStr(m_Dw)

        m_tDCustoms(1).strTitle = My.Resources.CUSTOM_COILDIAM
        m_tDCustoms(1).strValue = CStr(m_Di)

        m_tDCustoms(2).strTitle = My.Resources.CUSTOM_MATERIAL
        m_tDCustoms(2).strValue = m_strMaterial

        If Not m_tDCustoms Is Nothing Then
            If m_tDCustoms.Length > 0 Then
                For icount As Integer = 0 To m_tDCustoms.Length - 1
                    If m_tDCustoms(icount).strTitle <> My.Resources.CUSTOM_WIREDIAM And m_tDCustoms(icount).strTitle <> My.Resources.CUSTOM_COILDIAM _
                    And m_tDCustoms(icount).strTitle <> My.Resources.CUSTOM_MATERIAL Then
                        ' Slots whose title matches one of the fixed three are skipped, which
                        ' keeps those properties from being added twice; empty titles or values
                        ' are skipped as well.
                        If (m_tDCustoms(icount).strTitle <> "") And (m_tDCustoms(icount).strValue <> "") Then objCustoms.AddCustomProp(m_tDCustoms(icount).strTitle, m_tDCustoms(icount).strValue, True)
                    End If
                Next icount
            End If
        End If

        ' Parameters are saved into the shape's variable component on every BOM update, so they
        ' always match what was just built.
        SetData(m_objShapePart)

        ' MASS DENSITY
        Try
            objPartProperty = CType(m_cIZElement, IZPartProperty)
            Dim dblDProperty As Double
            ' Keep the part's current density so it can be written back when no positive density
            ' is set.
            dblDProperty = objPartProperty.MassDensity

            Try
                ' The material name is only set when the API reports version 10 or above; Val
                ' reads the leading number of the version string.
                If (Val(m_cIZElement.Application.ApiVersion) >= 10) Then
                    objPartProperty.SetMaterialName(m_strMaterial, False)
                End If
            Catch ex As Exception
            End Try

            If m_dblDensity > 0 Then
                ' Example: a Density of 7.85 is stored as 7850 on the part.
                objPartProperty.MassDensity = m_dblDensity * 1000.0# 'Kg/cu m
            Else
                objPartProperty.MassDensity = dblDProperty
            End If
        Catch ex As Exception
        End Try
        ' Re-applied after the property changes above.
        m_objShapePart.AuthoredState = m_bAuthoredState
        Return True
    End Function

    '' MASS DENSITY
    Private Function GetBOMInformation() As Boolean
        ' Reads the BOM fields, custom properties and material name of m_objShapePart into the
        ' fields. Failures reading custom properties or material are swallowed on their own; a
        ' failure before them makes the function end without Return and so give False.
        Try

            Dim objElement As IZElement
            Dim objCustoms As IZCustomPropMgr
            Dim objPart As IZPart
            Dim objPartProperty As IZPartProperty

            Dim strTitle As String
            Dim value As Object
            Dim bOverRiden As Boolean
            ' Sets m_cIZElement as a side effect, which setBOMInformations and IZElementPart
            ' depend on.
            objElement = Utils.XformShapeToIZElement(m_objShapePart)
            objPart = objElement
            m_cIZElement = objElement
            m_strDescr = objPart.BOMDescription
            m_strPartNumber = objPart.BOMPartNumber
            m_bAddToBOM = objPart.IncludedInBOM


            Try
                objCustoms = objElement.CustomPropMgr(True)
                ' Always starts with 26 empty slots, discarding any earlier array contents.
                ReDim m_tDCustoms(25)

                ' Grows the array when the part has more properties than fit, e.g. 30 properties
                ' give ReDim(35), that is 36 slots.
                If objCustoms.Count > 25 Then ReDim m_tDCustoms(objCustoms.Count + 5)

                ' Properties are read by 0-based index, so slot i holds the i-th property,
                ' including the fixed three wherever they happen to sit.
                For i As Integer = 0 To objCustoms.Count - 1
                    strTitle = ""
                    value = Nothing
                    objCustoms.GetAt(i, strTitle, value)
                    m_tDCustoms(i).strTitle = strTitle
                    m_tDCustoms(i).strValue = Convert.ToString(value)
                Next i
            Catch ex As Exception
            End Try

            Try
                objPartProperty = CType(m_cIZElement, IZPartProperty)
                ' Fills m_strMaterial by reference; bOverRiden is read but not used.
                objPartProperty.GetMaterialName(m_strMaterial, bOverRiden)
            Catch ex As Exception
            End Try

            Return True

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the spring geometry in m_objShapePart from the fields, then sets authoring state,
    ''' color, name suffix and kernel type. Fast mode makes an extruded tube and places the right
    ''' leg at the converted end angle; full mode lofts a helix and places the right leg from the
    ''' height and angle CreateHelix left behind. Legs are only added when LS is positive.
    ''' </summary>
    Private Sub CreateComponent()

        Dim objSolid As Object
        Dim objUnits As ICAOCommon.UnitUtils

        Dim dAlfa As Double
        Dim dAlfaN As Double
        Dim dDw As Double
        Dim dDi As Double
        Dim dLK0 As Double

        Dim dAngH As Double
        Dim strName As String
        Dim objComponents As Object
        Dim objComponent As Object
        Dim objVarGroup As Object

        '.. Set Edit Component Variables Authoring
        objVarGroup = m_objShapePart.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        ' Sets the facet approximation level on the shape's sweep component before any geometry is
        ' added.
        objVarGroup.Variable(DordaTra.EyeSolidComponentVariables.triFacetApproxLevel).Value = 20

        objUnits = New ICAOCommon.UnitUtils

        ' Stored values are read as millimeters or inches and converted to the page's system
        ' length units; the same conversion pattern repeats in each geometry routine.
        If Not m_bIsImperial Then
            dAlfa = objUnits.ConvertUnits(m_objShapePart.page, m_alfa, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dAlfaN = objUnits.ConvertUnits(m_objShapePart.page, m_alfan, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDw = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dAlfa = objUnits.ConvertUnits(m_objShapePart.page, m_alfa, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dAlfaN = objUnits.ConvertUnits(m_objShapePart.page, m_alfan, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDw = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        ' End angle of the coil used to place the right leg in fast mode; for example alfa 90 with
        ' torsion alfan 30 gives 120.
        If m_bApplyTorsion And m_alfan <> m_alfa Then
            dAngH = dAlfa + dAlfaN
        Else
            dAngH = dAlfa
        End If

        If m_bFastMode Then

            ' Fast mode never calls CreateHelix, so m_dLastZ is set explicitly below and
            ' m_dLastAngle is not used.
            CreateSpringBodyFast(m_objShapePart)

            If m_LS > 0 Then

                '.. create left leg
                Dim mult As Integer = 1
                ' The right leg starts at the top of the tube, half a wire diameter below dLK0.
                m_dLastZ = dLK0
                If m_bReverseDir Then mult = -1
                ' Left leg at angle 0 on radius Di/2 + Dw/2, e.g. Di 10 and Dw 2 give radius 6, at
                ' height Dw/2; it extrudes downward unless the direction is reversed.
                CreateLeg(m_objShapePart, dDi / 2 + dDw / 2, 0, dDw / 2, 0, -1 * mult)

                ' Polar to Cartesian for the right leg; 0.017453292519943295 is pi/180, converting
                ' degrees to radians.
                m_dLastY = (dDi / 2 + dDw / 2) * Math.Sin(0.017453292519943295 * dAngH)
                m_dLastX = (dDi / 2 + dDw / 2) * Math.Cos(0.017453292519943295 * dAngH)

                '.. create right leg
                CreateLeg(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ - (dDw / 2), dAngH, 1 * mult)
            End If

        Else
            ' Full mode adds a loft shape to the part's history and resets its anchor and position
            ' to the origin so the helix coordinates are absolute.
            objComponents = m_objShapePart.Components(DordaTra.EyeShapeComponentTypes.triHistory)
            objComponent = objComponents.Item(1)
            objSolid = objComponent.Shapes(DordaTra.EyeShapeTypes.triLoftShape).Add

            Utils.SetShapeAnchorRotation(objSolid, 0, 0, 0, 0)
            Utils.SetShapeRotation(objSolid, 0, 0, 0, 0)
            Utils.SetShapeAnchorPosition(objSolid, 0, 0, 0)
            Utils.SetShapePosition(objSolid, 0, 0, 0)

            ' Fills m_dLastZ and m_dLastAngle, which the right leg below needs.
            CreateSpringBody(objSolid)

            ' Tags the loft itself with CLASS_ID, as well as the whole part.
            Utils.SetSpringBehavior(objSolid, CLASS_ID)
            objSolid.Update()

            If m_LS > 0 Then

                Dim mult As Integer = 1
                If m_bReverseDir Then mult = -1
                ' In full mode the legs sit on radius Di/2 (5 for Di 10), the left one at the
                ' origin height.
                CreateLeg(m_objShapePart, dDi / 2, 0, 0, 0, -1 * mult)

                ' Right leg follows the helix end: e.g. a final angle of 90 puts it at X 0, Y
                ' Di/2, at height m_dLastZ.
                m_dLastY = dDi / 2 * Math.Sin(0.017453292519943295 * m_dLastAngle)
                m_dLastX = dDi / 2 * Math.Cos(0.017453292519943295 * m_dLastAngle)

                CreateLeg(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ, m_dLastAngle, 1 * mult)

            End If
        End If

        'everything ok set the authoring state
        m_objShapePart.AuthoredState = m_bAuthoredState

        ' Name suffix marking a spring with torsion applied; the resource strings are not shown
        ' here.
        strName = My.Resources.SN_ON & My.Resources.SN_TORSION

        If m_bApplyTorsion And m_alfan <> m_alfa Then
            Utils.SetColorToPart(m_objShapePart, RGB(255, 0, 0))
            ' InStr guards against appending the suffix again on each rebuild.
            If InStr(1, m_objShapePart.Name, strName) = 0 Then
                m_objShapePart.Name = m_objShapePart.Name + strName
            End If
        Else
            ' Without torsion the default color is used and any suffix left from an earlier build
            ' is removed.
            Utils.SetColorToPart(m_objShapePart, &HC6D3E6)
            m_objShapePart.Name = Replace(m_objShapePart.Name, strName, "")
        End If

        ' Any value other than ACIS selects Parasolid; GetData reads the kernel back into
        ' m_bUseACIS the same way.
        If m_bUseACIS Then
            m_objShapePart.KernelType = DordaTra.EyeShapeKernelTypes.triACIS
        Else
            m_objShapePart.KernelType = DordaTra.EyeShapeKernelTypes.triParaSolid
        End If

        m_objShapePart.Page.Update()

    End Sub

    ''' <summary>
    ''' Adds the lofted coil to objLoft. It works out the end angle and pitch and hands them to
    ''' CreateHelix with the section circle centred on radius (Di - Dw)/2.
    ''' </summary>
    Private Sub CreateSpringBody(objLoft As Object)

        Dim objUnits As New ICAOCommon.UnitUtils

        Dim dAlfa As Double
        Dim dAlfaN As Double
        Dim dDw As Double
        Dim dDi As Double
        Dim dLK0 As Double
        Dim dLS As Double
        Dim dDB As Double


        If Not m_bIsImperial Then
            dAlfa = objUnits.ConvertUnits(m_objShapePart.page, m_alfa, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dAlfaN = objUnits.ConvertUnits(m_objShapePart.page, m_alfan, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDw = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            ' St, not LS, gives the pitch of the helix.
            dLS = objUnits.ConvertUnits(m_objShapePart.page, m_St, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dAlfa = objUnits.ConvertUnits(m_objShapePart.page, m_alfa, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dAlfaN = objUnits.ConvertUnits(m_objShapePart.page, m_alfan, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDw = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLS = objUnits.ConvertUnits(m_objShapePart.page, m_St, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        ' With torsion applied, the coil turns further by alfan.
        If m_bApplyTorsion And m_alfan <> m_alfa Then
            dAlfa = dAlfa + dAlfaN
        End If

        ' A zero end angle means the coil ends on a whole turn, so one extra 360 degrees is added;
        ' CreateHelix then fills that last turn with 7 sections and closes it at 360.
        If m_alfa = 0 Then dAlfa = dAlfa + 360

        objLoft.Name = "SpringBody"

        ' Keeps neighbouring coils from touching: pitch is at least Dw plus 0.5 percent. For
        ' example Dw 2 and St 2 give a pitch of 2.01; St 3 stays at 3. The test is made on the
        ' stored values and the result is taken from the converted ones.
        If m_St < m_Dw + (m_Dw / 200) Then
            dDB = dDw + (dDw / 200)
        Else
            dDB = dLS
        End If

        ' The helix starts at height 0 and is bounded by LK0 in height.
        CreateHelix(objLoft, (dDi - dDw) / 2, dDw, dDB, 0, dLK0, dAlfa, m_bReverseDir)
    End Sub

    ''' <summary>
    ''' Builds the fast-mode body as a straight extrusion of a ring between radius (Di - Dw)/2 and
    ''' that plus Dw, LK0 high; it returns the extrude shape, which CreateComponent does not use.
    ''' </summary>
    Private Function CreateSpringBodyFast(objParent As Object) As Object

        Dim objPart As Object
        Dim objLoft As Object
        Dim objProfile As Object
        Dim objCrossSectionProfile As Object
        Dim objSolid As Object
        Dim dMajorAxis As Double
        Dim objHelix As Object

        Dim dDW As Double
        Dim dDi As Double
        Dim dLK0 As Double
        Dim objUnits As New ICAOCommon.UnitUtils

        If Not m_bIsImperial Then
            dDW = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        Else
            dDW = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDi = objUnits.ConvertUnits(m_objShapePart.page, m_Di, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dLK0 = objUnits.ConvertUnits(m_objShapePart.page, m_Lk0, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        ' Example: Di 10 and Dw 2 give an inner radius of 4 and an outer radius of 6.
        dMajorAxis = (dDi - dDW) / 2

        objPart = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)

        objLoft = objPart.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add

        objLoft.Name = "SpringBody_Fast"

        Utils.SetShapeAnchorPosition(objLoft, 0, 0, 0)
        ' The size box must be set up before the profile is drawn; its height sets the extrusion
        ' length LK0.
        Utils.InitializeSizebox(objLoft, dMajorAxis * 2, dMajorAxis * 2, dLK0)
        Utils.SetShapePosition(objLoft, 0, 0, 0)

        objCrossSectionProfile = objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)

        objProfile = objCrossSectionProfile.Profile

        ' Two closed paths in one profile, inner and outer circle, so the extrusion is a hollow
        ' tube rather than a solid cylinder.
        objHelix = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objHelix.SetStartPoint(0, 0)
        objHelix.AddEllipse(0, 0, dMajorAxis)

        objHelix = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objHelix.AddEllipse(0, 0, dMajorAxis + dDW)

        objSolid = objLoft.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        ' Edit handles are turned off on the extrusion, and on each leg, so the generated geometry
        ' is not resized directly.
        objSolid.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        objLoft.Update()
        ' Resets the size box after Update so it fits the new geometry.
        objLoft.ResetSizeBox()

        Return objLoft

    End Function


    ''' <summary>
    ''' Lofts a coil through circular sections of diameter dSectionDiameter on radius dRadius. Full
    ''' turns are placed every 45 degrees, then extra sections reach dOffRot and the end profile is
    ''' moved to the exact final angle and height. The final height and angle are stored in m_dLastZ
    ''' and m_dLastAngle. The loft's profile then gets a straight line dHeightMax long from the
    ''' origin. The returned object is never assigned.
    ''' </summary>
    Private Function CreateHelix(ByVal objLoft As Object, ByVal dRadius As Double, ByVal dSectionDiameter As Double, ByVal dPitch As Double, ByVal dHelixZ As Double, _
                            ByVal dHeightMax As Double, ByVal dOffRot As Double, ByVal bReversed As Boolean) As Object
        Dim objHelix As Object = Nothing
        Dim i As Integer
        Dim iSect As Integer
        Dim dScaleZ As Double
        Dim dStepR As Double
        Dim dRot As Double
        Dim dRotValue As Double
        Dim dMultiplier As Double = 1
        Dim dAngoloMassimo As Double
        Dim objChannel As Object
        Dim objPath As Object
        Dim objProfile As Object
        Dim objEndProfile As Object
        Dim objSolid As Object
        Dim objSection As Object
        Dim objCircle As Object
        Dim objComposite As Object
        Dim x As Double
        Dim Y As Double
        Dim dH0 As Double
        Dim dHStep As Double

        Dim nCircles As Integer
        Dim jobj As Integer

        ' Reversed springs turn clockwise: every angular step and the final angle adjustment are
        ' multiplied by -1.
        If bReversed Then dMultiplier = -1

        'Loft-compatible orientation
        dRot = 0
        dRotValue = dRot + dOffRot
        ' Sections are 45 degrees apart, so dAngoloMassimo is 8 sections per full turn in either
        ' direction.
        dStepR = 45 * dMultiplier
        dAngoloMassimo = System.Math.Abs(360.0# / dStepR)
        jobj = 2

        ' Height gained per degree of turn; e.g. pitch 2.01 gives 0.0055833 per degree and dHStep
        ' 0.25125 per 45-degree section.
        dScaleZ = dPitch / 360

        dHStep = System.Math.Abs(dScaleZ * dStepR)
        ' The first inserted section sits one step above the start circle at dHelixZ.
        dH0 = dHelixZ + dHStep

        ' The size box spans the outer diameter of the coil, 2 * radius + section diameter, and
        ' the full height.
        Utils.InitializeSizebox(objLoft, dRadius * 2 + dSectionDiameter, dRadius * 2 + dSectionDiameter, dHeightMax)

        objChannel = objLoft.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)
        ' Start profile at angle 0 and height dHelixZ; it becomes section 1 of the loft.
        objProfile = objChannel.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add
        objPath = objProfile.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add

        Y = dRadius * Math.Sin(0.017453292519943295 * dRot)
        x = dRadius * Math.Cos(0.017453292519943295 * dRot)
        drawCircle(objProfile, x, Y, dHelixZ, dSectionDiameter, dRot)

        ' End profile is drawn at dHeightMax and angle dRotValue, then moved by setProfilePosition
        ' once the real final height is known.
        objEndProfile = objChannel.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Add
        objPath = objEndProfile.Components(DordaTra.EyeShapeComponentTypes.triLoftSection).Add
        Y = dRadius * Math.Sin(0.017453292519943295 * dRotValue)
        x = dRadius * Math.Cos(0.017453292519943295 * dRotValue)
        drawCircle(objEndProfile, x, Y, dHeightMax, dSectionDiameter, dRotValue)

        objSolid = objLoft.Components(DordaTra.EyeShapeComponentTypes.triLoft).Item(1)

        ' Whole turns to build; assigning the quotient to an Integer rounds it, e.g. 20 / 2.01 =
        ' 9.95 becomes 10, and the loop then builds 9 turns (72 sections) because the last turn is
        ' covered by the fill below.
        nCircles = dHeightMax / dPitch
        For i = 1 To nCircles - 1
            For iSect = 1 To dAngoloMassimo

                dRot = dRot + dStepR

                Y = dRadius * Math.Sin(0.017453292519943295 * dRot)
                x = dRadius * Math.Cos(0.017453292519943295 * dRot)

                ' Sections are inserted at increasing positions starting at 2; jobj ends equal to
                ' the total number of sections including start and end.
                objSection = objSolid.InsertSection(jobj)
                drawCircle(objSection, x, Y, dH0, dSectionDiameter, dRot)

                jobj = jobj + 1
                dH0 = dH0 + dHStep

            Next

        Next

        '.. Fill the rest...

        Dim dHRest As Double

        Dim iCalc As Integer

        iCalc = 0
        ' When the end angle is an exact multiple of 45, one section fewer is inserted, because
        ' the end profile itself lands on that angle.
        If (dRotValue Mod 45) = 0 Then iCalc = 1

        ' The angle restarts at 0, which is equivalent after whole turns of 360 degrees.
        dRot = 0

        ' Example: dRotValue 90 gives Int(2) - 1 = 1 section at 45 degrees; dRotValue 100 gives 2
        ' sections, at 45 and 90.
        For iSect = 1 To (Int(dRotValue / 45)) - iCalc

            dRot = dRot + dStepR

            Y = dRadius * Math.Sin(0.017453292519943295 * dRot)
            x = dRadius * Math.Cos(0.017453292519943295 * dRot)

            objSection = objSolid.InsertSection(jobj)
            drawCircle(objSection, x, Y, dH0, dSectionDiameter, dRot)

            jobj = jobj + 1
            dH0 = dH0 + dHStep

        Next

        ' Remaining angle from the last section to the end: 90 - 45 = 45, or 100 - 90 = 10.
        dHRest = System.Math.Abs(dRotValue - System.Math.Abs(dRot))

        '.. position last section
        dH0 = dH0 - dHStep
        ' dH0 is one step ahead after the loop, so it is stepped back and raised only by the
        ' remaining angle. Example: pitch 2.01, 72 + 1 sections give a last section at 18.34125;
        ' adding 45 * 0.0055833 puts the end at 18.5925.
        dH0 = dH0 + (dScaleZ * dHRest)
        ' Reversed springs subtract the remaining angle, e.g. -45 - 45 gives a final angle of -90.
        dRot = dRot + (dHRest * dMultiplier)

        Y = dRadius * Math.Sin(0.017453292519943295 * dRot)
        x = dRadius * Math.Cos(0.017453292519943295 * dRot)

        setProfilePosition(objEndProfile, x, Y, dH0, dRot)

        ' Read by CreateComponent to place the right leg; in the example these become 18.5925 and
        ' 90.
        m_dLastZ = dH0
        m_dLastAngle = dRot

        ' Each section gets its own match point index so the loft joins them in order.
        For j As Integer = 1 To jobj

            objSection = objChannel.Shapes.Item(j)
            objCircle = objSection.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(1)
            objCircle.SetMatchPoint(j, 1)

        Next

        ' Reuses the loft's existing profile component if there is one, otherwise adds one.
        If objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then
            objComposite = objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        Else
            objComposite = objLoft.Components(DordaTra.EyeShapeComponentTypes.triProfile).Add
        End If

        objSection = objComposite.Profile
        objCircle = objSection.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objCircle.SetStartPoint(0, 0)
        ' Straight line from the origin up to dHeightMax in the loft's profile.
        objCircle.AddLineTo(0, dHeightMax)

        Return objHelix

    End Function


    ''' <summary>
    ''' Positions objProfile at (x, Y, Z) and adds a closed circle of diameter SDiam centred on the
    ''' profile origin. The orientation combines a quarter-turn about axis 1 with a turn of angle
    ''' about axis 3, applied as a single axis-angle rotation, so the circle turns with its position
    ''' around the coil.
    ''' </summary>
    Private Sub drawCircle(objProfile As Object, x As Double, Y As Double, Z As Double, SDiam As Double, angle As Double)

        Dim objCircle As Object

        Dim photo_matrix As New ICAOCommon.ICMatrix4d
        Dim photo2_matrix As New ICAOCommon.ICMatrix4d
        photo_matrix.SetRotation(1, 90, False)
        photo2_matrix.SetRotation(3, angle, False)
        photo_matrix.MultiplySelfByMatrix(photo2_matrix)

        Dim ang As Double, dx As Double, Dy As Double, dz As Double

        ' The shape API takes rotations as axis and angle, so the combined matrix is converted to
        ' that form.
        photo_matrix.GetAxisAndAngle(dx, Dy, dz, ang)

        Utils.SetShapeRotation(objProfile, dx, Dy, dz, ang)
        Utils.SetShapePosition(objProfile, x, Y, Z)

        objCircle = objProfile.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        ' Starting the path on the circle at radius SDiam/2 before adding the ellipse gives one
        ' closed loop.
        objCircle.SetStartPoint(SDiam / 2, 0)
        objCircle.AddEllipse(0, 0, SDiam / 2)
        objCircle.Closed = True


    End Sub

    ''' <summary>
    ''' Applies the same orientation recipe as drawCircle to an existing profile and moves it,
    ''' without adding a path; CreateHelix uses it to move the end profile to its final position.
    ''' </summary>
    Private Sub setProfilePosition(objProfile As Object, x As Double, Y As Double, Z As Double, angle As Double)

        Dim photo_matrix As New ICAOCommon.ICMatrix4d
        Dim photo2_matrix As New ICAOCommon.ICMatrix4d
        photo_matrix.SetRotation(1, 90, False)
        photo2_matrix.SetRotation(3, angle, False)
        photo_matrix.MultiplySelfByMatrix(photo2_matrix)

        Dim ang As Double, dx As Double, Dy As Double, dz As Double

        photo_matrix.GetAxisAndAngle(dx, Dy, dz, ang)
        Utils.SetShapeRotation(objProfile, dx, Dy, dz, ang)
        Utils.SetShapePosition(objProfile, x, Y, Z)

    End Sub

    ''' <summary>
    ''' Adds one straight leg to objParent's history: an extrusion of a circle with the wire
    ''' diameter, starting at (dX, dY, dZ) and LS long. iDir is +1 or -1 and sets the side the
    ''' extrusion goes to through the sign of the size box height.
    ''' </summary>
    Private Function CreateLeg(ByVal objParent As Object, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, _
                               ByVal dAngle As Double, iDir As Integer) As Object

        Dim photo_matrix As New ICAOCommon.ICMatrix4d
        Dim photo2_matrix As New ICAOCommon.ICMatrix4d
        Dim objExtruder As Object
        Dim objLeg As Object
        Dim objLegCirc As Object
        Dim objCircle As Object
        Dim dISize_X As Double
        Dim dISize_Y As Double
        Dim dISize_Z As Double
        Dim dMetricLS As Double
        Dim objComposite As Object
        Dim objSolid As Object
        Dim objUnits As ICAOCommon.UnitUtils

        ' Legs are added to the part's history next to the coil body, not inside it.
        objExtruder = objParent.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        objLeg = objExtruder.Shapes(DordaTra.EyeShapeTypes.triExtrudeShape).Add
        objLeg.Name = "Leg"

        objUnits = New ICAOCommon.UnitUtils

        If Not m_bIsImperial Then
            dISize_X = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dMetricLS = objUnits.ConvertUnits(m_objShapePart.page, m_LS, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dISize_X = objUnits.ConvertUnits(m_objShapePart.page, m_Dw, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dMetricLS = objUnits.ConvertUnits(m_objShapePart.page, m_LS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        End If

        dISize_Y = dISize_X
        ' For example LS 15 with iDir -1 gives a size box height of -15.
        dISize_Z = dMetricLS * iDir

        Utils.SetShapeAnchorPosition(objLeg, 0, 0, 0)
        ' Size box first, then position, the same order used for the fast body.
        Utils.InitializeSizebox(objLeg, dISize_X, dISize_Y, dISize_Z)
        Utils.SetShapePosition(objLeg, dX, dY, dZ)

        objComposite = objLeg.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
        objLegCirc = objComposite.Profile

        ' Same orientation recipe as drawCircle, turned by dAngle, so the leg profile is aligned
        ' with the coil section at that angle.
        photo_matrix.SetRotation(1, 90, False)
        photo2_matrix.SetRotation(3, dAngle, False)
        photo_matrix.MultiplySelfByMatrix(photo2_matrix)

        Dim ang As Double, x As Double, Y As Double, z As Double

        photo_matrix.GetAxisAndAngle(x, Y, z, ang)
        Utils.SetShapeRotation(objLegCirc, x, Y, z, ang)

        objCircle = objLegCirc.Components(DordaTra.EyeShapeComponentTypes.triPath).Add
        objCircle.SetStartPoint(0, 0)
        ' Leg cross-section radius is half the converted wire diameter.
        objCircle.AddEllipse(0, 0, dISize_X / 2)

        objSolid = objLeg.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        objSolid.Variable(DordaTra.EyeSolidComponentVariables.triActivatedEditHandles).Value = DordaTra.EyeActivatedEditHandles.triNoEditHandles

        objLeg.Update()
        objLeg.ResetSizeBox()

        Return objLeg

    End Function

    ''' <summary>
    ''' Saves every parameter GetData needs into the shape's first variable component, creating one
    ''' if the shape has none. The layout is shared with GetData and must stay index for index the
    ''' same.
    ''' </summary>
    Public Sub SetData(objShape As Object)

        Dim ObjCompo As Object
        Dim objCVar As Object

        '.. Check if we are removing components
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            ObjCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            ObjCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' Name slots 0 and 1 hold fixed identifiers; slot 2 holds the design code, the only name
        ' slot GetData reads back.
        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 0)
        objCVar.Value = "IronPRO"

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 1)
        objCVar.Value = "ProSprings.SpringTorsion"

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 2)
        objCVar.Value = m_strDesCode

        ' Number slots: 1 Dw, 2 Di, 3 De, 4 St, 5 Lk0, 6 LS, 7 alfa, 10 to 12 F1, F2, Fn, 15 to 17
        ' alfa1, alfa2, alfan, 20 to 22 M1, M2, Mn, 30 fast mode, 31 reverse direction, 33 apply
        ' torsion, 34 auto part number and 50 imperial.
        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1)
        objCVar.Value = m_Dw

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2)
        objCVar.Value = m_Di

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3)
        objCVar.Value = m_De

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4)
        objCVar.Value = m_St

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5)
        objCVar.Value = m_Lk0

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6)
        objCVar.Value = m_LS

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7)
        objCVar.Value = m_alfa

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10)
        objCVar.Value = m_F1

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11)
        objCVar.Value = m_F2

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12)
        objCVar.Value = m_Fn

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15)
        objCVar.Value = m_alfa1

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16)
        objCVar.Value = m_alfa2

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17)
        objCVar.Value = m_alfan

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20)
        objCVar.Value = m_M1

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21)
        objCVar.Value = m_M2

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22)
        objCVar.Value = m_Mn

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30)
        ' CInt(True) is -1 and CInt(False) is 0; GetData turns any nonzero value back into True.
        objCVar.Value = CInt(m_bFastMode)

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 31)
        objCVar.Value = CInt(m_bReverseDir)

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 33)
        objCVar.Value = CInt(m_bApplyTorsion)

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34)
        objCVar.Value = m_iAutoPartNumber

        objCVar = ObjCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50)
        objCVar.Value = CInt(m_bIsImperial)

    End Sub

    ''' <summary>
    ''' Restores the fields from the shape's first variable component, plus authoring state and
    ''' kernel type. If the shape has no variable component nothing is read and every field keeps
    ''' its current value.
    ''' </summary>
    Public Sub GetData(objShape As Object)
        Dim objCompo As Object

        '.. Check if we are removing components
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            ' Reads the same slot indexes SetData writes.
            objCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            m_strDesCode = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value
            m_Dw = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value
            m_Di = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            ' De is read directly, not recomputed, so it holds exactly what was saved.
            m_De = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
            m_St = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
            m_Lk0 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
            m_LS = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
            m_alfa = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value
            m_F1 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
            m_F2 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
            m_Fn = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value
            m_alfa1 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 15).Value
            m_alfa2 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value
            m_alfan = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 17).Value
            m_M1 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value
            m_M2 = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).Value
            m_Mn = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).Value
            ' Stored -1 or 0 values become Booleans through implicit conversion, nonzero meaning
            ' True.
            m_bFastMode = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 30).Value
            m_bReverseDir = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 31).Value
            m_bApplyTorsion = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 33).Value
            m_iAutoPartNumber = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 34).Value
            m_bIsImperial = objCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value

            ' The authoring state is taken from the shape itself, not from the variable component.
            m_bAuthoredState = objShape.AuthoredState

            ' Any kernel other than ACIS is loaded as Parasolid, matching how CreateComponent
            ' writes it.
            If (objShape.KernelType = DordaTra.EyeShapeKernelTypes.triACIS) Then
                m_bUseACIS = True
            Else
                m_bUseACIS = False
            End If
        End If
    End Sub

End Class
End Namespace
