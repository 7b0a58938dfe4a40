Imports System.Runtime.InteropServices
Imports DordaTra
Imports DordaTra.EyeShapeTypes
Imports DordaTra.EyeSolidComponentVariables
Imports DordaTra.EyeVariableComponentVariables
Imports DordaTra.EyeShapeComponentTypes
Imports DordaTra.EyeShapeOperationTypes
Imports DordaTra.EyePositionAndAnchorComponentVariables
Imports DordaTra.EyeShapeKernelTypes
Imports ICAOCommon.UnitUtils.ICUnit
Imports ICAOCommon


Namespace PROSprings
''' <summary>
''' This COM component builds an extension spring part with end loops. Lengths are in millimeters,
''' or inches when IsImperial is set, and are converted to meters for geometry. The parameters
''' persist in the part through SetData and GetData.
''' </summary>
<ProgId("PROSpring.SpringExtension"), Guid("8726FA11-85B6-4FC4-BBD1-718FEBF0D2F9"), _
      ClassInterface(ClassInterfaceType.None)> Public Class SpringExtension
  ' Boolean: deve o prodotto essere creato nella modalita' parametrica oppure statica?
  Private m_bAuthoredState As Boolean
  ' Boolean: la molla deve avviarsi da DESTRA oppure da SINISTRA?
  Private m_bReverseDir As Boolean

  Private m_Dw As Double               'MM Diametro filo
  Private m_D As Double                'MM Diametro di avvolgimento
  Private m_De As Double               'MM Diametro esterno
  Private m_F0 As Double               'N Carico iniziale @ lunghezza di inizio taratura
  Private m_F1 As Double            'N Carico in compressione @ lunghezza intermedia 1
  Private m_F2 As Double               'N Carico in compressione @ lunghezza intermedia 2
  Private m_Fn As Double               'N Carico in compressione @ lunghezza massima	F1 > F2 > Fn


  Private m_Lh As Double               'MM Lunghezza Testata
  Private m_Lk As Double               'MM Lunghezza Molla chiusa
  Private m_L0 As Double               'MM Lunghezza  Molla a riposo
  Private m_L1 As Double             'MM Lunghezza  per la taratura 1
  Private m_L2 As Double               'MM Lunghezza  per la taratura 2
  Private m_Ln As Double             			'MM Lunghezza Massima retro testata

  Private m_m As Double
  Private m_n As Double
  Private m_nt As Double
  Private m_R As Double

  Private m_S1 As Double               'MM Corsa prima	misurazione
  Private m_S2 As Double               'MM Corsa seconda	misurazione
  Private m_Sh As Double
  Private m_Sn As Double               'MM Corsa massima
  ' Double: offset Rotation of the spring
  Private m_Oest As Double

  ' Boolean: effettuare la costruzione rapida con cilindro ellittico oppure con la definizione del profilo filo? (PREMESSO CHE non funzionano le svolte sul cilindro)
  Private m_bFastMode As Boolean
  ' Boolean: deve la molla essere senza fine? (Loop)
  Private m_bEndLess As Boolean
  Private m_bApplyExtension As Boolean
  Private m_bUseACIS As Boolean
  ' Long: come viene gestito il selettore delle vistività
  Private m_lIDType As Long
  ' Double: come viene gestito il
  Private m_dblDensity As Double
  ' String: codice prodotto
  Private m_strCode As String
  ' String: descrizione del prodotto
  Private m_strDescr As String
  ' String: descrizione del materiale
  Private m_strMaterial As String

  ' Long: ID of component that contain all SprigComponent
  Private m_lngCompID As Long

  '--------------------------------------------------
  ' Campi per BOM
  Private m_strPartNumber As String
  Private m_strDesCode As String
  Private m_strDataFile As String
  Private m_bAddToBOM As Boolean
  Private m_bUsePNPrefix As Boolean
  Private m_strPNPrefix As String
  Private m_iAutoPartNumber As Integer
  Private m_bSetPartNameUsingDescr As Boolean

  Private m_tDCustoms() As tCustomData

  ' Object: Riferimento arbitrario al PartObj creato da metodo CREATE
  ' o PARTCREATE
  Private m_objShapePart As Object
  ' Riferimento all'oggetto ICApiIronCAD.IZElement
  Private m_cIZElement As interop.ICApiIronCAD.IZElement

  Private m_dLastX As Double
  Private m_dLastY As Double
  Private m_dLastZ As Double
  Private m_dLastAngle As Double
  Private m_dFirstAngle As Double
  Private m_bIsImperial As Boolean

  ''' <summary>
  ''' This must match the Guid attribute on the class, because it tags the built shapes with
  ''' SetSpringBehavior.
  ''' </summary>
  Private Const CLASS_ID = "{8726FA11-85B6-4FC4-BBD1-718FEBF0D2F9}"

  ' Costruttore predefinito
  Public Sub New()
    ' Nulla da fare
  End Sub

  ' Inizializza un oggetto CSPRING a partire da un oggetto [shape] esistente
  Public Sub New(ByVal objShapePart As Object)
    ' GetData must run first, because GetBOMInformation reads from the shape stored here.
    m_objShapePart = objShapePart
    GetData(m_objShapePart)

    Call GetBOMInformation()
  End Sub
  '////////////////////////////////////////////////////////////////////////////////
  '          $$$$$$$$\                                                             
  '          $$  _____|                                                            
  '          $$ |    $$\   $$\ $$\($$\ $$\  $$$$$$\  $$$$$$$\                      
  '          $$$$$\  \$$\ $$  |$$ ($$ ($$ |$$  __$$\ $$  __$$\                    
  '          $$  __|  \$$$$  / $$ | $$ | $$ |$$ /  $$ |$$ |  $$ |                   
  '          $$ |$$\  $$  $$<  $$ | $$ | $$ |$$ |  $$ |$$ |  $$ |                   
  '          $$$$$$$$\$$  /\$$\$$$$$\$$$$$ |$$$$$$$  |$$ |  $$ |                   
  '          \________\__/  \__\_____\_____|$$  ____/ \__|  \__|                   
  '                                         $$ |                                   
  '                                          $$ |                                  
  '                                          \__|                                  
  '////////////////////////////////////////////////////////////////////////////////
  Public Property IsImperial() As Boolean
    Get
      IsImperial = m_bIsImperial
    End Get
    Set(ByVal Value As Boolean)
      m_bIsImperial = Value
    End Set

  End Property
  ' Get/Set Boolean: effettuare la costruzione rapida con cilindro ellittico 
  ' oppure con la definizione del profilo filo
  Public Property UseACIS() As Boolean
    Get
      UseACIS = m_bUseACIS
    End Get
    Set(ByVal Value As Boolean)
      m_bUseACIS = Value
    End Set
  End Property
  ' Get/Set Boolean: La molla deve partire da destra oppure da sinistra?
  Public Property LeftDirection() As Boolean
    Get
      LeftDirection = m_bReverseDir
    End Get
    Set(ByVal Value As Boolean)
      m_bReverseDir = Value
    End Set
  End Property
  ' Get/Set Boolean: La molla deve essere infinita (senza reale inizio)
  Public Property Endless() As Boolean
    Get
      Endless = m_bEndLess
    End Get
    Set(ByVal Value As Boolean)
      m_bEndLess = Value
    End Set
  End Property

  Public Property ApplyExtension() As Boolean
    Get
      ApplyExtension = m_bApplyExtension
    End Get
    Set(ByVal Value As Boolean)
      m_bApplyExtension = Value
    End Set
  End Property
  ' Diametro filo (mm)
  Public Property dW() As Double
    Get
      dW = m_Dw
    End Get
    Set(ByVal Value As Double)
      m_Dw = Value
      ' The outside diameter is kept equal to D + Dw whenever either input changes.
      m_De = m_D + m_Dw
    End Set
  End Property

  ' Diametro di avvolgimento (mm)
  Public Property D() As Double
    Get
      D = m_D
    End Get
    Set(ByVal Value As Double)
      m_D = Value
      m_De = m_D + m_Dw
    End Set
  End Property

  ' Diametro esterno (mm)
  Public Property De() As Double
    Get
      ' An unset outside diameter is derived as D + Dw. For example, 12 + 2 gives 14.
      If (m_De <= 0) Then
        m_De = m_D + m_Dw
      End If
      De = m_De
    End Get
    Set(ByVal Value As Double)
      m_De = Value
      ' Setting the outside diameter moves the coil diameter instead, keeping D = De − Dw.
      m_D = m_De - m_Dw
    End Set
  End Property

  ' Carico iniziale a lunghezza di inizio taratura (N)
  Public Property F0() As Double
    Get
      F0 = m_F0
    End Get
    Set(ByVal Value As Double)
      m_F0 = Value
    End Set
  End Property

  ' Carico a lunghezza intermedia 1 (N)
  Public Property F1() As Double
    Get
      F1 = m_F1
    End Get
    Set(ByVal Value As Double)
      m_F1 = Value
    End Set
  End Property

  ' Carico a lunghezza intermedia 2 (N)
  Public Property F2() As Double
    Get
      F2 = m_F2
    End Get
    Set(ByVal Value As Double)
      m_F2 = Value
    End Set
  End Property

  ' Carico a lunghezza massima (N)
  Public Property Fn() As Double
    Get
      Fn = m_Fn
    End Get
    Set(ByVal Value As Double)
      m_Fn = Value
    End Set
  End Property

  ' Lunghezza a riposo (mm)
  Public Property L0() As Double
    Get
      ' An unset L0 (zero or less) is derived from the closed length plus two heads and stored
      ' back in the field. For example, Lk = 80 and Lh = 10 give 100.
      If (m_L0 <= 0) Then
        m_L0 = m_Lk + m_Lh * 2
      End If
      Return m_L0
    End Get
    Set(ByVal Value As Double)
      Dim dblVal As Double

      ' Zero or negative lengths are ignored, leaving L0, Lh and Lk as they were.
      If Value > 0 Then
        m_L0 = Value
        ' The remaining body length is L0 minus both heads. When it is shorter than one head, the
        ' head is shrunk: for example, Lh = 10 and L0 = 15 give −5, then Lh = (10 − 2.5) / 2 =
        ' 3.75 and Lk = 7.5. When it is not shorter, only Lk changes: L0 = 100 and Lh = 10 give Lk
        ' = 80.
        dblVal = Math.Round(m_L0 - (m_Lh * 2), 3)
        If dblVal < m_Lh Then
          m_Lh += (dblVal / 2)
          m_Lh /= 2
        ElseIf dblVal = 0 Then
          m_Lh /= 2
        End If
        ' Lk is always recomputed so that L0 = Lk + 2·Lh holds after any accepted set.
        m_Lk = Math.Round(m_L0 - (m_Lh * 2), 3)
      End If
    End Set
  End Property


  ' Lunghezza intermedia 1 (mm)
  Public Property L1() As Double
    Get
      L1 = m_L1
    End Get
    Set(ByVal Value As Double)
      ' L1 is accepted only above L0, and the stroke is taken from it. For example, L0 = 50 and L1
      ' = 70 give S1 = 20. Smaller values are ignored without error.
      If Value > m_L0 Then
        m_L1 = Value
        m_S1 = m_L1 - m_L0
      End If
    End Set
  End Property

  ' Lunghezza intermedia 2 (mm)
  Public Property L2() As Double
    Get
      L2 = m_L2
    End Get
    Set(ByVal Value As Double)
      If Value > m_L0 Then
        m_L2 = Value
        m_S2 = m_L2 - m_L0
      End If
    End Set
  End Property


  ' Lunghezza massima (mm)
  Public Property Ln() As Double
    Get

      ' An unset Ln falls back to L0 and is stored, so the maximum stroke then reads as a spring
      ' at rest.
      If (m_Ln <= 0) Then
        m_Ln = m_L0
      End If
      Return m_Ln
    End Get
    Set(ByVal Value As Double)
      ' Unlike L1 and L2, Ln may equal L0, which gives a zero maximum stroke.
      If Value >= m_L0 Then
        m_Ln = Value
        m_Sn = m_Ln - m_L0
      End If
    End Set
  End Property

  Public Property Lk() As Double
    Get
      Lk = m_Lk
    End Get
    Set(ByVal Value As Double)
      m_Lk = Value
      ' Changing the closed length or head length resets L0 to keep L0 = Lk + 2·Lh.
      m_L0 = m_Lk + m_Lh * 2
    End Set
  End Property

  Public Property Lh() As Double
    Get
      Lh = m_Lh
    End Get
    Set(ByVal Value As Double)
      m_Lh = Value
      m_L0 = m_Lk + m_Lh * 2
    End Set
  End Property

  Public Property n() As Double
    Get
      n = m_n
    End Get
    Set(ByVal Value As Double)
      m_n = Value
    End Set
  End Property


  Public Property nt() As Double
    Get
      nt = m_nt
    End Get
    Set(ByVal Value As Double)
      m_nt = Value
    End Set
  End Property

  Public Property R() As Double
    Get
      R = m_R
    End Get
    Set(ByVal Value As Double)
      m_R = Value
    End Set
  End Property

  Public Property m() As Double
    Get
      m = m_m
    End Get
    Set(ByVal Value As Double)
      ' The spiral delta is clamped to half the head length. For example, Lh = 6 and a request of
      ' 5 store 3.
      If Value > (m_Lh / 2) Then
        Value = (m_Lh / 2)
      End If
      m_m = Value
    End Set
  End Property


  ' Corsa alla prima misurazione (mm)
  Public Property S1() As Double
    Get
      S1 = m_S1
    End Get
    Set(ByVal Value As Double)
      If Value > 0 Then
        m_S1 = Value
        m_L1 = m_L0 + m_S1
      End If
    End Set
  End Property

  ' Corsa alla seconda misurazione (mm)
  Public Property S2() As Double
    Get
      S2 = m_S2
    End Get
    Set(ByVal Value As Double)
      If Value > 0 Then
        m_S2 = Value
        m_L2 = m_L0 + m_S2
      End If
    End Set
  End Property
  Public Property Sh() As Double
    Get
      Sh = m_Sh
    End Get
    Set(ByVal Value As Double)
      m_Sh = Value
    End Set
  End Property
  ' Corsa massima (mm)
  Public Property Sn() As Double
    Get
      Sn = m_Sn
    End Get
    Set(ByVal Value As Double)
      If Value >= 0 Then
        m_Sn = Value
        m_Ln = m_L0 + m_Sn
      End If
    End Set
  End Property

  ' Offset di Rotazione
  Public Property Oest() As Double
    Get
      Oest = m_Oest
    End Get
    Set(ByVal Value As Double)
      m_Oest = Value
    End Set
  End Property


  ' Effettuare la costruzione parametrica statica oppure cinematica?
  Public Property FastMode() As Boolean
    Get
      FastMode = m_bFastMode
    End Get
    Set(ByVal Value As Boolean)
      m_bFastMode = Value
    End Set
  End Property

  ' Deve o riproduzione rappresentare la reale posizione che occupa la molla?
  Public Property AuthoredState() As Boolean
    Get
      AuthoredState = m_bAuthoredState
    End Get
    Set(ByVal Value As Boolean)
      m_bAuthoredState = Value
    End Set
  End Property

  ' Dare giusta densizta
  Public Property Density() As Double
    Get
      Density = m_dblDensity
    End Get
    Set(ByVal Value As Double)
      ' Zero or negative densities are ignored, so the previous value stays.
      If Value > 0 Then
        m_dblDensity = Value
      End If
    End Set
  End Property

  ' Deve il partname usare la descrizione
  Public Property PartNameUsingDescr() As Boolean
    Get
      PartNameUsingDescr = m_bSetPartNameUsingDescr
    End Get
    Set(ByVal Value As Boolean)
      m_bSetPartNameUsingDescr = Value
    End Set
  End Property
  ' OBJECT shape, readonly
  Public ReadOnly Property ShapePart() As Object
  Get
    ShapePart = m_objShapePart
  End Get
  End Property

  ' IZElement, readonly
  Public ReadOnly Property IZElementPart() As Object
  Get
    IZElementPart = m_cIZElement
  End Get
  End Property
  ' Get/Set Long: Id of the component that will be contain all spring sub-components
  Public Property CompUniqueID() As Long
  Get
    CompUniqueID = m_lngCompID
  End Get
  Set(ByVal Value As Long)
    m_lngCompID = Value
  End Set
  End Property
  ' Get/Set Long: Come viene gestito il selettore della visibilita'.
  Public Property IDTypeComponent() As Double
  Get
    IDTypeComponent = m_lIDType
  End Get
  Set(ByVal Value As Double)
    m_lIDType = Value
  End Set
  End Property
  '******************************************************************************
  '                       BOM FUNCTION
  '******************************************************************************
  Public Property FileData() As String
  Get
    FileData = m_strDataFile
  End Get
  Set(ByVal value As String)
    m_strDataFile = value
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


  Public Property PartNumberAuto() As Integer
  Get
    PartNumberAuto = m_iAutoPartNumber
  End Get
  Set(ByVal Value As Integer)
    m_iAutoPartNumber = Value
  End Set
  End Property

  Public Property CustomData() As tCustomData()
  Get
    CustomData = m_tDCustoms
  End Get
  Set(ByVal Value As tCustomData())
    m_tDCustoms = Value
  End Set
  End Property

  Public Sub DblClick(ByVal objPart As Object, ByVal x As Long, ByVal Y As Long)
    ' Determiniamo il proprietario
    Dim hParent As Integer
    ' variabili per la verifica della licenza
    Dim l As Long, pl As Long
    ' stringa vuota == verifica della licenza quotidiana
    Dim licenseLvl As String = ""
    Dim bAllowedExecution As Boolean = False
    Dim objOpenDialogs As New IPROGetICOpenDialogs.GetICOpenWindows
    l = 0
    pl = 0
    '
    ' verifica se la licenza è valida prima di permettere l'esecuzione del comando
    '
    Const LICENSE_FLOAT As Long = 15061985

    Dim lic As New IPROMain.IPROLic

    Dim licType As IPROMain.IPROLic.LicenseAddinType
    Dim ZApiApp As interop.ICApiIronCAD.IZBaseApp
    ZApiApp = Nothing

    Try
      ZApiApp = objPart.application.ZIronCADApp
    Catch ex As Exception

    End Try

    Try
      If ZApiApp Is Nothing Then
        ZApiApp = objPart.application.ZInovateApp
      End If
    Catch ex As Exception

    End Try

    hParent = ZApiApp.GetProcessID()
    ' Nothing opens while any dialog of this process is still open, which prevents a second editor
    ' from stacking up.
    If Not objOpenDialogs.AreAllDialogsClosed(hParent) Then
      Exit Sub
    End If

Try
    ' The add-in build accepts a dongle or floating license. The standalone build accepts only
    ' when the license file check returns the expected value.
    If lic.IsIronCADAddinVersion Then
      lic.SilentMode = False
      licType = lic.VerifyIronCADAddInLicense(ZApiApp) ' calling must return Dongle_Full AND licenseLevel not used
      If licType = ipromain.iprolic.LicenseAddinType.Full Then
        bAllowedExecution = True
      End If
      If licType = ipromain.iprolic.LicenseAddinType.Network Then
        bAllowedExecution = True
      End If
    Else
      lic.SilentMode = False
      l = lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", licenseLvl, pl)
      If (l - pl) <> LICENSE_FLOAT Then
        bAllowedExecution = False
      Else
        bAllowedExecution = True
      End If
    End If
    If Not bAllowedExecution Then
      Exit Sub
    End If


    m_objShapePart = objPart
    Dim odlgSprings As dlgSprings
    odlgSprings = New dlgSprings

    ' hParent is reused to hold the application window handle, so the dialog is shown owned by the
    ' main window.
    hParent = objPart.application.hwnd
    Dim win As New Win32HWNDWrapper(hParent)

    odlgSprings.OnEdit = True
    odlgSprings.PartToEdit = objPart

    odlgSprings.Show(win)
Catch IronError As [Shared].IronException
End Try
  End Sub

  ''' <summary>
  ''' A new part is added to the parent's shape history and then filled by CreateInPart.
  ''' </summary>
  Public Function Create(ByVal objParent As Object) As Object
    Dim oSU As New ICAOCommon.SceneUtils

    Dim objHistory As Object
    objHistory = oSU.GetShapeHistory(objParent)
    m_objShapePart = objHistory.Shapes(EyeShapeTypes.triCompoundShape).Add
    Call CreateInPart(m_objShapePart)
    oSU = Nothing
    Create = m_objShapePart
  End Function

  Public Function CreateInPart(ByRef objShape As Object) As Boolean

    Dim objParent As Object
    Dim objTheShapes As Object
    Dim objShapeToDelete As Object
    Dim iCount As Integer

    Utils.ResetShapeBehavior(objShape)
    m_objShapePart = objShape
    Dim suTemp As Object = New ICAOCommon.SceneUtils
    objParent = suTemp.GetShapeHistory(objShape)
    objTheShapes = objParent.Shapes
    iCount = objTheShapes.Count
    ' Shapes are deleted from last to first so the remaining indices stay valid.
    For i As Integer = iCount To 1 Step -1
      objShapeToDelete = objTheShapes.Item(i)
      If Not objShapeToDelete Is Nothing Then
        suTemp.DeleteShape(objShapeToDelete)
      End If
    Next
    suTemp = Nothing

    Call CreateComponent()

    ' The page is updated before the spring behavior and BOM data are written to the finished
    ' part.
    m_objShapePart.Page.Update()
    Utils.SetSpringBehavior(m_objShapePart, CLASS_ID)

    Return setBOMInformations(m_objShapePart)
  End Function
  
  Function setBOMInformations(ByVal objShape As Object) As Boolean
    Dim iter As Integer
    Dim objShapeToChange As Object
    Dim dblOriginalDensity As Double
    Dim sPartName As String
    Dim objPart As interop.ICApiIronCAD.IZPart
    Dim objPartProp As interop.ICApiIronCAD.IZPartProperty
    Dim objCustomProps As interop.ICApiIronCAD.IZCustomPropMgr
    Dim IsCONST As Boolean
    m_objShapePart = objShape

    sPartName = m_strPartNumber
    ' The description replaces the part number as the name when that option is on. An empty result
    ' leaves the part and link names unchanged.
    If m_bSetPartNameUsingDescr Then
      sPartName = m_strDescr
    End If
    If sPartName <> "" Then
      m_objShapePart.name = sPartName
      objShapeToChange = m_objShapePart.Links
      If Not objShapeToChange Is Nothing Then
        ' Linked copies get the same name so they stay in step with the part.
        For i As Integer = 1 To objShapeToChange.Count
          objShapeToChange.Item(i).Name = sPartName
        Next
      End If
    End If

    m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
    objPart = m_cIZElement

    objPart.BOMDescription = m_strDescr
    objPart.BOMPartNumber = m_strPartNumber
    objPart.IncludedInBOM = m_bAddToBOM
    ' get custom info
    If m_tDCustoms Is Nothing Then ReDim m_tDCustoms(25)

    objCustomProps = m_cIZElement.CustomPropMgr(True)

    ' Count is evaluated once, and each pass removes the current first entry, so this empties the
    ' list whatever its size.
    For iter = 1 To objCustomProps.Count
      objCustomProps.RemoveAt(1)
    Next
    ' Secondo le linee guide sviluppate dal UG i dati che sono aggiunti dai vari venditori dove essere
    ' aggiunti come prefisso "SG_". Tale pratica è obbligatoria. Qua sotto c'è la dichiarazione
    ' delle costanti che saranno utilizzate per creare i custom fields.
    '
    ' add required custom info
    objCustomProps.AddCustomProp(My.Resources.CUSTOM_WIREDIAM, m_Dw, True)
    objCustomProps.AddCustomProp(My.Resources.CUSTOM_COILDIAM, m_D, True)
    objCustomProps.AddCustomProp(My.Resources.CUSTOM_MATERIAL, m_strMaterial, True)
    ' Memorizza le proprietà personalizzate.
    m_tDCustoms(0).strTitle = My.Resources.CUSTOM_WIREDIAM
    m_tDCustoms(0).strValue = m_Dw
    m_tDCustoms(1).strTitle = My.Resources.CUSTOM_COILDIAM
    m_tDCustoms(1).strValue = m_D
    m_tDCustoms(2).strTitle = My.Resources.CUSTOM_MATERIAL
    m_tDCustoms(2).strValue = m_strMaterial

    Dim aCustom As tCustomData()
    aCustom = m_tDCustoms
    If Not m_tDCustoms Is Nothing Then
      If m_tDCustoms.Length > 0 Then
        ' Add any remaining information
        For iter = 0 To m_tDCustoms.Length - 1
          ' G2006248
          ' Se la variabile è piena e non nulla faccio un check nella stessa per verificare che non sia un
          ' parametro che sta definito nel teorema. Non so perchè ma diventa cosi.
          If (Not m_tDCustoms(iter).strTitle = My.Resources.CUSTOM_WIREDIAM) And
            Not (m_tDCustoms(iter).strTitle = My.Resources.CUSTOM_COILDIAM) And
            Not (m_tDCustoms(iter).strTitle = My.Resources.CUSTOM_MATERIAL) Then
            ' In VB a Nothing string compares equal to "", so never-filled slots fail this test
            ' and are not written.
            IsCONST = ((Not aCustom(iter).strTitle = "") And (Not aCustom(iter).strValue = ""))
            If IsCONST Then
              objCustomProps.AddCustomProp(aCustom(iter).strTitle, aCustom(iter).strValue, True)
            End If
            ' End G2006248
          End If
        Next
      End If
    End If
    ' Imposta info custom e speciali per part
    SetData(m_objShapePart)

    Try
      objPartProp = m_cIZElement
      dblOriginalDensity = objPartProp.MassDensity
      ' Il metodo ON ERROR In VBA e nel VB6 non è previsto dal nET
      ' All'interno di un blocco TRY CATCH
      Try
        ' Val reads the leading number of the API version string. The material name is only set
        ' from version 10 on, and any failure there is ignored.
        If Val(m_cIZElement.Application.ApiVersion) >= 10 Then
          objPartProp.SetMaterialName(m_strMaterial, False)
        End If
      Catch exc As Exception
        ' Non facciamo nulla
      End Try

      ' The stored density is multiplied by 1000 before being written. A zero density restores the
      ' value the part had on entry, so the material call above cannot leave a changed density
      ' behind.
      If (m_dblDensity > 0) Then
        objPartProp.MassDensity = m_dblDensity * 1000.0
      Else
        objPartProp.MassDensity = dblOriginalDensity
      End If
    Catch ex As Exception
    End Try
    ' AuthoredState is applied last, after BOM data, custom properties and SetData.
    m_objShapePart.AuthoredState = m_bAuthoredState
    Return True
  End Function
  '-------------------------------------------------------------------------------
  ' Gets BOM information from part
  '-------------------------------------------------------------------------------
  Private Function GetBOMInformation() As Boolean
    Dim objCustomProps As interop.ICApiIronCAD.IZCustomPropMgr
    Dim objElement As interop.ICApiIronCAD.IZElement
    Dim objPart As interop.ICApiIronCAD.IZPart
    Dim objPartProps As interop.ICApiIronCAD.IZPartProperty

    Dim strTitle As String
    Dim value As Object
    Dim iter As Integer
    Dim logicalVal As Boolean

    Try
      objElement = Utils.XformShapeToIZElement(m_objShapePart)
      objPart = objElement

      ' Goes ahead and assign since everything BOM related is an object
      m_cIZElement = objElement

      m_strDescr = objPart.BOMDescription
      m_strPartNumber = objPart.BOMPartNumber
      m_bAddToBOM = objPart.IncludedInBOM

      ' get custom info
      Try
        objCustomProps = objElement.CustomPropMgr(True)
        ' The buffer keeps at least 26 slots, or the property count plus 5 when there are more
        ' than 25 properties.
        ReDim m_tDCustoms(25)
        If objCustomProps.Count > 25 Then
          ReDim m_tDCustoms(objCustomProps.Count + 5)
        End If

        For iter = 0 To objCustomProps.Count - 1
          strTitle = ""
          value = Nothing
          objCustomProps.GetAt(iter, strTitle, value)
          m_tDCustoms(iter).strTitle = strTitle
          ' A Nothing value is read as an empty string.
          m_tDCustoms(iter).strValue = Convert.ToString(value)
        Next
      Catch e As Exception
        ' Nothing to do here
      End Try

      ' Get partProps
      Try
        objPartProps = objElement
        objPartProps.GetMaterialName(m_strMaterial, logicalVal)
      Catch e As Exception
        ' Nothing to do here
      End Try

      ' On any exception the function falls through and returns the default False.
      Return True
    Catch
    End Try
  End Function

  '
  ' This method create a COMPONENT that will be contain all Spring Sub-Components
  '
  Private Sub CreateComponent()
    Dim objSpringMasterComponent As Object
    Dim objSpringBodyShape As Object
    Dim objUnitUtils As New ICAOCommon.UnitUtils
    Dim dspStart As ICAOCommon.ICPosition
    Dim dDw, dD, dH, dL, dLk, dLh, dm As Double
    Dim dSavePos As Double

    ' Create the SPRING MASTER COMPONENT for all SPRING Sub-Components
    objSpringMasterComponent = m_objShapePart.Components(EyeShapeComponentTypes.triSweep).Item(1)
    ' Add a Accuracy variable to the SPRING MASTER COMPONENT that will be used ti control accuracy of Sub-Components
    objSpringMasterComponent.Variable(triFacetApproxLevel).value = 20

    ' Geometry is built in meters, from millimeters or from inches when IsImperial is set.
    If (Not m_bIsImperial) Then
      dH = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_MILLIMETERS, UNIT_METERS)
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_MILLIMETERS, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_MILLIMETERS, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_MILLIMETERS, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_MILLIMETERS, UNIT_METERS)
      dDw = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dH = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_INCHES, UNIT_METERS)
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_INCHES, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_INCHES, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_INCHES, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_INCHES, UNIT_METERS)
      dDw = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
    End If
    ' In extension mode the body height is Ln minus two heads. Otherwise it is the closed length.
    ' For example, Ln = 120 and Lh = 10 give 100, converted to meters.
    If m_bApplyExtension And m_Ln > 0 Then
      dSavePos = dH
      dH = dH - dLh * 2
    Else
      dSavePos = dL
      dH = dLk
    End If


    If m_bFastMode Then
      Call CreateSpringBodyFast(m_objShapePart, dH)

      dm = dH
      If Not m_bEndLess Then
        ' LEFT CUT
        m_dLastY = (dD / 2) * Math.Sin(Math.PI / 180 * m_Oest)
        m_dLastX = (dD / 2) * Math.Cos(Math.PI / 180 * m_Oest)
        m_dLastZ = dH
        ' GOES ON HERE THE LEFT CODE cut
        Call CreateLoop(m_objShapePart, (dD / 2), -(dDw / 2), 0, 0, -1, True)
        ' GOES ON HERE THE RIGHT CODE
        ' Create right
        Call CreateLoop(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ, m_Oest, 1, True)
        ' Create the Spring CUT Accuracy Loop only if it is OVERLAPPED
        ' this is escamotage to avoid spring CUT hangs ACIS kernel
        If m_m > 0 Then
          ' LEFT CUT
          m_dLastY = (dD / 2) * Math.Sin(Math.PI)
          m_dLastX = (dD / 2) * Math.Cos(Math.PI)
          Call CreateLoopCut(m_objShapePart, m_dLastX, m_dLastY, 0, -1)
          ' RIGHT CUT
          m_dLastY = ((dD / 2) - (dDw / 2)) * Math.Sin(Math.PI / 180 * (m_Oest + 180))
          m_dLastX = ((dD / 2) - (dDw / 2)) * Math.Cos(Math.PI / 180 * (m_Oest + 180))
          Call CreateLoopCut(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ, 1)
        End If
      End If
    Else
      ' Create Spring Body
      objSpringBodyShape = m_objShapePart.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes(triLoftShape).Add
      Call Utils.SetShapeAnchorRotation(objSpringBodyShape, 0, 0, 0, 0)
      Call Utils.SetShapeRotation(objSpringBodyShape, 0, 0, 0, 0)
      Call Utils.SetShapeAnchorPosition(objSpringBodyShape, 0, 0, 0)
      Call Utils.SetShapePosition(objSpringBodyShape, 0, 0, 0)
      Call CreateSpringBody(objSpringBodyShape)
      Call Utils.SetSpringBehavior(objSpringBodyShape, CLASS_ID)
      ' Write all modify for objSpringBodyShape Object
      objSpringBodyShape.Update()
      ' Inserimento pivot per Affrancare
      Dim nSection As Integer = 1
      ' The blend ends and loops below use m_dFirstAngle, m_dLastAngle and m_dLastZ, which are
      ' only set by CreateSpringBody above.
      If Not m_bEndLess Then
        ' LEFT CUT
        m_dLastY = (dD / 2) * Math.Sin(Math.PI / 180 * m_dFirstAngle * nSection)
        m_dLastX = (dD / 2) * Math.Cos(Math.PI / 180 * m_dFirstAngle * nSection)
        Call CreateBlendEnd(m_objShapePart, m_dLastX, m_dLastY, 0, -m_dFirstAngle * nSection, 1, False)
        ' RIGHT CUT
        m_dLastY = (dD / 2) * Math.Sin(Math.PI / 180 * m_dLastAngle)
        m_dLastX = (dD / 2) * Math.Cos(Math.PI / 180 * m_dLastAngle)
        Call CreateBlendEnd(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ, -m_dLastAngle, -1, False)
        Dim dDistance As Double
        ' A 0.001 mm gap, in meters, separates the loops and cuts from the wire ends.
        dDistance = objUnitUtils.ConvertUnits(m_objShapePart.page, 0.001, UNIT_MILLIMETERS, UNIT_METERS)
        m_dLastY = (dD / 2) * Math.Sin(Math.PI / 180 * m_dFirstAngle * nSection)
        m_dLastX = ((dD / 2) * Math.Cos(Math.PI / 180 * m_dFirstAngle * nSection))
        ' LEFT CUT
        Dim objSpringLeftPillar As Object
        objSpringLeftPillar = CreateLoop(m_objShapePart, m_dLastX, m_dLastY, -((dDw / 2) + dDistance), 0, -1, False)
        ' The rotation and its inverse bracket the shift, so the loop keeps the orientation it was
        ' created with.
        objSpringLeftPillar.Rotate(3, m_dFirstAngle * (Math.PI / 180) * nSection)
        objSpringLeftPillar.Shift(0, convertToCentimeters(-(dDw / 2) * nSection), dDistance, False)
        objSpringLeftPillar.Rotate(3, (-m_dFirstAngle * (Math.PI / 180) * nSection))
        If m_m > 0 Then
          ' LEFT CUT
          Dim objSpringLeftPillarCut As Object
          ' Move cut to profile elipse position
          objSpringLeftPillarCut = CreateLoopCut(m_objShapePart, m_dLastX, m_dLastY, -(dDw / 10), -1)
          objSpringLeftPillarCut.Rotate(3, m_dFirstAngle * (Math.PI / 180) * nSection)
          objSpringLeftPillarCut.Shift(0, convertToCentimeters(-(dDw / 2) * nSection), convertToCentimeters(-(dDw / 100)), False)
          objSpringLeftPillarCut.Rotate(3, (-m_dFirstAngle * (Math.PI / 180) * nSection))
          ' Update Spring Left Pillar Cut
          objSpringLeftPillarCut.Shift(convertToCentimeters(-(dD + dDistance)), 0, 0, False)
        End If
        ' RIGHT CUT
        m_dLastY = (dD / 2) * Math.Sin(Math.PI / 180 * m_dLastAngle)
        m_dLastX = ((dD / 2) * Math.Cos(Math.PI / 180 * m_dLastAngle))
        Dim objSpringRightPillar As Object
        objSpringRightPillar = CreateLoop(m_objShapePart, m_dLastX, m_dLastY, (m_dLastZ + dDw / 2), m_dLastAngle, 1, False)
        'Update Right Loop
        objSpringRightPillar.Shift(0, convertToCentimeters(-((dDw / 2) + dDistance) * nSection), dDistance, False)
        objSpringRightPillar.Rotate(3, m_dFirstAngle * (Math.PI / 180) * nSection)
        If m_m > 0 Then
          ' RIGHT CUT
          Dim objSpringRightPillarCut As Object
          ' Move cut to profile elipse position
          objSpringRightPillarCut = CreateLoopCut(m_objShapePart, m_dLastX, m_dLastY, m_dLastZ + (dDw / 10), +1)
          objSpringRightPillarCut.Rotate(3, m_dLastAngle * (Math.PI / 180) * nSection)
          objSpringRightPillarCut.Shift(0, convertToCentimeters(dDw / 2 * nSection), convertToCentimeters(dDw / 100), False)
          objSpringRightPillarCut.Rotate(3, (-m_dLastAngle * (Math.PI / 180) * nSection))
          ' Update Spring Right Pillar
          ' Here to avoid double translation of loop
          Dim moveVect As New ICAOCommon.ICVector4d
          moveVect.SetPosition(convertToCentimeters((dD + dDistance) * nSection), 0, 0) ' right direction
          ' Corretto 23 Novembre 2010 - Errore di allineamento e di simulazione del CUT Tagliafilo
          moveVect.Rotate(3, objSpringRightPillar.Components(EyeShapeComponentTypes.triPosition).Item(1).Variable(triRotAngle).Value)
          objSpringRightPillarCut.Shift(moveVect.X, moveVect.Y, moveVect.Z, False)
        End If
      End If

    End If

    ' AuthoredState is set before the position is read back, so mirroring works on the final
    ' state.
    m_objShapePart.AuthoredState = m_bAuthoredState
    dspStart = New ICAOCommon.ICPosition
    dspStart.Shape = m_objShapePart
    dspStart.GetShapePosition()

    ' Mirroring
    If m_bReverseDir And dspStart.Mirror = EyeMirrorType.eyeMirrorNone Then
      m_objShapePart.Mirror(1)
    End If
    ' Redifine the position vector, if necessary
    If Not m_bReverseDir Then
      dspStart.Mirror = EyeMirrorType.eyeMirrorNone
      dspStart.SetShapePosition()
    End If
    ' I am really use of Red Color for SpringBody Fast or Cinematic?
    Dim sNote As String
    ' The note is the extension-mode suffix added to or removed from the part name below.
    sNote = My.Resources.SN_ON & My.Resources.SN_EXTENSION
    If m_bApplyExtension And m_Ln > 0 Then
      ' I am in "SN_EXTENSION" mode
      Call Utils.SetColorToPart(m_objShapePart, RGB(255, 0, 0))
      ' I will use setting for Sn extension mode
      If InStr(1, m_objShapePart.Name, sNote) = 0 Then
        m_objShapePart.Name = m_objShapePart.Name + sNote
      End If
    Else
      ' I am use default Color for SpringBody Fast or Cinematic
      Call Utils.SetColorToPart(m_objShapePart, &HC6D3E6)
      m_objShapePart.Name = Replace(m_objShapePart.Name, sNote, "")
    End If
    ' The kernel choice is saved on the part, and GetData derives UseACIS from it.
    If m_bUseACIS Then
      m_objShapePart.KernelType = triACIS
    Else
      m_objShapePart.KernelType = triParaSolid
    End If
    m_objShapePart.Page.Update()

  End Sub
  '----------------------------------------------------------------------
  ' Create All Spring Sub-Components
  '----------------------------------------------------------------------
  Private Sub CreateSpringBody(ByVal objLoft As Object)
    objLoft.Name = "SpringBody"
    Dim objUnitUtils As New ICAOCommon.UnitUtils
    Dim dDw, dD, dH, dL, dLk, dLh As Double
    If (Not m_bIsImperial) Then
      dH = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_MILLIMETERS, UNIT_METERS)
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_MILLIMETERS, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_MILLIMETERS, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_MILLIMETERS, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_MILLIMETERS, UNIT_METERS)
      dDw = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dH = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_INCHES, UNIT_METERS)
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_INCHES, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_INCHES, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_INCHES, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_INCHES, UNIT_METERS)
      dDw = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
    End If
    Dim nSection As Double, dCapSquare As Double, dHel As Double
    Dim dAtn As Double
    If m_bApplyExtension And m_Ln > 0 Then
      ' In extension mode the helix spans Ln minus both heads, and the pitch spreads the Lk/Dw
      ' closed coils over that span. For example, Ln = 120, Lh = 10, Lk = 40 and Dw = 2 give a
      ' helix of 100, 20 coils and a pitch of 5.
      dHel = dH - (dLh * 2)
      ' nSection is the coil count, taken as closed length divided by wire diameter.
      nSection = dLk / dDw
      dCapSquare = dHel / nSection
      ' A pitch equal to the wire diameter would leave no gap between coils, so it is raised by
      ' 0.5%. For example, 2 becomes 2.01, which is the same pitch the closed case uses below.
      If dCapSquare = dDw Then
        ' Avoid new Hel = 0
        dCapSquare = dDw + dDw / 200
      End If
    Else
      dHel = dLk
      ' The closed spring uses a pitch of 0.5% over the wire diameter. For example, 2 becomes
      ' 2.01.
      dCapSquare = dDw + dDw / 200
    End If
    Dim dPitch As Double, nCoilCount As Double
    If Not m_bEndLess Then
      Try
        nCoilCount = (dD - dDw) / 2                                          ' Base for Arcotangent First/2, segment adiacente
        dPitch = dDw / 2                                                     ' Base for Arcotangent First/2, segment opposto a mnrAtn
        ' This is atan(x / sqrt(1 − x²)), which equals asin(x), with x = (Dw/2) / ((D − Dw)/2) =
        ' Dw / (D − Dw). For example, D = 12 and Dw = 2 give x = 0.2 and an angle of about 11.54°.
        ' Double arithmetic does not throw here: when Dw > D − Dw the root is of a negative number
        ' and the angle comes out NaN.
        dAtn = Math.Atan(dPitch / nCoilCount / Math.Sqrt(-(dPitch / nCoilCount) * (dPitch / nCoilCount) + 1)) ' Arcotangente First/2
        m_dFirstAngle = dAtn * (180 / Math.PI)                               ' Angle For rotation Diam/2 (For Spring Cut)

      Catch ' Dont't have Angle for rotation Diam/2 (For Spring Cut)
      End Try
    Else
      ' An endless spring has no end cuts, so it starts at angle 0.
      m_dFirstAngle = 0
    End If 'Fine di Condizione Endless

    ' Create a Helix for LOFT create shape
    CreateHelix(objLoft, (dD - dDw) / 2, dDw, dCapSquare, 0, dHel, m_dFirstAngle, m_Oest)
  End Sub

  '----------------------------------------------------------------------
  ' Create Spring Body with only cylinder shape
  '----------------------------------------------------------------------
  Private Function CreateSpringBodyFast(ByVal objParent As Object, _
        ByVal dHeight As Double) As Object
    Dim objUnitUtils As New ICAOCommon.UnitUtils
    Dim dDiamW As Double
    Dim dDiamE As Double
    Dim dRadius As Double

    ' Create base cylinder
    If (Not m_bIsImperial) Then
      dDiamW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
      dDiamE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_De, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dDiamW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
      dDiamE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_De, UNIT_INCHES, UNIT_METERS)
    End If

    ' The tube runs from radius De/2 − Dw out to De/2. For example, De = 14 and Dw = 2 give 5 to
    ' 7, before conversion to meters.
    dRadius = dDiamE / 2 - dDiamW

    Dim objSpring As Object
    Dim objComponent As Object
    Dim objSpringComponent As Object
    Dim objCrossSection As Object
    Dim objProfileSz As Object

    objComponent = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
    objSpring = objComponent.Shapes(triExtrudeShape).Add
    ' Memorize spring usint helix
    objSpring.Name = "SpringBody_Fast"
    Call Utils.SetShapeAnchorPosition(objSpring, 0, 0, 0)
    ' The size box is the inner tube diameter square by the body height.
    Call Utils.InitializeSizebox(objSpring, dRadius * 2, dRadius * 2, dHeight)
    Call Utils.SetShapePosition(objSpring, 0, 0, 0)
    ' Default Profile for Sizebox
    objSpringComponent = objSpring.Components(EyeShapeComponentTypes.triProfile).Item(1)

    objProfileSz = objSpringComponent.Profile
    ' Default Crosssection for Sizebox will be re-set
    objCrossSection = objProfileSz.Components(EyeShapeComponentTypes.triPath).Add
    objCrossSection.SetStartPoint(0, 0)
    ' Default Ellipse for Sizebox will be re-set
    objCrossSection.AddEllipse(0, 0, dRadius)
    ' Contain default Extrude component
    objCrossSection = objProfileSz.Components(EyeShapeComponentTypes.triPath).Add
    objCrossSection.AddEllipse(0, 0, dRadius + dDiamW)
    ' It is required to update or partReset and sizeboxresetmethod do not perform inside macro
    objSpring.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triUnite
    objSpring.Update()
    objSpring.ResetSizeBox()

    ' Simula come DOPPIO CLICK UTENTE ha settato il punto di aggancio FRECCIA AL  centro
    Return objSpring
  End Function

  '----------------------------------------------------------------------
  ' Create Helix using Loft shape
  '----------------------------------------------------------------------
  Private Function CreateHelix(ByVal objLoft As Object, _
        ByVal dRadius As Double, ByVal dSectionDiameter As Double, _
        ByVal dPitch As Double, ByVal dHelixZ As Double, ByRef dHeightMax As Double, _
          ByRef dStartAngle As Double, ByRef dOffRot As Double, Optional ByVal bReversed As Boolean = False) As Object


    Dim nResult As Object = Nothing
    Dim i As Integer
    Dim j As Integer
    Dim dAngle As Double
    Dim dSectAngle As Double
    Dim dSectPitch As Double
    Dim dCurrentZ As Double
    Dim dbLufo As Double
    Dim dRadYValue As Double
    Dim dRadXValue As Double
    Dim nIncer As Integer
    Dim nTurns As Integer
    Dim nFullTurns As Integer
    Dim nAngTemp As Double
    Dim dGira As Double
    Dim dLastFraction As Double
    Dim ObjCrtPath As Object
    Dim objCrtSection As Object
    Dim objSections As Object
    Dim objTemp As Object
    Dim nCount As Integer


    ' dOffRot is ByRef and CreateSpringBody passes m_Oest, so a zero offset rewrites the caller's
    ' field to 360 as well. From then on the end loops in CreateComponent see 360 instead of 0.
    If dOffRot = 0 Then
      dOffRot = 360
    End If

    Dim dValue As Double = 1
    If bReversed Then dValue = -1

    dAngle = dStartAngle * dValue
    ' nAngTemp is the angle at which the helix ends: offset rotation minus start angle.
    nAngTemp = (dOffRot - dStartAngle)
    '
    ' dSectAngle controlla l'intervallo misurato in angoli
    ' dSectPitch controlla il numero di sezioni per ogni spira
    '
    dSectAngle = 45 * dValue
    ' With 45° steps there are 8 sections per turn.
    dSectPitch = Math.Abs(360 / dSectAngle)

    ' dGira is the rise per degree and dbLufo the rise per 45° section. For example, a pitch of
    ' 2.01 gives 0.00558 per degree and 0.251 per section.
    dGira = (dPitch / 360)
    dbLufo = Math.Abs(dGira * dSectAngle)
    dCurrentZ = dHelixZ + dbLufo	  ' Incrementa la z per la prima sezione


    '
    ' Imposta lo squarebox in modo da racchiudere l'elica
    '
    Utils.InitializeSizebox(objLoft, dRadius * 2 + dSectionDiameter, dRadius * 2 + dSectionDiameter, dHeightMax)
    ObjCrtPath = objLoft.Components(EyeShapeComponentTypes.triLoft).Item(1)
    objCrtSection = ObjCrtPath.Shapes(triProfileShape).Add

    '
    ' Close the circle
    '
    objTemp = objCrtSection.Components(EyeShapeComponentTypes.triLoftSection).Add
    dRadYValue = dRadius * Math.Sin(Math.PI / 180 * dAngle)
    dRadXValue = dRadius * Math.Cos(Math.PI / 180 * dAngle)

    Call drawCircle(objCrtSection, _
                    dRadXValue, _
                    dRadYValue, _
                    dHelixZ, _
                    dSectionDiameter, _
                    dAngle)
    '
    ' Creazione punto di riferimento per la gestione di raggio variabile
    '
    objCrtSection = ObjCrtPath.Shapes(triProfileShape).Add
    objTemp = objCrtSection.Components(EyeShapeComponentTypes.triLoftSection).Add
    dRadYValue = dRadius * Math.Sin(Math.PI / 180 * nAngTemp)
    dRadXValue = dRadius * Math.Cos(Math.PI / 180 * nAngTemp)
    Call drawCircle(objCrtSection, _
                    dRadXValue, _
                    dRadYValue, _
                    dHeightMax, _
                    dSectionDiameter, _
                    nAngTemp)
    '                
    ' ReDim the dHeightMax cue to size offset calc
    ' Molle predefinite: aggiunta lunghezza testata
    objSections = objLoft.Components(EyeShapeComponentTypes.triLoft).Item(1)
    ' CInt rounds to the nearest whole number, with halves going to even. For example, 40 / 2.01 =
    ' 19.9 gives 20 turns. The loop below then adds (20 − 1) × 8 = 152 intermediate sections.
    nTurns = CInt(dHeightMax / dPitch)
    nCount = 2
    For nIncer = 1 To nTurns - 1
      For j = 1 To CInt(dSectPitch)
        dAngle = dAngle + dSectAngle
        dRadYValue = dRadius * Math.Sin(Math.PI / 180 * dAngle)
        dRadXValue = dRadius * Math.Cos(Math.PI / 180 * dAngle)
        ' Insertion starts at index 2, so the new sections land between the start section and the
        ' end section created above. The end section stays last.
        objTemp = objSections.InsertSection(nCount)
        Call drawCircle(objTemp, _
                    dRadXValue, _
                    dRadYValue, _
                    dCurrentZ, _
                    dSectionDiameter, _
                    dAngle)
        nCount = nCount + 1
        dCurrentZ = dCurrentZ + dbLufo
      Next j
    Next nIncer
    '
    ' Ora disegna una testata (da fine spira 1 a inizio testa) !
    '
    nFullTurns = 0
    ' When the remaining span is an exact multiple of 45°, one step is dropped so no section lands
    ' on the end angle, where the end section already sits. For example, a start of 11.54° and an
    ' end of 348.46° span 336.92°, which is not a multiple, so Int(348.46 / 45) = 7 steps are
    ' drawn.
    If (nAngTemp - dStartAngle) Mod 45 = 0 Then
      nFullTurns = 1
    End If
    dAngle = dStartAngle
    For j = 1 To CInt(Int(nAngTemp / 45) - nFullTurns)
      dAngle = dAngle + dSectAngle
      dRadYValue = dRadius * Math.Sin(Math.PI / 180 * dAngle)
      dRadXValue = dRadius * Math.Cos(Math.PI / 180 * dAngle)
      objTemp = objSections.InsertSection(nCount)
      Call drawCircle(objTemp, _
                  dRadXValue, _
                  dRadYValue, _
                  dCurrentZ, _
                  dSectionDiameter, _
                  dAngle)
      nCount = nCount + 1
      dCurrentZ = dCurrentZ + dbLufo
    Next j

    '
    ' Ora disegna l'ultima frazione di spira
    '
    dLastFraction = Math.Abs(nAngTemp - Math.Abs(dAngle))
    ' The loop has already advanced Z by one step past the last section it drew, so one step is
    ' taken back before adding the rise for the leftover angle.
    dCurrentZ = dCurrentZ - dbLufo
    dCurrentZ = dCurrentZ + dGira * dLastFraction
    dAngle = dAngle + dLastFraction * dValue

    dRadYValue = dRadius * Math.Sin(Math.PI / 180 * dAngle)
    dRadXValue = dRadius * Math.Cos(Math.PI / 180 * dAngle)

    ' objCrtSection is still the end section created before the loops. It is moved, not redrawn,
    ' to the true final angle and height.
    Call setProfilePosition(objCrtSection, _
                      dRadXValue, _
                      dRadYValue, _
                      dCurrentZ, _
                      dAngle)
    ' m_dLastZ and m_dLastAngle are read by CreateComponent to place the right-hand blend, loop
    ' and cut. CreateSpringBody therefore has to run before those are built.
    m_dLastZ = dCurrentZ
    m_dLastAngle = dAngle
    '
    ' Allinea il punto di riferimento alla prima sezione
    '
    For i = 1 To nCount
      objCrtSection = ObjCrtPath.Shapes.Item(i)
      objTemp = objCrtSection.Components(EyeShapeComponentTypes.triPath).Item(1)
      Call objTemp.SetMatchPoint(i, 1)
    Next i
    If objLoft.Components(EyeShapeComponentTypes.triProfile).Count > 0 Then
      objTemp = objLoft.Components(EyeShapeComponentTypes.triProfile).Item(1)
    Else
      objTemp = objLoft.Components(EyeShapeComponentTypes.triProfile).Add
    End If
    objTemp = objTemp.Profile
    objTemp = objTemp.Components(EyeShapeComponentTypes.triPath).Add
    objTemp.SetStartPoint(0, 0)
    ' The loft path is a straight line along the spring axis, as tall as the helix.
    objTemp.AddLineTo(0, dHeightMax)
    Return nResult
  End Function

  '----------------------------------------------------------------------------------------------
  ' Draw circle around shape
  '----------------------------------------------------------------------------------------------
  Private Sub drawCircle(ByVal objProfile As Object, ByVal x As Double, ByVal Y As Double, ByVal Z As Double, _
    ByVal SDiam As Double, ByVal angle As Double)
    Dim iMatrix As New ICAOCommon.ICMatrix4d
    Dim jMatrix As New ICAOCommon.ICMatrix4d
    Dim objTemp As Object
    Dim angle1, xs, ys, zs As Double
    ' The section is first stood up 90° about X, then turned about Z by its helix angle. The
    ' product is converted to axis and angle because SetShapeRotation takes that form.
    Call iMatrix.SetRotation(1, 90, False)
    Call jMatrix.SetRotation(3, angle, False)
    Call iMatrix.MultiplySelfByMatrix(jMatrix)
    Call iMatrix.GetAxisAndAngle(xs, ys, zs, angle1)
    Call Utils.SetShapeRotation(objProfile, xs, ys, zs, angle1)
    Call Utils.SetShapePosition(objProfile, x, Y, Z)
    objTemp = objProfile.Components(EyeShapeComponentTypes.triPath).Add
    objTemp.SetStartPoint((SDiam / 2), 0)
    objTemp.AddEllipse(0, 0, SDiam / 2)
    objTemp.Closed = True
  End Sub
  ' Compoagate excess value
  Private Sub setProfilePosition(ByVal objProfile As Object, ByVal x As Double, ByVal Y As Double, _
      ByVal Z As Double, ByVal angle As Double)
    ' This is the same transform as drawCircle but without adding a cross-section, so an existing
    ' section can be moved.
    Dim iMatrix As New ICAOCommon.ICMatrix4d
    Dim jMatrix As New ICAOCommon.ICMatrix4d
    Dim angle1, xs, ys, zs As Double
    Call iMatrix.SetRotation(1, 90, False)
    Call jMatrix.SetRotation(3, angle, False)
    Call iMatrix.MultiplySelfByMatrix(jMatrix)
    Call iMatrix.GetAxisAndAngle(xs, ys, zs, angle1)
    'disegno sezione con modificatore
    Call Utils.SetShapeRotation(objProfile, xs, ys, zs, angle1)
    Call Utils.SetShapePosition(objProfile, x, Y, Z)
  End Sub

  Private Function CreateBlendEnd(ByVal objParent As Object, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, _
      ByVal dAngle As Double, ByVal iDir As Integer, ByVal bRight As Boolean) As Object
    Dim nResult As Object
    Dim iMatrix As New ICAOCommon.ICMatrix4d
    Dim jMatrix As New ICAOCommon.ICMatrix4d
    Dim kMatrix As New ICAOCommon.ICMatrix4d

    Dim oPath, otmp, oSection, oEllip As Object
    Dim dDiaW, dDiaE, dPosAngle, ddepth, dRatio As Double

    oPath = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
    nResult = oPath.Shapes(triGeneralSweepShape).Add
    nResult.Name = "Blend"
    Dim objUnitUtils As New ICAOCommon.UnitUtils
    ' Convert units
    If (Not m_bIsImperial) Then
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
      dDiaE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_De, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
      dDiaE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_De, UNIT_INCHES, UNIT_METERS)
    End If
    ddepth = objUnitUtils.ConvertUnits(m_objShapePart.page, 0.001, UNIT_MILLIMETERS, UNIT_METERS)
    dPosAngle = objUnitUtils.ConvertUnits(m_objShapePart.page, 0.01, UNIT_MILLIMETERS, UNIT_METERS)

    ' Create Path
    Call Utils.InitializeSizebox(nResult, dDiaW, dDiaW, dDiaW)
    ' The blend end sits on the helix at the given point and is turned by the section angle about
    ' X.
    Call Utils.SetShapePosition(nResult, dX, dY, dZ)
    If bRight Then
      ' The axis (±1/√3, ±1/√3, ±1/√3) with 120° is a rotation about a cube diagonal, which cycles
      ' the X, Y and Z axes.
      Call Utils.SetShapeRotation(nResult, -0.577, 0.577, 0.577, 120)
      nResult.Rotate(1, dAngle * (Math.PI / 180))
    Else
      Call Utils.SetShapeRotation(nResult, 0.577, 0.577, -0.577, 120)
      nResult.Rotate(1, dAngle * (Math.PI / 180))
    End If
    oSection = nResult.Components(EyeShapeComponentTypes.triProfile).Item(1)
    oEllip = oSection.Profile
    Call Utils.SetShapePosition(oEllip, dDiaW / 2, dDiaW / 2, 0)
    ' Create First Profile with a Pin
    otmp = oEllip.Components(EyeShapeComponentTypes.triPath).Add
    otmp.SetStartPoint(0, 0)
    otmp.AddEllipse(0, 0, (dDiaW / 2) - ddepth)
    ' Define a new Ellipse ratio using setRadius function
    dRatio = calcEllipticalRatioUsingRadius(0, 0, (dW / 2 + dPosAngle) * iDir, (dW / 2 + dPosAngle) * iDir, dW / 2 + dPosAngle)
    oSection = nResult.Components(EyeShapeComponentTypes.triPathSweep).Item(1)
    oEllip = oSection.Profile
    otmp = oEllip.Components(EyeShapeComponentTypes.triPath).Add
    otmp.SetStartPoint(0, 0)
    otmp.AddArcTo((dDiaW / 2 + dPosAngle) * iDir, (dDiaW / 2 + dPosAngle) * iDir, dRatio)
    otmp = nResult.Components(EyeShapeComponentTypes.triSweep).Item(1)
    otmp.Variable(triOperationType).Value = EyeShapeOperationTypes.triUnite
    nResult.Update()
    Return nResult
  End Function

  '----------------------------------------------------------------------
  ' Create a Pin using Loft shape
  '----------------------------------------------------------------------
  Private Function CreateLoop(ByVal objParent As Object, ByVal dX As Double, ByVal dY As Double, _
      ByVal dZ As Double, ByVal dAngle As Double, ByVal iDir As Integer, ByVal bFast As Boolean) As Object
    Dim iMatrix As New ICAOCommon.ICMatrix4d
    Dim jMatrix As New ICAOCommon.ICMatrix4d

    Dim oPath, oSection, oEllip, oCircle As Object
    Dim dDiaW, dDiaE, dPosAngle, ddepth, dLk, dLh, dL, dD As Double
    ' oPath - Components(eyeShapeComponentAssembly).Item(1)
    oPath = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
    oCircle = oPath.Shapes(triGeneralSweepShape).Add
    oCircle.Name = "Loop"
    Dim objUnitUtils As New ICAOCommon.UnitUtils
    If (Not m_bIsImperial) Then
      ' In this method dD holds the wire diameter, dDiaW the coil diameter, dLk the free length
      ' and dDiaE the closed length. The profile below uses them that way.
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_MILLIMETERS, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_MILLIMETERS, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_MILLIMETERS, UNIT_METERS)
      dDiaE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_MILLIMETERS, UNIT_METERS)
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_MILLIMETERS, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dL = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Ln, UNIT_INCHES, UNIT_METERS)
      dLk = objUnitUtils.ConvertUnits(m_objShapePart.page, m_L0, UNIT_INCHES, UNIT_METERS)
      dLh = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lh, UNIT_INCHES, UNIT_METERS)
      dDiaE = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Lk, UNIT_INCHES, UNIT_METERS)
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_D, UNIT_INCHES, UNIT_METERS)
      dD = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
    End If

    ' Create Path for Loop
    Call Utils.InitializeSizebox(oCircle, dD, dD, dLh)
    Call Utils.SetShapePosition(oCircle, dX, dY, dZ)
    ' A zero angle means no rotation. Otherwise the loop turns about Z by angle − 180°.
    If Not dAngle = 0 Then
      Call Utils.SetShapeRotation(oCircle, 0, 0, 1, dAngle - 180)
    Else
      Call Utils.SetShapeRotation(oCircle, 0, 0, 0, 0)
    End If

    oSection = oCircle.Components(EyeShapeComponentTypes.triProfile).Item(1)
    oEllip = oSection.Profile
    oPath = oEllip.Components(EyeShapeComponentTypes.triPath).Add
    oPath.SetStartPoint(dD / 2, dD / 2)
    oPath.AddEllipse(0, 0, dD / 2)

    ' The loop depth is the head length plus half a wire, and its width is the coil diameter, both
    ' signed by the end direction. For example, Lh = 8, Dw = 2, D = 12 and iDir = −1 give −9 and
    ' −12.
    ddepth = (dLh + dD / 2) * iDir
    dPosAngle = (dDiaW + 0) * iDir
    Dim dDistance As Double, dRoundCap As Double
    dDistance = objUnitUtils.ConvertUnits(m_objShapePart.page, 0.01, UNIT_MILLIMETERS, UNIT_METERS)
    ' Distance roundcap
    If Math.Abs(dPosAngle) / 2 > Math.Abs(ddepth) Then
      ' ddepth is the short side: dDistance is round cap depth
      dRoundCap = (Math.Abs(ddepth) - dDistance) / 2
    Else
      'dPosAngle is the short side: dDistance is round cap depth
      dRoundCap = (Math.Abs(dPosAngle) - dDistance) / 2
    End If

    oSection = oCircle.Components(EyeShapeComponentTypes.triPathSweep).Item(1)
    oEllip = oSection.Profile
    oPath = oEllip.Components(EyeShapeComponentTypes.triPath).Add
    If Not bFast Then
      oPath.SetStartPoint(0, 0)
      oPath.AddLineTo(0, ddepth)
    Else
      oPath.SetStartPoint(0, 0)
      oPath.AddLineTo(0, ddepth)
    End If
    ' Secondo Profile
    oPath.AddLineTo(dPosAngle, ddepth)
    ' End oval shape for Loop Profile
    If Not bFast Then
      ' The detailed loop runs back past the start by a third of a wire. The fast loop stops at 0.
      oPath.AddLineTo(dPosAngle, -(dD / 3) * iDir)
    Else
      ' The fast loop closes at the start height, because the fast body has no ellipse offset to
      ' reach.
      oPath.AddLineTo(dPosAngle, 0)
    End If
    oPath.AddFilletAt(2, dRoundCap)
    oPath.AddFilletAt(4, dRoundCap)
    oSection = oCircle.Components(EyeShapeComponentTypes.triSweep).Item(1)
    oSection.Variable(triOperationType).Value = EyeShapeOperationTypes.triUnite
    oCircle.Update()
    Return oCircle
  End Function
  '----------------------------------------------------------------------------------------------
  ' Create Cut at Spring Ends
  '----------------------------------------------------------------------------------------------
  Private Function CreateLoopCut(ByVal objParent As Object, ByVal dX As Double, ByVal dY As Double, _
                    ByVal dZ As Double, ByVal iDir As Integer) As Object
    Dim oLoft, oPath, oEllip, oSection, oCircle, otm As Object
    Dim dDiaW, dPosAngle As Double

    oLoft = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
    oCircle = oLoft.Shapes(triExtrudeShape).Add
    oCircle.Name = "Cut"
    Call Utils.SetShapeAnchorPosition(oCircle, 0, 0, 0)
    ' Convert Units

    Dim objUnitUtils As New ICAOCommon.UnitUtils
    If (Not m_bIsImperial) Then
      dPosAngle = objUnitUtils.ConvertUnits(m_objShapePart.page, m_m, UNIT_MILLIMETERS, UNIT_METERS)
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_MILLIMETERS, UNIT_METERS)
    Else
      dPosAngle = objUnitUtils.ConvertUnits(m_objShapePart.page, m_m, UNIT_INCHES, UNIT_METERS)
      dDiaW = objUnitUtils.ConvertUnits(m_objShapePart.page, m_Dw, UNIT_INCHES, UNIT_METERS)
    End If

    ' The cut depth is the spiral delta, signed by end direction, so the left and right cuts
    ' extend away from the body.
    Call Utils.InitializeSizebox(oCircle, dDiaW, dDiaW, dPosAngle * iDir)
    Call Utils.SetShapePosition(oCircle, dX, dY, dZ)
    oPath = oCircle.Components(EyeShapeComponentTypes.triProfile).Item(1)
    oEllip = oPath.Profile
    oSection = oEllip.Components(EyeShapeComponentTypes.triPath).Add
      ' Add dummy profile to get solid cut
    oSection.SetStartPoint(0, 0)
    ' The cut ellipse has a radius of one full wire diameter, twice the wire radius, so it covers
    ' the whole wire section.
    oSection.AddEllipse(0, 0, dDiaW)
    'Molle predefinite: impossibile effettuare tornitura con accuracy loop
    otm = oCircle.Components(EyeShapeComponentTypes.triSweep).Item(1)
    otm.Variable(triOperationType).Value = EyeShapeOperationTypes.triUnite
    ' The extrusion is switched to a tool action, which removes its volume from the body.
    otm.Variable(triOperationType).Value = triSubtract
    ' Execute Cut
    oCircle.Update()
    oCircle.ResetSizeBox()
    Return oCircle
  End Function

  ''' <summary>
  ''' These slot numbers are the stored format that GetData reads back. Renumbering one would leave
  ''' existing parts with values in the old slot.
  ''' </summary>
  Public Sub SetData(ByVal objShape As Object)
    Dim otmp As Object
    With objShape
    ' The existing characteristic component is reused, so repeated saves overwrite it instead of
    ' adding more.
    If .Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
      otmp = .Components(EyeShapeComponentTypes.triVariable).Add
    Else
      otmp = .Components(EyeShapeComponentTypes.triVariable).Item(1)
    End If
    ' Set Application Variable (no longer supported)
    otmp.Variable(triName, 0).Value = "IronPRO"
    ' Set Application Object Code variable
    otmp.Variable(triName, 1).Value = "ProSprings.SpringExtension"
    ' Set Configuration Code
    otmp.Variable(triName, 2).Value = m_strDesCode
    ' Set Wire Diameter Variable
    otmp.Variable(triNumber, 1).Value = m_Dw
    ' Set Inside Diameter Variable
    otmp.Variable(triNumber, 2).Value = m_D
    ' Set External Diameter Variable
    otmp.Variable(triNumber, 3).Value = m_De
    ' Set Free Length Variable
    otmp.Variable(triNumber, 4).Value = m_L0
    ' Set Solid (closed) length Variable
    otmp.Variable(triNumber, 5).Value = m_Lk
    ' Head height
    otmp.Variable(triNumber, 6).Value = m_Lh
    ' Set Spiral Delta/ distance amoung one spiral and after variable
    otmp.Variable(triNumber, 7).Value = m_m
    ' Set Offset Start variable
    otmp.Variable(triNumber, 8).Value = m_Oest
    ' Set F0: Final Coil F(0) Variable 
    otmp.Variable(triNumber, 10).Value = m_F0
    ' Set F1: Final Coil F(1) Variable 
    otmp.Variable(triNumber, 11).Value = m_F1
    ' Set F2: Final Coil F(2) Variable 
    otmp.Variable(triNumber, 12).Value = m_F2
    ' Set Fn:Final Coil F(n) Variable 
    otmp.Variable(triNumber, 13).Value = m_Fn
    ' Set L1 Variable 
    otmp.Variable(triNumber, 15).Value = m_L1
    ' Set L2 Variable 
    otmp.Variable(triNumber, 16).Value = m_L2
    ' Set Ln Variable 
    otmp.Variable(triNumber, 17).Value = m_Ln
    ' Set S1 Variable 
    otmp.Variable(triNumber, 20).Value = m_S1
    ' Set S2 Variable 
    otmp.Variable(triNumber, 21).Value = m_S2
    ' Set Sn Variable 
    otmp.Variable(triNumber, 22).Value = m_Sn
    ' Set FastMode Boolean Flag Variable
    otmp.Variable(triNumber, 30).Value = CInt(m_bFastMode)
    ' Set ReverseDir Boolean Flag Variable
    otmp.Variable(triNumber, 31).Value = CInt(m_bReverseDir)
    ' Set EndLess Boolean Flag Variable
    otmp.Variable(triNumber, 32).Value = CInt(m_bEndLess)
    ' Set ApplyExtension Boolean Flag Variable
    otmp.Variable(triNumber, 33).Value = CInt(m_bApplyExtension)
    ' Set AutoPartnumber Flag Variable
    otmp.Variable(triNumber, 34).Value = m_iAutoPartNumber
    ' Set IsImperial Variable
    otmp.Variable(triNumber, 50).Value = CInt(m_bIsImperial)
    End With
  End Sub
  '////////////////////////////////////////////////////////////////////////////////
  '                            $$$$$$$\   $$$$$$\                                  
  '                            $$  __$$\ $$  __$$\                                 
  '                            $$ |  $$ |$$ /  \__|                                
  '                            $$ |  $$ |$$ |$$$$\                                 
  '                            $$ |  $$ |$$ |\_$$ |                                
  '                            $$ |  $$ |$$ |  $$ |                                
  '                            $$$$$$$  |\$$$$$$  |                                
  '                            \_______/  \______/                                 
  '////////////////////////////////////////////////////////////////////////////////

  Public Sub GetData(ByVal objShape As Object)
    Dim otmp As Object
    ' Conta se esiste lo strumento BEHAVIOR per MOLLA
    With objShape
    ' A shape without a characteristic component leaves every field at its current value.
    If .Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
      otmp = .Components(EyeShapeComponentTypes.triVariable).Item(1)
      ' Get Configuration Code
      m_strDesCode = otmp.Variable(triName, 2).Value
      ' Get Wire Diameter Variable
      m_Dw = otmp.Variable(triNumber, 1).Value
      ' Get Inside Diameter Variable
      m_D = otmp.Variable(triNumber, 2).Value
      ' Get External Diameter Variable
      m_De = otmp.Variable(triNumber, 3).Value
      ' Get Free Length Variable
      m_L0 = otmp.Variable(triNumber, 4).Value
      ' Get Solid (closed) length Variable
      m_Lk = otmp.Variable(triNumber, 5).Value
      ' Get Head height
      m_Lh = otmp.Variable(triNumber, 6).Value
      ' Set Spiral Delta/ distance amoung one spiral and after variable
      m_m = otmp.Variable(triNumber, 7).Value
      ' Set Offset Start variable
      m_Oest = otmp.Variable(triNumber, 8).Value
      ' Get F0: Final Coil F(0) Variable 
      m_F0 = otmp.Variable(triNumber, 10).Value
      ' Get F1: Final Coil F(1) Variable 
      m_F1 = otmp.Variable(triNumber, 11).Value
      ' Get F2: Final Coil F(2) Variable 
      m_F2 = otmp.Variable(triNumber, 12).Value
      ' Get Fn:Final Coil F(n) Variable 
      m_Fn = otmp.Variable(triNumber, 13).Value
      ' Get L1 Variable 
      m_L1 = otmp.Variable(triNumber, 15).Value
      ' Get L2 Variable 
      m_L2 = otmp.Variable(triNumber, 16).Value
      ' Get Ln Variable 
      m_Ln = otmp.Variable(triNumber, 17).Value
      ' Get S1 Variable 
      m_S1 = otmp.Variable(triNumber, 20).Value
      ' Get S2 Variable 
      m_S2 = otmp.Variable(triNumber, 21).Value
      ' Get Sn Variable 
      m_Sn = otmp.Variable(triNumber, 22).Value
      ' Get FastMode Boolean Flag Variable
      m_bFastMode = otmp.Variable(triNumber, 30).Value
      ' Set ReverseDir Boolean Flag Variable
      m_bReverseDir = otmp.Variable(triNumber, 31).Value
      ' Get EndLess Boolean Flag Variable
      m_bEndLess = otmp.Variable(triNumber, 32).Value
      ' The type is not stored: it is the dialog's type index, 1 for an endless spring.
      m_lIDType = If(m_bEndLess, 1, 0)
      ' Get ApplyExtension Boolean Flag Variable
      m_bApplyExtension = otmp.Variable(triNumber, 33).Value
      ' Get AutoPartnumber Flag Variable
      m_iAutoPartNumber = otmp.Variable(triNumber, 34).Value
      ' Get IsImperial Flag Variable
      m_bIsImperial = otmp.Variable(triNumber, 50).Value
      ' Retrieve variable in object
      m_bAuthoredState = objShape.AuthoredState
      If objShape.KernelType = EyeShapeKernelTypes.triACIS Then
        m_bUseACIS = True
      Else
        m_bUseACIS = False
      End If
    End If
    End With

  End Sub
  ''' <summary>
  ''' Values for Shift: the callers pass meters, as this builder sets every position, size and profile, and Shift
  ''' moves a shape in the same system length units its positions are set in (as the gap passed beside them is), so
  ''' the value is taken from meters to the system length units, whatever the page's working unit.
  ''' </summary>
  Private Function convertToCentimeters(ByVal dblValue As Double) As Double
    Dim oSceneUtils As New ICAOCommon.UnitUtils

    ' Convert from meters to the system length units using the
    ' SceneUtils object
    convertToCentimeters = oSceneUtils.ConvertUnits(m_objShapePart.Page, dblValue, UNIT_METERS, UNIT_SYSTEM_LENGTH_UNITS)
  End Function

  ''' <summary>
  ''' The ratio is the sagitta divided by the chord. For example, (0,0) to (1,1) with radius 1 gives
  ''' a chord of 1.414, a sagitta of 1 − √(1 − 0.5) = 0.293 and a ratio of 0.207. A chord longer
  ''' than 2·radius takes the root of a negative number and returns NaN.
  ''' </summary>
  Private Function calcEllipticalRatioUsingRadius(ByVal dX0 As Double, ByVal dY0 As Double, ByVal dX1 As Double, ByVal dY1 As Double, ByVal dRadius As Double) As Double
    Dim dDeltaX As Double
    Dim dDeltaY As Double
    Dim dMaxSide As Double
    Dim dMinSide As Double
    Dim dRootVal As Double

    ' Applica il teorema di Pitagora per trovare il diametro della semicirconferenza ellittica
    dDeltaX = (dX1 - dX0)
    dDeltaY = (dY1 - dY0)

    'The SHORT side is calc from a radius beetween two points

    dMaxSide = Math.Sqrt(dDeltaX ^ 2 + dDeltaY ^ 2)

    'This is ELLIPSE formula:  MinSide = SQR(radius ^ 2 - (MaxSide / 2) ^ 2)

    dMinSide = Math.Sqrt(dRadius ^ 2 - (dMaxSide / 2) ^ 2)

    'Ora calcola la differenza tra il RADIUS e MinRadius che rappresenta la corsa max (from virtualcenter to MinSide) MINUS MinRadius (ELLIPSE radius)

    dRootVal = dRadius - dMinSide

    'Ora calcola il rapporto tra MISURAZIONE e SIDE MAX in modo
    'da avere per iDiRec delle unita' indipendenti dal modello di
    'misurazione e valide sul circumference = 1

    calcEllipticalRatioUsingRadius = dRootVal / dMaxSide
  End Function

End Class
End Namespace
