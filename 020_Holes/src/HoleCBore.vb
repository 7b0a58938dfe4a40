' Models a counterbored hole, threaded or plain, as a revolved subtract shape in the host CAD
' document. Its parameters live in fields and are persisted in the shape's first variable
' component. GetHoleData loads the fields from a shape and SetHoleData writes them back, so most
' entry points call GetHoleData first and then act on the fresh values. setProfileDimensions turns
' those values into the vertices of the revolved profile in page units. CreateInPart and
' UpdateShape build or rebuild the shape and its linked copies, while Update and PostUpdate react
' to edits; PostUpdate defers the thread-image rebuild to a one-shot timer. The
' IC2DProjectedThreads members report diameters, depths, flags and callout text in meters, after
' Initialize has loaded the shape.
Imports System.Runtime.InteropServices
Imports ICAOCommon.UnitUtils
Imports DordaTra
Imports ICAOCommon
Imports IPROMain
Imports interop.ICApiIronCAD

Imports System.Timers

''' <summary>
''' Exposed to COM under a fixed ProgId and Guid with no generated class interface, so callers reach
''' it through late binding or through IC2DProjectedThreads.
''' </summary>
<ProgId("Holes.HoleCBore"), ClassInterface(ClassInterfaceType.None), Guid("88D03356-D7EE-11D4-85A2-00E08110F9CF")> _
Public Class HoleCBore
    Implements ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Held in millimeters, or in inches when m_bIsImperial is set, like every length field here;
    ''' persisted in number slot 10.
    ''' </summary>
    Private m_dblD As Double            'Diametro foro
    ''' <summary>
    ''' For through holes, Update replaces this with the measured height of the part.
    ''' </summary>
    Private m_dblL As Double            'per fori ciechi profondita' foro
    ''' <summary>
    ''' setProfileDimensions forces it equal to m_dblL for through holes; it is persisted in slot 11
    ''' only for threaded holes.
    ''' </summary>
    Private m_dblLF As Double           'profondita filettatura/caratteristica
    Private m_dblP As Double            'passo filettatura
    Private m_dblAngPunta As Double     'angolo di conicita punta
    ''' <summary>
    ''' For plain holes it is added to the diameter when sizing the profile radius, and it is
    ''' persisted in slot 12 where threaded holes keep the pitch.
    ''' </summary>
    Private m_dblHToll As Double        'altezza tolleranza
    Private m_dblDInc As Double         'Diametro svasato
    Private m_dblLInc As Double         'Profondita' svasatura
    Private m_dblTaperAngle As Double	'Angolo di conicita' diametro maggiore
    Private m_bIsThread As Boolean      'True se e' un'immagine filetto
    Private m_bIsThrough As Boolean     'True se e' un foro passante
    Private m_bTypeGAS As Boolean       'diametro foro tipo GAS
    Private m_strGAS As String          'dimensione foro tipo GAS
    Private m_bCallout As Boolean       'E' stata attivata la quotatura
    Private m_bCallP As Boolean         'Determina se si deve visualizzare la P della quotatura
    Private m_bCallTd As Boolean        'Determina se si deve visualizzare la TD della quotatura
    Private m_bCallH As Boolean         'Determina se si deve visualizzare la H della quotatura 
    Private m_bCallD1 As Boolean        'Determina se si deve visualizzare la D1 della quotatura	
    Private m_bCallC As Boolean         'Determina se si deve visualizzare la direzione della quotatura
    ''' <summary>
    ''' Only stored and restored (slot 4); nothing in this class branches on it.
    ''' </summary>
    Private m_iTypeThread As Integer    'Se filettatura esterna o interna (0=IEX/INT, 1=INT,2=EXT)
    Private m_iTypeToll As Integer      'Tipo tolleranza foro M6G, M6H ecc...
    Private m_strNorma As String        'Norma foro
    Private m_strCodice As String       'Codice foro
    Private m_strDataFile As String     'Optional data
    Private m_strCallout As String		'Stringa con la quotatura
    ''' <summary>
    ''' GetHoleData loads it from number slot 6, which is 1 or 3 for threaded holes, and
    ''' ProjectionFlags builds on it.
    ''' </summary>
    Private m_lDwgTransferFlags As Long 'Gestione dell' association
    ''' <summary>
    ''' Zero means not yet assigned; SetHoleData then recovers the stored ID or generates a new one.
    ''' </summary>
    Private m_lngCompID As Long			' Identificativo univoco del componente
    ''' <summary>
    ''' Persisted as text in name slot 7, and only for through holes.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer

    ''' <summary>
    ''' Same value as the Guid attribute; UpdateShape registers it as the behavior of the shape and
    ''' each linked copy.
    ''' </summary>
    Private Const CLASS_ID As String = "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Set by Initialize when the active environment is a drawing, and read by the Callout getter
    ''' to choose the partial form.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean
    Private m_bIsImperial As Boolean
    ''' <summary>
    ''' Used only for the imperial shape name and number slot 51.
    ''' </summary>
    Private m_iThreadPerInch As Integer

    Public Property ThreadPerInch() As Integer
        Get
            Return m_iThreadPerInch
        End Get
        Set(ByVal Value As Integer)
            m_iThreadPerInch = Value
        End Set
    End Property

    Public Property IsImperial() As Boolean
        Get
            IsImperial = m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property

    Public Property CalloutP() As Boolean
        Get
            CalloutP = Me.m_bCallP
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCallP = Value
        End Set
    End Property

    Public Property CalloutTD() As Boolean
        Get
            CalloutTD = Me.m_bCallTd
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCallTd = Value
        End Set
    End Property

    Public Property CalloutH() As Boolean
        Get
            CalloutH = Me.m_bCallH
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCallH = Value
        End Set
    End Property

    Public Property CalloutD1() As Boolean
        Get
            CalloutD1 = Me.m_bCallD1
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCallD1 = Value
        End Set
    End Property

    Public Property CalloutC() As Boolean
        Get
            CalloutC = Me.m_bCallC
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCallC = Value
        End Set
    End Property

    Public Property MaxHitNumberInRayTest() As Integer
        Get
            MaxHitNumberInRayTest = m_MaxHitNumberInRayTest
        End Get
        Set(ByVal Value As Integer)
            m_MaxHitNumberInRayTest = Value
        End Set
    End Property
    Public Property GASValue() As String
        Get
            GASValue = m_strGAS
        End Get
        Set(ByVal Value As String)
            m_strGAS = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting zero lets the next SetHoleData call take the ID stored on the shape, or generate
    ''' one.
    ''' </summary>
    Public Property HoleID() As Long
        Get
            HoleID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    Public Property TaperAngle() As Double
        Get
            TaperAngle = m_dblTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dblTaperAngle = Value
        End Set
    End Property

    Public Property Diameter() As Double
        Get
            Diameter = m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property

    ''' <summary>
    ''' Values read back from the shape by GetHoleData come from slot 9 for threaded holes and slot
    ''' 11 for plain ones.
    ''' </summary>
    Public Property Depth() As Double
        Get
            Depth = m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property

    Public Property ThreadDepth() As Double
        Get
            ThreadDepth = m_dblLF
        End Get
        Set(ByVal Value As Double)
            m_dblLF = Value
        End Set
    End Property

    Public Property ThreadPitch() As Double
        Get
            ThreadPitch = m_dblP
        End Get
        Set(ByVal Value As Double)
            m_dblP = Value
        End Set
    End Property

    Public Property BottomAngle() As Double
        Get
            BottomAngle = m_dblAngPunta
        End Get
        Set(ByVal Value As Double)
            m_dblAngPunta = Value
        End Set
    End Property

    Public Property HToll() As Double
        Get
            HToll = m_dblHToll
        End Get
        Set(ByVal Value As Double)
            m_dblHToll = Value
        End Set
    End Property

    Public Property CounterDiameter() As Double
        Get
            CounterDiameter = m_dblDInc
        End Get
        Set(ByVal Value As Double)
            m_dblDInc = Value
        End Set
    End Property

    Public Property CounterDepth() As Double
        Get
            CounterDepth = m_dblLInc
        End Get
        Set(ByVal Value As Double)
            m_dblLInc = Value
        End Set
    End Property

    Public Property isThread() As Boolean
        Get
            isThread = m_bIsThread
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThread = Value
        End Set
    End Property

    Public Property isThrough() As Boolean
        Get
            isThrough = m_bIsThrough
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThrough = Value
        End Set
    End Property

    Public Property isTypeGAS() As Boolean
        Get
            isTypeGAS = m_bTypeGAS
        End Get
        Set(ByVal Value As Boolean)
            m_bTypeGAS = Value
        End Set
    End Property

    Public Property Norme() As String
        Get
            Norme = m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Code = m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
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

    Public Property ThreadID() As Integer
        Get
            ThreadID = m_iTypeThread
        End Get
        Set(ByVal Value As Integer)
            m_iTypeThread = Value
        End Set
    End Property

    Public Property TollID() As Integer
        Get
            TollID = m_iTypeToll
        End Get
        Set(ByVal Value As Integer)
            m_iTypeToll = Value
        End Set
    End Property

    Public Property TransferFlags() As Long
        Get
            TransferFlags = Me.m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            Me.m_lDwgTransferFlags = Value
        End Set
    End Property

    Public Property isCallout() As Boolean
        Get
            isCallout = m_bCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bCallout = Value
        End Set
    End Property

    Public Property Callout() As String
        Get
            Callout = m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter also rewrites m_strCallout, so reading it changes the stored text; non-threaded
    ''' holes or a disabled callout always yield an empty string.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Dim strThread As String
            If m_bIsThread And m_bCallout Then
                ' Prefix is "M" for metric, "G" for GAS sizes and empty for imperial; the later
                ' checks override the earlier ones.
                strThread = "M"

                If m_bTypeGAS Then
                    strThread = "G"
                End If

                If m_bIsImperial Then
                    strThread = ""
                End If

                ' With an empty callout, code "10" and pitch 1.5 this gives "M10 x 1.5"; the
                ' Replace turns a comma decimal separator, from locales that use one, into a dot.
                If m_strCallout = "" Then
                    m_strCallout = strThread & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
                ElseIf Not m_strCallout.Contains("x") Then
                    If m_bPlacingOnICD = True Then
                        m_strCallout = strThread & m_strCodice & " x "
                    End If
                End If
            Else
                m_strCallout = ""
            End If
            IC2DProjectedThreads_Callout = m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' The inner diameter is the major diameter minus one pitch, e.g. D 10 mm and P 1.5 mm give
    ''' 0.0085 m inner and 0.010 m outer. Always returns True.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        Dim objUnits As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            InnerDiameter = objUnits.ConvertUnits(Nothing, m_dblD - m_dblP, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
            OuterDiameter = objUnits.ConvertUnits(Nothing, m_dblD, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
        Else
            InnerDiameter = objUnits.ConvertUnits(Nothing, m_dblD - m_dblP, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
            OuterDiameter = objUnits.ConvertUnits(Nothing, m_dblD, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
        End If
        Return True
    End Function


    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        ' Through holes report an infinite depth; the depth value is still filled in from m_dblL.
        bHoleDepthIsFinite = Not m_bIsThrough

        Dim objUnits As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dHoleDepth = objUnits.ConvertUnits(Nothing, m_dblL, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
            dCounterboreDepth = objUnits.ConvertUnits(Nothing, m_dblLInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
            dCounterboreDiameter = objUnits.ConvertUnits(Nothing, m_dblDInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
        Else
            dHoleDepth = objUnits.ConvertUnits(Nothing, m_dblL, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
            dCounterboreDepth = objUnits.ConvertUnits(Nothing, m_dblLInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
            dCounterboreDiameter = objUnits.ConvertUnits(Nothing, m_dblDInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
        End If

        ' Countersink values are always zero because this shape only has a counterbore.
        dCountersinkDiameter = 0
        dCountersinkAngle = 0
        If bWantAnglesInDegrees Then
            dBottomAngle = m_dblAngPunta
        Else
            ' The bottom angle is stored in degrees; e.g. 118 becomes 118·π/180 ≈ 2.0595 radians
            ' when radians are requested.
            dBottomAngle = m_dblAngPunta * Math.PI / 180
        End If
        Return True
    End Function

    ''' <summary>
    ''' Always reports a hole, never an external thread, and always succeeds.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        IsHole = True
        Return True
    End Function


    ''' <summary>
    ''' The thread starts below the counterbore, so its length is the thread depth minus the
    ''' counterbore depth. For example, LF 20 mm and LInc 6 mm give a length of 0.014 m and an
    ''' offset of 0.006 m.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        Dim objUnits As New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            Length = objUnits.ConvertUnits(Nothing, m_dblLF - m_dblLInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
            OffsetDistance = objUnits.ConvertUnits(Nothing, m_dblLInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_METERS)
        Else
            Length = objUnits.ConvertUnits(Nothing, m_dblLF - m_dblLInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
            OffsetDistance = objUnits.ConvertUnits(Nothing, m_dblLInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_METERS)
        End If
        Return True
    End Function


    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation
        ' Initialize runs first so the getters that follow read fields freshly loaded from Shape;
        ' the chain stops at the first step returning False and leaves the later ByRef outputs
        ' untouched.
        Dim bReturn As Boolean = True
        If bReturn Then bReturn = IC2DProjectedThreads_Initialize(Shape)
        If bReturn Then bReturn = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bReturn Then bReturn = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bReturn Then bReturn = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bReturn Then bReturn = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bReturn Then bReturn = IC2DProjectedThreads_GetIsHole(IsHole)
        If bReturn Then bReturn = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        Return bReturn
    End Function

    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        ' Passed through unchanged in degrees, with no unit conversion.
        Angle = m_dblTaperAngle
        Return True
    End Function


    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        ' A tapered projection is reported only for blind holes with a nonzero bottom angle.
        If m_bIsThrough Or m_dblAngPunta = 0 Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If
        Return True
    End Function


    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        ' The thread axis is always reported as the negative Z direction, matching the profile
        ' built downward from zero by setProfileDimensions.
        VecX = 0
        VecY = 0
        VecZ = -1
        Return True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            Dim lTemp As Integer
            'ICTHREAD_VALUE_FLAG_MIN_DIA           = 2
            'ICTHREAD_VALUE_FLAG_MAX_DIA           = 4
            'ICTHREAD_VALUE_FLAG_POSITION          = 8
            'ICTHREAD_VALUE_FLAG_GENERAL          = 16
            'ICTHREAD_VALUE_FLAG_TAPER            = 32
            'ICTHREAD_VALUE_FLAG_IS_THREAD        = 64
            'ICTHREAD_VALUE_FLAG_THREAD_DIRECTION = 128
            'ICTHREAD_VALUE_FLAG_IS_HOLE          = 256

            'ICHOLE_VALUE_FLAG_HOLE_DEPTH      = 1
            'ICHOLE_VALUE_FLAG_IS_TAPER_SHAPED = 2
            'ICHOLE_VALUE_FLAG_COUNTERBORE     = 4
            'ICHOLE_VALUE_FLAG_COUNTERSINK     = 8

            lTemp = 1 Or 2
            ' The base value 1 Or 2 is 3; a nonzero bottom angle such as 118 adds 64, giving 67.
            If m_dblAngPunta <> 0 Then
                lTemp = lTemp Or 64
            End If
            Return (lTemp)
        End Get
    End Property

    ''' <summary>
    ''' Loads the hole from Shape and then detects whether the host is in the drawing environment.
    ''' If GetHoleData fails, the function falls through and returns the default False.
    ''' </summary>
    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        If GetHoleData(Shape) Then
            m_bPlacingOnICD = False
            Dim app = Shape.application
            Dim iapi As IZBaseApp = Nothing
            ' Failures to reach the application or its environment are swallowed, so
            ' m_bPlacingOnICD simply stays False.
            Try
                iapi = app.ZIronCADApp
                Try
                    If (iapi.EnvironmentMgr.ActiveEnvironment.EnvType = eZEnvType.Z_ENV_DRAWING) Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
            Return True
        Else
        End If
    End Function

    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            Dim lTemp As Integer
            'ICALLOUT_VALUE_FLAG_MIN_DIA           = 2
            'ICALLOUT_VALUE_FLAG_MAX_DIA           = 4
            'ICALLOUT_VALUE_FLAG_POSITION          = 8
            'ICALLOUT_VALUE_FLAG_GENERAL          = 16
            'ICALLOUT_VALUE_FLAG_TAPER            = 32

            If (m_lDwgTransferFlags And 2) <> 0 Then
                lTemp = m_lDwgTransferFlags Or 4
            Else
                lTemp = m_lDwgTransferFlags
            End If
            If m_dblTaperAngle <> 0 Then
                lTemp = lTemp Or 8
            End If

            Return (lTemp)
        End Get
    End Property

    ''' <summary>
    ''' Handles a double-click on the hole by opening the hole dialog in edit mode for that shape,
    ''' after checking that no other dialog of the host process is open and checking the license
    ''' state.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim objIExecCheck As New IPROMain.IPROLic
        Dim BaseApp As IZBaseApp
        Dim dlgX As dlgHoles
        Dim iProcessID As Integer
        Dim hParentHWND As Win32HWNDWrapper
        Dim objICDialogs As New IPROGetICOpenDialogs.GetICOpenWindows()

        Dim lngLicInfoGetS As Long
        Dim lngLicInfo As Long
        Dim bIsValidKeyWExpDate As Boolean = False

        lngLicInfoGetS = 0
        lngLicInfo = 0

        Dim tmp = objShapeHole.application
        BaseApp = Nothing
        Try
            ' The ZIronCADApp property is tried first; if it is missing or fails, BaseApp stays
            ' Nothing and ZInovateApp is tried next.
            BaseApp = tmp.ZIronCADApp
        Catch exCCAD As Exception
        End Try

        Try
            If (BaseApp Is Nothing) Then
                BaseApp = tmp.ZInovateApp 'Per la LTI
            End If
        Catch exT As Exception
        End Try


        ' The process ID is used only to ask whether any host dialog is still open; if one is,
        ' nothing happens.
        iProcessID = BaseApp.GetProcessID
        If (objICDialogs.AreAllDialogsClosed(iProcessID) = False) Then
            Return
        End If
        'Chiave USB
        If (objIExecCheck.IsIronCADAddinVersion) Then
            objIExecCheck.SilentMode = False ' perche' in versione IronCAD visualizza le informazioni circa la licenza e relativa scadenza
            Dim res As IPROMain.IPROLic.LicenseAddinType = objIExecCheck.VerifyIronCADAddInLicense(BaseApp)

            ' Only the Full result marks the license valid; any other result leaves
            ' bIsValidKeyWExpDate False.
            Select Case res
                Case Is = IPROMain.IPROLic.LicenseAddinType.Full
                    bIsValidKeyWExpDate = True
                Case Is = IPROMain.IPROLic.LicenseAddinType.Full
                    bIsValidKeyWExpDate = True
            End Select
        Else
            objIExecCheck.SilentMode = True
            ' Reads the license file from the application folder without showing messages; the
            ' function result and the value returned through lngLicInfo are compared below.
            lngLicInfoGetS = objIExecCheck.verifyLicense(String.Concat(GetAppFolder(), "\IronPROXT.lic"), "", lngLicInfo)

            ' The license counts as valid only when the difference of the two returned values
            ' equals this fixed constant.
            If (lngLicInfoGetS - lngLicInfo) <> 15061985 Then
                bIsValidKeyWExpDate = False
            Else
                bIsValidKeyWExpDate = True
            End If
        End If

        ' The dialog gets the application, the shape and edit mode; an invalid license is passed
        ' as LicenseExpired rather than stopping the dialog.
        dlgX = New dlgHoles
        dlgX.IZBaseApp = BaseApp
        dlgX.ShapeHole = objShapeHole
        dlgX.OnEdit = True
        dlgX.LicenseExpired = Not (bIsValidKeyWExpDate)
        Dim tmpW = objShapeHole.application
        ' iProcessID is reused to hold the host main window handle, which is wrapped as the owner
        ' window of the dialog.
        iProcessID = tmpW.hwnd
        hParentHWND = New Win32HWNDWrapper(CType(iProcessID, IntPtr))
        dlgX.Show(hParentHWND)
    End Sub

    'Invocato dall'evento MouseUp
    Public Sub PostUpdate(ByRef Shape As Object)
        ' Any exception in this handler is swallowed, so a failed update never propagates to the
        ' mouse event.
        Try
            If Shape Is Nothing Then
                Exit Sub
            End If

            ' Fixed 3012: the TRIM command crashes IronCAD
            If CanUpdate(Shape) = False Then
                Exit Sub
            End If

            'Aumenta il contatore
            'in modo che non si verifichino casini
            'nell' event handler OnComponentChange
            IncrementUpdateLocks()

            ' The lock counter has just been raised, so the read below runs while the
            ' component-change handler is held off; the Finally block lowers the counter again
            ' even if GetHoleData throws.
            Dim bPostUpdate As Boolean = False

            Try
                If (GetHoleData(Shape)) Then        'HoleData
                    If (Me.m_bIsThread = True) Then    'se e' un filetto
                        bPostUpdate = True
                    End If
                End If
            Finally
                'decrementa il contatore
                DecrementUpdateLocks()
            End Try

            If (bPostUpdate) Then

                ' A 100 ms one-shot System.Timers.Timer runs the rebuild on a thread-pool thread,
                ' after the current mouse event has returned.
                Dim aTimer As New System.Timers.Timer(100)
                ' Hook up the Elapsed event for the timer. Each timer rebuilds the shape of its
                ' own call, not whatever shape the field holds when it fires.
                Dim objShape As Object = Shape
                AddHandler aTimer.Elapsed, Sub(source As Object, e As ElapsedEventArgs) OnTimedEvent(objShape)

                ' AutoReset is set to False so the handler runs only once per PostUpdate call.
                aTimer.Enabled = True
                aTimer.AutoReset = False
                'When Elapsed fires, then call it.
            End If

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' A fresh HoleCBore does the work, so the fields of the instance that scheduled the timer are
    ''' not read or changed; UpdateThread reloads everything from objShape.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal objShape As Object)

        Dim objHoleCBore As HoleCBore
        objHoleCBore = New HoleCBore()
        objHoleCBore.UpdateThread(objShape)
    End Sub


    ''' <summary>
    ''' Rebuilds the thread image only when the shape holds hole data, the depth is positive and the
    ''' hole is threaded. The radius passed is half of D minus P, the pitch is passed unchanged, and
    ''' all values stay in the hole's own units.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)

        If (GetHoleData(Shape)) AndAlso (Me.m_dblL > 0) AndAlso (Me.m_bIsThread) Then    'se e' un filetto
            If (Me.m_dblTaperAngle <> 0) Then
                Dim dblExtra As Double
                ' The taper widens the radius by depth times tan(angle). For example, L 20 and a
                ' 1° taper add 20·0.017455 ≈ 0.349, so D 10 and P 1.5 give 4.25 + 0.349 ≈ 4.599.
                dblExtra = Me.m_dblL * Math.Tan(System.Math.PI / 180 * Me.m_dblTaperAngle)
                SetThreadImageNEW(Shape, (Me.m_dblD - Me.m_dblP) / 2 + dblExtra, Me.m_dblLInc + 0.01, Me.m_dblP)
            Else
                ' Without a taper, the depth value sits 5% of the way from the counterbore toward
                ' the bottom; e.g. L 20 and LInc 6 give 6 + 14·0.05 = 6.7.
                SetThreadImageNEW(Shape, (Me.m_dblD - Me.m_dblP) / 2, Me.m_dblLInc + Math.Abs(Me.m_dblL - Me.m_dblLInc) * 0.05, Me.m_dblP)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a through hole's depth equal to the current height of the material it passes through;
    ''' blind holes and shapes without hole data are left alone, and exceptions are swallowed.
    ''' </summary>
    Public Sub Update(ByRef shape As Object)
        Try
            If GetHoleData(shape) Then        'HoleData
                If (Me.m_bIsThrough) Then    'se e' un foro passante
                    Dim dblHeight As Double
                    Dim objUnits As ICAOCommon.UnitUtils

                    ' The measured height comes in page units and is converted through centimeters
                    ' into millimeters or inches, matching the units of m_dblL.
                    dblHeight = GetThroughHoleHeight(shape)
                    objUnits = New ICAOCommon.UnitUtils
                    If (Not m_bIsImperial) Then
                        dblHeight = objUnits.ConvertUnits(shape.Page, dblHeight, ICUnit.UNIT_PAGEUNITS, ICUnit.UNIT_CENTIMETERS)
                        dblHeight = objUnits.ConvertUnits(shape.Page, dblHeight, ICUnit.UNIT_CENTIMETERS, ICUnit.UNIT_MILLIMETERS)
                    Else
                        dblHeight = objUnits.ConvertUnits(shape.Page, dblHeight, ICUnit.UNIT_PAGEUNITS, ICUnit.UNIT_CENTIMETERS)
                        dblHeight = objUnits.ConvertUnits(shape.Page, dblHeight, ICUnit.UNIT_CENTIMETERS, ICUnit.UNIT_INCHES)
                    End If
                    ' A non-positive height is ignored. Only a changed height rewrites the profile
                    ' and the stored data, which keeps repeated calls from rewriting an unchanged
                    ' shape.
                    If (dblHeight > 0) Then
                        If (dblHeight <> m_dblL) Then
                            Me.m_dblL = dblHeight
                            Me.m_dblLF = Me.m_dblL
                            setProfileDimensions(shape)
                            SetHoleData(shape)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region " Create "
    ''' <summary>
    ''' Returns Nothing when objPart is Nothing; otherwise adds a turn shape to the first history
    ''' component and returns it after UpdateShape has applied the current fields.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objComp As Object
        Dim objShape As Object
        Dim objVar As Object

        CreateInPart = Nothing

        If Not objPart Is Nothing Then

            'Crea il primo component
            objComp = objPart.Components(EyeShapeComponentTypes.triHistory).Item(1)
            'Crea la shape
            objShape = objComp.Shapes(EyeShapeTypes.triTurnShape).Add
            objVar = objShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
            ' Setting the sweep to subtract makes the revolved profile cut material from the part
            ' instead of adding it.
            objVar.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

            'Aggiorna la shape
            UpdateShape(objShape)

            CreateInPart = objShape

        End If
    End Function

    ''' <summary>
    ''' Applies the current fields to objIShape and to every shape in its Links collection. The
    ''' steps are: naming, profile vertices, persisted data and behavior registration, then a page
    ''' update and, for threaded holes, a rebuild of the thread image.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim objIComp As Object
        Dim i As Long
        Dim lCount2 As Long
        Dim lCount3 As Long
        Dim lCount4 As Long

        Dim bOldVersion As Boolean
        Dim objIChildShape As Object
        Dim lChildCount As Long

        Dim strShapeName As String

        bOldVersion = False

        ' Shapes whose stored hole version is below 6 are first regenerated with
        ' CreateHoleNewVersion, together with each linked copy, before the usual update runs.
        If getHoleVersion(objIShape) < 6 Then
            bOldVersion = True
        End If


        If bOldVersion Then
            CreateHoleNewVersion(objIShape, Me.m_dblD, Me.m_dblL)
            objIComp = objIShape.Links
            lChildCount = objIComp.Count
            For i = 1 To lChildCount
                objIChildShape = objIComp.Item(i)
                CreateHoleNewVersion(objIChildShape, Me.m_dblD, Me.m_dblL)
            Next i
        End If


        'Caso di foro non filetto
        If Not (Me.isThread) Then
            If Not (Me.m_bTypeGAS) Then
                ' Str puts a leading space before positive numbers, so this name gets two spaces
                ' before the diameter; the threaded names below Trim that space away.
                strShapeName = "CBHole " & Str(Me.m_dblD)        'Imposta il nome dell' oggetto
            Else
                strShapeName = "CBHole " & Me.m_strGAS
            End If
        Else
            'Caso di foro filetto
            If Not (m_bIsImperial) Then
                If Not (Me.m_bTypeGAS) Then
                    ' Str drops the leading zero of fractions, so a pitch below 1 gets "x0"
                    ' prepended. For example, D 4 and P 0.7 give "CBHole M4x0.7" instead of
                    ' "CBHole M4x.7".
                    If m_dblP >= 1 Then
                        strShapeName = "CBHole M" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(Me.m_dblP))
                    Else
                        strShapeName = "CBHole M" & Trim(Str(Me.m_dblD)) & "x0" & Trim(Str(Me.m_dblP))
                    End If
                Else
                    If m_dblP >= 1 Then
                        strShapeName = "CBHole G" & Trim(Me.m_strGAS) & "x" & Trim(Str(Me.m_dblP))
                    Else
                        strShapeName = "CBHole G" & Trim(Me.m_strGAS) & "x0" & Trim(Str(Me.m_dblP))
                    End If
                End If
            Else
                ' Imperial names carry threads per inch instead of the pitch and have no space
                ' after "CBHole", e.g. D 0.25 and 20 TPI give "CBHole.25x20".
                strShapeName = "CBHole" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(Me.m_iThreadPerInch))
            End If

        End If
        'la nuova funzionalita' permette di modificare anche lo shape.name 
        '(interessante nella versione IPROItem)
        SetShapeAndLinkNames(objIShape, strShapeName)
        ' Each linked copy gets the same profile, hole data and behavior as the main shape, so
        ' editing one hole keeps all its copies identical.
        setProfileDimensions(objIShape)
        objIComp = objIShape.Links
        lCount2 = objIComp.Count
        For i = 1 To lCount2
            Me.setProfileDimensions(objIComp.Item(i))
        Next i

        SetHoleData(objIShape)

        objIComp = objIShape.Links
        lCount3 = objIComp.Count
        For i = 1 To lCount3
            Me.SetHoleData(objIComp.Item(i))
        Next i

        SetShapeBehavior(objIShape, CLASS_ID)

        objIComp = objIShape.Links
        lCount4 = objIComp.Count
        For i = 1 To lCount4
            SetShapeBehavior(objIComp.Item(i), CLASS_ID)
        Next
        ' The page is updated before old thread images are removed and again before threads are
        ' rebuilt, so each later step works on regenerated geometry.
        objIShape.Page.Update()

        ' Thread images on old-version shapes and their links are cleared before the rebuild
        ' below, so no thread image from the earlier format remains.
        If (bOldVersion) Then
            'In questo caso elimino il thread image
            'da tutti gli shapes, perche' una vecchia
            'versione di Iron PRO disegnava fori a parte.
            ResetThreadImageNEW(objIShape)
            Dim nCurI As Long, lCountImage As Long
            ' objIComp still holds the Links collection read just before registering behaviors.
            lCountImage = objIComp.Count
            For nCurI = 1 To lCountImage
                Dim objI As Object
                objI = objIComp
                objIChildShape = objI.Item(nCurI)
                ResetThreadImageNEW(objIChildShape)
                objI.Item(nCurI) = objIChildShape
            Next nCurI
        End If

        objIShape.Page.Update()

        'Ricostruisce il filetto
        If (Me.m_bIsThread) Then
            ' Threads are rebuilt directly here rather than through the PostUpdate timer.
            UpdateThread(objIShape)
            Dim nCurI As Long, lCount As Long
            lCount = objIComp.Count
            For nCurI = 1 To lCount
                Me.UpdateThread(objIComp.Item(nCurI))
            Next nCurI
        End If
    End Sub

#End Region

#Region "GetHoleInformationsByShape"
    'Estrae le informazioni sul foro
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        ' Loads the fields from objShape; if the shape holds no counterbore data, it returns the
        ' default False and leaves the fields unchanged.
        If GetHoleData(objShape) Then
            Return True
        End If
    End Function
#End Region


#Region "HoleData"

    '***********************************************************************
    'Imposta le dimensioni del profilo del foro
    '***********************************************************************
    Private Sub setProfileDimensions(ByVal objShape As Object)
        Dim objComp, objShapeEx As Object
        Dim i As Integer
        Dim dblDiam As Double, dblDiamCB2 As Double, dblTaperExtra As Double
        Dim dblDiamCBLF As Double, dblDiamCBP As Double, dblDiamCBH As Double
        Dim dblDiamCB As Double, dblPosX As Double
        Dim dblTaperCB As Double, dblTaperL As Double

        Dim objParentObj As Object

        Dim pC As ICAOCommon.UnitUtils

        objComp = Nothing

        ' A through hole's thread always spans the full depth, so the thread-depth field is
        ' overwritten before the values are converted.
        If Me.m_bIsThrough Then
            Me.m_dblLF = Me.m_dblL
        End If

        objParentObj = objShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objShapeEx = objParentObj.Profile

        ' The loop stops at the first path that is ordinary geometry, or at one with more than 6
        ' curves. If none qualifies, objComp is left on the last path.
        For i = 1 To objShapeEx.Components(EyeShapeComponentTypes.triPath).Count
            objComp = objShapeEx.Components(EyeShapeComponentTypes.triPath).Item(i)
            If (((objComp.Construction <> EyeScalarBTypes.triConstructionGeometry) And (objComp.Construction <> EyeScalarBTypes.triInfiniteConstruction))) And (objComp.Construction <> EyeScalarBTypes.triReferencePath) Or (objComp.NumberOfCurves > 6) Then
                Exit For
            End If
        Next i


        'ora ho il puntatore a un qualunque segmento valido non ausiliario
        'oppure ho terminato il ciclo

        'Leggi i paramentri 
        pC = New UnitUtils

        ' All lengths are converted into the page units of the document, because the profile
        ' vertices are set in those units.
        If Not (m_bIsImperial) Then 'Converte nelle unita' di misura del documento
            dblDiam = pC.ConvertUnits(objShape.page, Me.m_dblD, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBLF = pC.ConvertUnits(objShape.page, Me.m_dblL, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBH = pC.ConvertUnits(objShape.page, Me.m_dblLF, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBP = pC.ConvertUnits(objShape.page, Me.m_dblP, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblDiamCB2 = pC.ConvertUnits(objShape.page, Me.m_dblHToll, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblDiamCB = pC.ConvertUnits(objShape.page, Me.m_dblDInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
            dblPosX = pC.ConvertUnits(objShape.page, Me.m_dblLInc, ICUnit.UNIT_MILLIMETERS, ICUnit.UNIT_PAGEUNITS)
        Else
            dblDiam = pC.ConvertUnits(objShape.page, Me.m_dblD, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBLF = pC.ConvertUnits(objShape.page, Me.m_dblL, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBH = pC.ConvertUnits(objShape.page, Me.m_dblLF, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblDiamCBP = pC.ConvertUnits(objShape.page, Me.m_dblP, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblDiamCB2 = pC.ConvertUnits(objShape.page, Me.m_dblHToll, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblDiamCB = pC.ConvertUnits(objShape.page, Me.m_dblDInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
            dblPosX = pC.ConvertUnits(objShape.page, Me.m_dblLInc, ICUnit.UNIT_INCHES, ICUnit.UNIT_PAGEUNITS)
        End If

        'Raggio del foro rispetto al riferimento lasciato al centro del cerchio
        If (Not (Me.m_bIsThread)) Then
            ' A plain hole uses half of the diameter plus the tolerance height as its radius. A
            ' threaded hole uses half of D minus P, e.g. (10 − 1.5)/2 = 4.25 for M10x1.5.
            dblTaperExtra = (dblDiam + dblDiamCB2) / 2
        Else
            dblTaperExtra = (dblDiam - dblDiamCBP) / 2
        End If

        ' Taper offsets are tan(angle) times the counterbore depth and times the full depth; with
        ' no taper both stay 0.
        If Me.m_dblTaperAngle <> 0 Then
            dblTaperCB = dblPosX * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
            dblTaperL = dblDiamCBLF * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
        End If

        ' Vertex k has a radial coordinate (1,k) and an axial coordinate (2,k). The axis starts at
        ' 0 and goes negative downward; vertex 0 is on the axis at the top and vertex 6 is the
        ' tip.
        With objComp
            'Imposta i vari parametri.
            .Variable(1, 0).Value = 0
            .Variable(2, 0).Value = 0

            ' Vertices 1 and 2 outline the counterbore: at the top, the counterbore radius is
            ' widened by its taper offset; at depth −LInc, the radius is the plain counterbore
            ' radius.
            .Variable(1, 1).Value = dblDiamCB / 2 + dblTaperCB
            .Variable(2, 1).Value = 0

            .Variable(1, 2).Value = dblDiamCB / 2
            .Variable(2, 2).Value = -dblPosX

            ' Vertex 3 steps in to the hole radius at the counterbore floor, widened by the
            ' full-depth taper offset.
            .Variable(1, 3).Value = dblTaperExtra + dblTaperL
            .Variable(2, 3).Value = -dblPosX

            ' For plain holes, vertex 4 repeats vertex 3 and vertex 5 is at the hole radius at
            ' full depth, so the wall is one segment.
            If (Not Me.isThread) Then
                .Variable(1, 4).Value = .Variable(1, 3).Value
                .Variable(2, 4).Value = .Variable(2, 3).Value
                .Variable(1, 5).Value = dblTaperExtra
                .Variable(2, 5).Value = -dblDiamCBLF
            Else
                ' When the thread stops short of the bottom, vertex 4 marks the thread end at
                ' depth −LF with a radius 0.05% smaller, then vertex 5 continues at the plain
                ' radius to full depth L. In this branch the taper offset is recomputed from L −
                ' LF.
                If Me.m_dblL <> Me.m_dblLF Then
                    If m_dblTaperAngle <> 0 Then
                        'se c'e' la taperangle si deve adattare
                        'alla dimensione effettiva della profondita' del profilo
                        dblTaperL = (dblDiamCBLF - dblDiamCBH) * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                        .Variable(1, 4).Value = (dblTaperExtra + dblTaperL) * 0.9995
                        .Variable(2, 4).Value = -dblDiamCBH
                    Else
                        .Variable(1, 4).Value = dblTaperExtra * 0.9995
                        .Variable(2, 4).Value = -dblDiamCBH
                    End If
                    .Variable(1, 5).Value = dblTaperExtra
                    .Variable(2, 5).Value = -dblDiamCBLF
                Else
                    ' When the thread depth equals the full depth, vertices 4 and 5 coincide at
                    ' the thread depth.
                    .Variable(1, 4).Value = dblTaperExtra
                    .Variable(2, 4).Value = -dblDiamCBH
                    .Variable(1, 5).Value = dblTaperExtra
                    .Variable(2, 5).Value = -dblDiamCBH
                End If
            End If

            'Punta del foro
            dblDiam = 0

            ' The tip length is radius / tan(angle/2). For example, radius 4.25 and a 118° angle
            ' give 4.25 / tan 59° ≈ 2.554 below the full depth; a zero angle leaves a flat bottom
            ' on the axis.
            If (Me.m_dblAngPunta > 0) Then dblDiam = (dblTaperExtra) / (Math.Tan((Math.PI / 180) * Me.m_dblAngPunta / 2))
            .Variable(1, 6).Value = 0
            .Variable(2, 6).Value = -(dblDiamCBLF + dblDiam)
        End With
    End Sub

    'Scrive tutti i parametri della shape
    Private Sub SetHoleData(ByVal objShape As Object)
        ' Writes every field into the shape's first variable component, creating it if absent;
        ' GetHoleData reads back the same slots.
        Dim o As Object

        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0) Then
            o = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            o = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        ' The ID is kept once known. When it is zero, the value already on the shape is used, and
        ' a new unique ID is generated only if that is also zero.
        If m_lngCompID = 0 Then
            m_lngCompID = o.Variable(EyeVariableComponentVariables.triNumber, 2).Value

            'Se non esiste il componente con l' ID salvato
            'Crealo
            If m_lngCompID = 0 Then
                m_lngCompID = GenerateUniqueID()
            End If
        End If

        'Imposta il codice della shapes
        'Questa parte deve rimanere la prima per funzionare correttamente	
        o.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"         'Holes Data
        o.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2009             'Holes ID
        o.Variable(EyeVariableComponentVariables.triName, 1).Value = "HoleCounterbore" 'Holes Data
        o.Variable(EyeVariableComponentVariables.triName, 2).Value = ""                'Data
        o.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2009             'Holes ID
        ' Type 2 in number slot 1 is exactly what GetHoleData checks before it will load the
        ' shape.
        o.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 2                'Holes Type
        o.Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID) ' Identificativo univoco del componente
        ' Booleans are stored through CInt, so True is saved as -1 and False as 0.
        o.Variable(EyeVariableComponentVariables.triNumber, 3).Value = CInt(m_bTypeGAS) 'Dimensione filetto tipo GAS
        o.Variable(EyeVariableComponentVariables.triNumber, 4).Value = Me.m_iTypeThread 'Filettatura esterna o interna
        o.Variable(EyeVariableComponentVariables.triNumber, 5).Value = Me.m_iTypeToll   'Tipo tolleranza foro M6,M7,M6G, M6H ecc...
        o.Variable(EyeVariableComponentVariables.triNumber, 19).Value = Me.m_dblTaperAngle	'Angolo di conicita' diametro maggiore
        ' Slot 6 stores 3 for a threaded hole with a callout, 1 for a threaded hole without one,
        ' and 0 for a plain hole. GetHoleData treats any positive value as threaded, treats 3 as a
        ' callout, and copies the value into the transfer flags.
        If (Me.m_bIsThread) Then                            'Se si tratta di un filetto
            If (Me.m_bCallout) Then
                o.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 3           'Tipo di quotatura
            Else
                o.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 1           'Tipo di quotatura				
            End If
            o.Variable(EyeVariableComponentVariables.triName, 6).Value = m_strCallout  'Stringa della quotatura
            o.Variable(EyeVariableComponentVariables.triNumber, 11).Value = Me.m_dblLF  'lLF
            o.Variable(EyeVariableComponentVariables.triNumber, 12).Value = Me.m_dblP   'dblPitch
            o.Variable(EyeVariableComponentVariables.triNumber, 9).Value = Me.m_dblL    'L
        Else
            'Salva l' informazione che quella shape non contiene un filetto
            o.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 0           'Tipo di quotatura
            o.Variable(EyeVariableComponentVariables.triName, 6).Value = ""           'Stringa della quotatura
            ' For plain holes, slots 11 and 12 hold the depth and the tolerance height, so their
            ' meaning depends on slot 6.
            o.Variable(EyeVariableComponentVariables.triNumber, 11).Value = Me.m_dblL  'L
            o.Variable(EyeVariableComponentVariables.triNumber, 12).Value = Me.m_dblHToll   'dblPitch

        End If

        If (Me.m_bIsThrough) Then
            o.Variable(EyeVariableComponentVariables.triNumber, 7).Value = 1                   ' Foro passante
            ' Str adds a leading space to the count; GetHoleData reads it back with Val, which
            ' skips that space.
            o.Variable(EyeVariableComponentVariables.triName, 7).Value = Str(Me.m_MaxHitNumberInRayTest)
        Else
            o.Variable(EyeVariableComponentVariables.triNumber, 7).Value = 0
            o.Variable(EyeVariableComponentVariables.triName, 7).Value = ""
        End If
        o.Variable(EyeVariableComponentVariables.triNumber, 8).Value = Me.m_dblAngPunta	'Angolo sulla punta del foro
        o.Variable(EyeVariableComponentVariables.triNumber, 10).Value = Me.m_dblD			'Diametro foro
        o.Variable(EyeVariableComponentVariables.triName, 13).Value = Me.m_strNorma		'Descrizione della norma utilizzata
        o.Variable(EyeVariableComponentVariables.triName, 14).Value = Me.m_strCodice 	'Codice del componente della norma utilizzata
        o.Variable(EyeVariableComponentVariables.triName, 15).Value = Me.m_strDataFile 	'Optional data to save
        o.Variable(EyeVariableComponentVariables.triNumber, 16).Value = Me.m_dblDInc		'Diametro svasatura
        o.Variable(EyeVariableComponentVariables.triNumber, 17).Value = Me.m_dblLInc		'Profondita' svasatura

        ' Callout display flags are stored as -1 or 0 in slots 25 to 29 and become Booleans again
        ' when read back.
        o.Variable(EyeVariableComponentVariables.triNumber, 25).Value = CInt(Me.m_bCallP)
        o.Variable(EyeVariableComponentVariables.triNumber, 26).Value = CInt(Me.m_bCallTd)
        o.Variable(EyeVariableComponentVariables.triNumber, 27).Value = CInt(Me.m_bCallH)
        o.Variable(EyeVariableComponentVariables.triNumber, 28).Value = CInt(Me.m_bCallD1)
        o.Variable(EyeVariableComponentVariables.triNumber, 29).Value = CInt(Me.m_bCallC)

        o.Variable(EyeVariableComponentVariables.triNumber, 50).Value = CInt(Me.m_bIsImperial)
        o.Variable(EyeVariableComponentVariables.triNumber, 51).Value = m_iThreadPerInch
    End Sub

    ''' <summary>
    ''' Fills the fields only when the first variable component exists and its type slot is 2.
    ''' Otherwise it returns the default False and leaves every field as it was.
    ''' </summary>
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        Dim o As Object
        If (objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0) Then
            o = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

            If (o.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 2) Then
                m_lngCompID = o.Variable(EyeVariableComponentVariables.triNumber, 2).Value
                Me.m_bTypeGAS = (o.Variable(EyeVariableComponentVariables.triNumber, 3).Value)	'Dimensione filetto GAS
                Me.m_iTypeThread = (o.Variable(EyeVariableComponentVariables.triNumber, 4).Value)						'Filettatura esterna o interna
                Me.m_iTypeToll = (o.Variable(EyeVariableComponentVariables.triNumber, 5).Value)						'Tipo tolleranza foro M6,M7,M6G, M6H ecc...
                Me.m_dblTaperAngle = (o.Variable(EyeVariableComponentVariables.triNumber, 19).Value)					'Angolo di conicita' diametro maggiore
                ' A positive value in slot 6 marks a thread, and the raw value becomes
                ' m_lDwgTransferFlags; for plain holes those flags are not touched.
                If (o.Variable(EyeVariableComponentVariables.triNumber, 6).Value > 0) Then 'Se si tratta di un FILETTO
                    Me.m_bIsThread = True
                    Me.m_lDwgTransferFlags = o.Variable(EyeVariableComponentVariables.triNumber, 6).Value

                    If (o.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 3) Then
                        Me.m_bCallout = True
                    Else
                        Me.m_bCallout = False
                    End If

                    Me.m_strCallout = (o.Variable(EyeVariableComponentVariables.triName, 6).Value)					 'Stringa della quotatura
                    Me.m_dblLF = (o.Variable(EyeVariableComponentVariables.triNumber, 11).Value)					     'lLF
                    Me.m_dblP = (o.Variable(EyeVariableComponentVariables.triNumber, 12).Value)						 'dblPitch
                    Me.m_dblL = (o.Variable(EyeVariableComponentVariables.triNumber, 9).Value)						     'L
                Else
                    Me.m_bIsThread = False
                    Me.m_bCallout = False
                    m_strCallout = ""					 'Stringa della quotatura
                    Me.m_dblL = (o.Variable(EyeVariableComponentVariables.triNumber, 11).Value)					     'lLF
                    Me.m_dblP = (o.Variable(EyeVariableComponentVariables.triNumber, 12).Value)						 'dblPitch
                    ' Plain holes keep the tolerance height in the pitch slot, so it is copied
                    ' into both m_dblP and m_dblHToll.
                    m_dblHToll = m_dblP
                End If
                ' Any nonzero value in slot 7 counts as a through hole.
                Me.m_bIsThrough = CBool((o.Variable(EyeVariableComponentVariables.triNumber, 7).Value))	'Foro passante

                ' Val ignores the leading space that Str wrote and gives 0 for empty text, which
                ' is what blind holes store.
                Me.m_MaxHitNumberInRayTest = CInt(Val(o.Variable(EyeVariableComponentVariables.triName, 7).Value))

                Me.m_dblAngPunta = CDbl(o.Variable(EyeVariableComponentVariables.triNumber, 8).Value)				    'Angolo sulla punta del foro
                Me.m_dblD = o.Variable(EyeVariableComponentVariables.triNumber, 10).Value				            		'Diametro foro
                Me.m_strNorma = o.Variable(EyeVariableComponentVariables.triName, 13).Value						            'Descrizione della norma utilizzata
                Me.m_strCodice = o.Variable(EyeVariableComponentVariables.triName, 14).Value					                'Codice del componente della norma utilizzata
                Me.m_strDataFile = o.Variable(EyeVariableComponentVariables.triName, 15).Value					                'Optional data
                Me.m_dblDInc = o.Variable(EyeVariableComponentVariables.triNumber, 16).Value				            		'Diametro svasatura
                Me.m_dblLInc = o.Variable(EyeVariableComponentVariables.triNumber, 17).Value				            		'Profondita' svasatura
                Me.m_bCallP = o.Variable(EyeVariableComponentVariables.triNumber, 25).Value
                Me.m_bCallTd = o.Variable(EyeVariableComponentVariables.triNumber, 26).Value
                Me.m_bCallH = o.Variable(EyeVariableComponentVariables.triNumber, 27).Value
                Me.m_bCallD1 = o.Variable(EyeVariableComponentVariables.triNumber, 28).Value
                Me.m_bCallC = o.Variable(EyeVariableComponentVariables.triNumber, 29).Value

                ' The stored -1 or 0 converts back to True or False.
                Me.m_bIsImperial = o.Variable(EyeVariableComponentVariables.triNumber, 50).Value
                m_iThreadPerInch = o.Variable(EyeVariableComponentVariables.triNumber, 51).Value
                GetHoleData = True
            End If
        End If
    End Function
#End Region
End Class
