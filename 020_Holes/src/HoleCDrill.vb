' Manages a counter-drilled hole, threaded or plain, as a revolved cut in a CAD part, exposed to
' COM and implementing the host's projected-thread interface. The hole's parameters live in the
' fields below and are stored in a variable component on the shape. GetHoleData reads them into
' the fields, setProfileDimensions turns them into profile vertices, and SetHoleData writes them
' back. Most entry points (Initialize, Update, UpdateThread, PostUpdate) start with GetHoleData,
' so the fields always describe the last shape read. Lengths are kept in millimetres, or inches
' when m_bIsImperial is set, and are converted to metres or page units only where they are handed
' on.
Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon

''' <summary>
''' The Guid here equals CLASS_ID, which UpdateShape attaches to every shape it builds through
''' Utils.SetShapeBehavior, so the two values must be kept identical.
''' </summary>
<ProgId("Holes.HoleCDrill"), ClassInterface(ClassInterfaceType.None), Guid("88D0335A-D7EE-11D4-85A2-00E08110F9CF")> _
Public Class HoleCDrill
    Implements IC2DProjectedThreads

    ''' <summary>
    ''' Nominal diameter, persisted in number slot 10. Every conversion treats it as millimetres, or
    ''' as inches when m_bIsImperial is set.
    ''' </summary>
    Dim m_dblD As Double
    Dim m_dblL As Double
    ''' <summary>
    ''' Thread depth, persisted in number slot 11 for threaded holes. Update resets it to the full
    ''' depth whenever a through hole's measured height changes, and GetHoleData leaves it untouched
    ''' for unthreaded holes.
    ''' </summary>
    Dim m_dblLF As Double
    ''' <summary>
    ''' Thread pitch. For unthreaded holes GetHoleData fills it from number slot 12, which then
    ''' holds the HToll value, so D - P formulas there use that value.
    ''' </summary>
    Dim m_dblP As Double
    Dim m_dblAngPunta As Double
    ''' <summary>
    ''' For unthreaded holes setProfileDimensions adds this value to the diameter before halving it
    ''' into the axis radius. SetHoleData stores it in slot 12 in place of the pitch.
    ''' </summary>
    Dim m_dblHToll As Double
    ''' <summary>
    ''' Counter diameter, counter depth and counter angle (degrees) describe the counterbore and
    ''' countersink section above the hole. Slots 16, 17 and 18 hold them.
    ''' </summary>
    Dim m_dblDInc As Double
    Dim m_dblLInc As Double
    Dim m_dblAInc As Double
    ''' <summary>
    ''' Taper angle in degrees. Any non-zero value switches on the taper branches in the profile,
    ''' the thread image and ProjectionFlags.
    ''' </summary>
    Dim m_dblTaperAngle As Double
    Dim m_bIsThread As Boolean
    Dim m_bIsThrough As Boolean
    Dim m_bTypeGAS As Boolean
    Dim m_strGAS As String
    Dim m_bCallout As Boolean
    Dim m_bCallP As Boolean
    Dim m_bCallTd As Boolean
    Dim m_bCallH As Boolean
    Dim m_bCallD1 As Boolean
    Dim m_bCallC As Boolean
    Dim m_iTypeThread As Integer
    Dim m_iTypeToll As Integer
    Dim m_strNorma As String
    Dim m_strCodice As String
    Dim m_strDataFile As String
    Dim m_strCallout As String
    ''' <summary>
    ''' Loaded from number slot 6 (1, or 3 with a callout) for threaded holes only. It is never
    ''' reset for plain holes, and ProjectionFlags builds on it.
    ''' </summary>
    Dim m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Zero marks a hole with no identity yet. SetHoleData then takes the stored slot 2 value or,
    ''' failing that, a new Utils.GenerateUniqueID value.
    ''' </summary>
    Dim m_lngCompID As Long
    ''' <summary>
    ''' Persisted as text in name slot 7, only for through holes, and parsed back with Val.
    ''' </summary>
    Dim m_MaxHitNumberInRayTest As Integer
    'Class Specific Information
    Const CLASS_ID As String = "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Initialize sets this when the host's active environment is a drawing. The Callout getter
    ''' uses it to decide whether a callout without "x" is rebuilt.
    ''' </summary>
    Dim m_bPlacingOnICD As Boolean
    Dim m_bIsImperial As Boolean
    ''' <summary>
    ''' Used only for the imperial threaded shape name built in UpdateShape, and persisted in number
    ''' slot 51.
    ''' </summary>
    Dim m_iThreadPerInch As Integer

    Public Property ThreadPerInch() As Integer
        Get
            ThreadPerInch = m_iThreadPerInch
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
            CalloutP = m_bCallP
        End Get
        Set(ByVal Value As Boolean)
            m_bCallP = Value
        End Set
    End Property

    Public Property CalloutTD() As Boolean
        Get
            CalloutTD = m_bCallTd
        End Get
        Set(ByVal Value As Boolean)
            m_bCallTd = Value
        End Set
    End Property

    Public Property CalloutH() As Boolean
        Get
            CalloutH = m_bCallH
        End Get
        Set(ByVal Value As Boolean)
            m_bCallH = Value
        End Set
    End Property

    Public Property CalloutD1() As Boolean
        Get
            CalloutD1 = m_bCallD1
        End Get
        Set(ByVal Value As Boolean)
            m_bCallD1 = Value
        End Set
    End Property

    Public Property CalloutC() As Boolean
        Get
            CalloutC = m_bCallC
        End Get
        Set(ByVal Value As Boolean)
            m_bCallC = Value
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

    Public Property CounterAngle() As Double
        Get
            CounterAngle = m_dblAInc
        End Get
        Set(ByVal Value As Double)
            m_dblAInc = Value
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
            TransferFlags = m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            m_lDwgTransferFlags = Value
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
    ''' Builds the callout text lazily and caches it in m_strCallout. Reading it therefore has a
    ''' side effect: when the hole is unthreaded or callouts are off, the stored text is cleared.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Dim strUnit As String
            ' Because = binds tighter than And, this is m_bIsThread And (m_bCallout = True).
            If m_bIsThread And m_bCallout = True Then
                strUnit = "M"
                If m_bTypeGAS = True Then strUnit = "G"
                ' The prefix is chosen in order, so imperial (empty) overrides GAS ("G"), which
                ' overrides metric ("M").
                If m_bIsImperial = True Then strUnit = ""
                If m_strCallout = "" Then
                    ' Example: code "10" and pitch 1.5 give "M10 x 1.5". The comma replacement
                    ' keeps the dot separator when the current culture formats 1.5 as "1,5".
                    m_strCallout = strUnit & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
                ElseIf Not m_strCallout.Contains("x") Then
                    If m_bPlacingOnICD Then m_strCallout = strUnit & m_strCodice & " x "
                End If
            Else
                m_strCallout = ""
            End If
            IC2DProjectedThreads_Callout = m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' Reports the thread diameters in metres. The inner diameter is D - P and the outer is D.
    ''' Example: D = 10 mm and P = 1.5 mm give 0.0085 m and 0.010 m. The result is always True.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        Dim myUnits As New UnitUtils
        If m_bIsImperial = False Then
            InnerDiameter = myUnits.ConvertUnits(Nothing, m_dblD - m_dblP, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
            OuterDiameter = myUnits.ConvertUnits(Nothing, m_dblD, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
        Else
            InnerDiameter = myUnits.ConvertUnits(Nothing, m_dblD - m_dblP, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
            OuterDiameter = myUnits.ConvertUnits(Nothing, m_dblD, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Depth is reported finite unless the hole is through. Both the counterbore and the
    ''' countersink diameter come from the same field, m_dblDInc. Lengths go to metres. Angles stay
    ''' in stored degrees unless radians are requested.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, _
                                                                       ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, _
                                                                       ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, _
                                                                       ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        bHoleDepthIsFinite = Not m_bIsThrough
        Dim myUnits As New UnitUtils
        If m_bIsImperial = False Then
            dHoleDepth = myUnits.ConvertUnits(Nothing, m_dblL, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
            dCounterboreDepth = myUnits.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
            dCounterboreDiameter = myUnits.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
            dCountersinkDiameter = myUnits.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
        Else
            dHoleDepth = myUnits.ConvertUnits(Nothing, m_dblL, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
            dCounterboreDepth = myUnits.ConvertUnits(Nothing, m_dblLInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
            dCounterboreDiameter = myUnits.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
            dCountersinkDiameter = myUnits.ConvertUnits(Nothing, m_dblDInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
        End If
        dCountersinkAngle = m_dblAInc
        dBottomAngle = m_dblAngPunta
        ' Conversion to radians: a 90° countersink becomes π/2 ≈ 1.5708 and a 118° bottom becomes
        ' about 2.0595.
        If Not bWantAnglesInDegrees Then
            dCountersinkAngle = m_dblAInc * Math.PI / 180
            dBottomAngle = m_dblAngPunta * Math.PI / 180
        End If
        Return True
    End Function

    ''' <summary>
    ''' This class reports a hole unconditionally. The result is True on every call.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        IsHole = True
        Return True
    End Function

    ''' <summary>
    ''' Outputs are written only when D &gt; 0 and P &lt; D. Otherwise the ByRef values keep
    ''' whatever the caller passed and the result is still True. The thread starts below the
    ''' counterbore depth plus the countersink cone.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        If m_dblD > 0 And m_dblP < m_dblD Then
            Dim MajorRadius, Offset As Double
            MajorRadius = (m_dblD - m_dblP) / 2
            ' Offset = (DInc / 2 - MajorRadius) / tan(AInc / 2), rounded to 3 places. With D = 10, P
            ' = 1.5, DInc = 20 and AInc = 90: (10 - 4.25) / 1 = 5.75.
            Offset = Math.Round((m_dblDInc / 2 - MajorRadius) / Math.Tan(Math.PI / 180 * m_dblAInc / 2), 3)
            Dim myUnits As New UnitUtils
            If m_bIsImperial = False Then
                ' Continuing the offset example with thread depth 20 and counter depth 2: Length =
                ' 20 - 5.75 - 2 = 12.25 mm (0.01225 m) and OffsetDistance = 5.75 + 2 = 7.75 mm
                ' (0.00775 m).
                Length = myUnits.ConvertUnits(Nothing, m_dblLF - Offset - m_dblLInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
                OffsetDistance = myUnits.ConvertUnits(Nothing, Offset + m_dblLInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_METERS)
            Else
                Length = myUnits.ConvertUnits(Nothing, m_dblLF - Offset - m_dblLInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
                OffsetDistance = myUnits.ConvertUnits(Nothing, Offset + m_dblLInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_METERS)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs the interface queries as a chain. Each step runs only while the previous one returned
    ''' True. Initialize must come first because it loads the fields from Shape, and every later
    ''' query reads those fields. If Shape carries no hole data, the result is False and the
    ''' remaining outputs are left untouched.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, _
                                                                     ByRef OuterDiameter As Double, ByRef TaperAngle As Double, _
                                                                     ByRef ThreadLength As Double, ByRef OffsetDistance As Double, _
                                                                     ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, _
                                                                     ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation
        ' Seeds the result with True so the first guarded call, Initialize, runs.
        IC2DProjectedThreads_GetProjectedThreadInformation = True
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_Initialize(Shape)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetIsHole(IsHole)
        If IC2DProjectedThreads_GetProjectedThreadInformation Then IC2DProjectedThreads_GetProjectedThreadInformation = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
    End Function

    ''' <summary>
    ''' Returns the stored taper in degrees with no unit conversion, and always succeeds.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        Angle = m_dblTaperAngle
        IC2DProjectedThreads_GetTaperFromMajorDiameter = True
    End Function

    ''' <summary>
    ''' A taper projection is requested only for blind holes whose bottom angle is non-zero. Through
    ''' holes and flat bottoms get False.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        If m_bIsThrough Or (m_dblAngPunta = 0) Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If
        Return True
    End Function

    ''' <summary>
    ''' The thread axis is fixed at (0, 0, -1) whatever the hole data holds.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        VecX = 0 : VecY = 0 : VecZ = -1
        Return True
    End Function

    ''' <summary>
    ''' Starts from 3 and adds bit 64 when a bottom angle exists. Example: a 118° tip gives 3 Or 64
    ''' = 67, and a flat bottom gives 3.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            IC2DProjectedThreads_HoleInformationFlags = 3
            If m_dblAngPunta <> 0 Then IC2DProjectedThreads_HoleInformationFlags = (IC2DProjectedThreads_HoleInformationFlags Or 64)
        End Get
    End Property

    ''' <summary>
    ''' Succeeds only when GetHoleData recognises the shape. Otherwise the result stays at its
    ''' default, False, and m_bPlacingOnICD keeps its previous value.
    ''' </summary>
    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        If Me.GetHoleData(Shape) = True Then
            m_bPlacingOnICD = False
            Dim ICad As Object = Shape.application
            Dim ICapp As interop.ICApiIronCAD.IZBaseApp = Nothing
            ' Both late-bound lookups sit in empty Catch blocks. If the app or environment cannot
            ' be read, m_bPlacingOnICD stays False while Initialize still returns True.
            Try
                ICapp = ICad.ZIronCADApp
                Try
                    If ICapp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            IC2DProjectedThreads_Initialize = True
        End If
    End Function

    ''' <summary>
    ''' Starts from the stored transfer flags, adds 8 for a tapered hole, and adds 4 when bit 2 is
    ''' set in the stored flags. Example: threaded with callout (3) and no taper gives 3 Or 4 = 7.
    ''' Flags 1 with a taper give 9.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            Dim lFlags As Long = m_lDwgTransferFlags
            If m_dblTaperAngle <> 0 Then lFlags = (m_lDwgTransferFlags Or 8)
            ' The Long result of And is converted to Boolean, so any non-zero value counts as
            ' true.
            If m_lDwgTransferFlags And 2 Then
                IC2DProjectedThreads_ProjectionFlags = (lFlags Or 4)
            Else : IC2DProjectedThreads_ProjectionFlags = lFlags
            End If
        End Get
    End Property

    ''' <summary>
    ''' Opens the hole editing dialog for a double-clicked shape. It first finds the host
    ''' application object, tries ZIronCADApp and then ZInovateApp, and leaves early when any host
    ''' dialog is already open.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim frmHole As dlgHoles
        Dim IproLicense As New IPROMain.IPROLic
        Dim oIZBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim mainHwnd As Win32HWNDWrapper
        Dim ICADHwnd, ProcID As Integer
        Dim LicNum As Long = 0, GeneratedNum As Long = 0
        Dim enableHoles As Boolean = False
        Dim vOject As Object = objShapeHole.application
        oIZBaseApp = Nothing
        Try
            oIZBaseApp = vOject.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oIZBaseApp Is Nothing Then oIZBaseApp = vOject.ZInovateApp
        Catch ex As Exception
        End Try
        ' The process id limits the open-dialog check to windows of this host process.
        ProcID = oIZBaseApp.GetProcessID()

        'Check if all dialogs are closed
        Dim getICOpwindows As New IPROGetICOpenDialogs.GetICOpenWindows
        Dim AreAllDialogsClosed As Boolean = getICOpwindows.AreAllDialogsClosed(ProcID)

        If AreAllDialogsClosed = False Then 'At least one ICAD dialog is Open 
            Exit Sub
        End If

        ' If neither licence branch applies, enableHoles stays False and the dialog opens in
        ' expired mode.
        If IproLicense.IsIronCADAddinVersion Then
            IproLicense.SilentMode = False ' We always want to show user that it is invalid. Especially since he can click save button
            Dim IroncadAddinLicense As IPROMain.IPROLic.LicenseAddinType = IproLicense.VerifyIronCADAddInLicense(oIZBaseApp)
            Select Case IroncadAddinLicense
                Case IPROMain.IPROLic.LicenseAddinType.NETWORK
                    enableHoles = True
                Case IPROMain.IPROLic.LicenseAddinType.TRIAL
                    enableHoles = True
                Case IPROMain.IPROLic.LicenseAddinType.INVALID
                    enableHoles = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    enableHoles = True
                Case Else
                    enableHoles = False
            End Select
        ElseIf IproLicense.IsIronCADSingleVersion Then
            IproLicense.SilentMode = True 'Otherwise the popup will slow down the hole during OnVisibleChanged

            ' verifyLicense returns a number and fills GeneratedNum by reference. Holes are
            ' enabled only when their difference equals the fixed value below.
            LicNum = IproLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", GeneratedNum)
            If (LicNum - GeneratedNum) <> 15061985 Then
                enableHoles = False
            Else
                enableHoles = True
            End If
        End If

        ' The dialog always opens, in edit mode on this shape. The licence result only sets
        ' LicenseExpired.
        frmHole = New dlgHoles
        frmHole.IZBaseApp = oIZBaseApp
        frmHole.ShapeHole = objShapeHole
        frmHole.OnEdit = True
        frmHole.LicenseExpired = Not enableHoles
        vOject = objShapeHole.application
        ' The host's window handle is wrapped so that Show receives it as the dialog's owner
        ' window.
        ICADHwnd = vOject.hwnd
        mainHwnd = New Win32HWNDWrapper(ICADHwnd)
        frmHole.Show(mainHwnd)
    End Sub

    ''' <summary>
    ''' Runs after the host updates a shape. Null shapes and shapes that Utils.CanUpdate rejects are
    ''' skipped. Only threaded holes schedule a deferred thread-image refresh, and any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)
        Try
            If shape Is Nothing Then
                Exit Sub
            End If


            ' The update lock is raised only around reading hole data, and released before the
            ' timer starts, also when the read fails.
            If Utils.CanUpdate(shape) = False Then
                Exit Sub
            End If

            ' The Finally block guarantees that the lock count is decremented even if GetHoleData
            ' throws, so the counter cannot stay raised.
            Utils.IncrementUpdateLocks()
            Dim bRequiresTimer As Boolean = False
            Try
                If GetHoleData(shape) Then
                    If m_bIsThread Then
                        bRequiresTimer = True
                    End If
                End If
            Finally
                Utils.DecrementUpdateLocks()
            End Try

            If bRequiresTimer Then
                ' A one-shot 100 ms timer. Its Elapsed handler runs on a thread-pool thread, after
                ' PostUpdate has returned, so UpdateThread runs outside the host's update call.
                Dim timer As New System.Timers.Timer(100)
                ' Each timer rebuilds the shape of its own call.
                AddHandler timer.Elapsed, Sub(source As Object, e As System.Timers.ElapsedEventArgs) OnTimedEvent(shape)
                timer.Enabled = True
                timer.AutoReset = False
            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Uses a new instance, which reloads its data from the shape itself and shares no fields with
    ''' the instance that scheduled the timer.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal shape As Object)
        Dim ThrdHole As New HoleCDrill
        ThrdHole.UpdateThread(shape)
    End Sub

    ''' <summary>
    ''' Reloads the data, then, for threaded holes with positive depth, hands
    ''' Utils.SetThreadImageNEW the thread radius, the axial start and the pitch, all in stored
    ''' units. Example: D = 10, P = 1.5, DInc = 20, AInc = 90, LInc = 2, L = 20 give radius 4.25 and
    ''' Offset 7.75. The straight start is 7.75 + 27.75 × 0.05 = 9.1375.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)
        If GetHoleData(Shape) Then
            If m_dblL > 0 Then
                Dim MajorRadius, Offset, Tp, Taper As Double
                MajorRadius = (m_dblD - m_dblP) / 2
                Offset = (m_dblDInc / 2 - MajorRadius) / Math.Tan(Math.PI / 180 * m_dblAInc / 2)
                Offset += m_dblLInc
                If m_bIsThread Then
                    ' For a tapered thread, the radius grows by L·tan(taper). The start is the
                    ' cone height plus the counter depth plus 0.01, without the 5% margin used
                    ' below.
                    If m_dblTaperAngle <> 0 Then
                        Tp = (m_dblDInc / 2 - MajorRadius) / Math.Tan(Math.PI / 180 * m_dblAInc / 2)
                        Taper = m_dblL * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                        Utils.SetThreadImageNEW(Shape, MajorRadius + Taper, Tp + m_dblLInc + 0.01, Me.m_dblP)
                    Else
                        Utils.SetThreadImageNEW(Shape, MajorRadius, Offset + (Offset + m_dblL) * 0.05, Me.m_dblP)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only through holes react. Their depth is re-measured from the part and converted from page
    ''' units, via centimetres, to millimetres or inches. When the value changed, both depth fields
    ''' follow it and the profile and stored data are rewritten. Exceptions are swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)
        Try
            Dim dblHeight As Double
            If GetHoleData(shape) Then
                If m_bIsThrough = True Then
                    dblHeight = Utils.GetThroughHoleHeight(shape)
                    Dim myUnits As New UnitUtils
                    If m_bIsImperial = False Then
                        dblHeight = myUnits.ConvertUnits(shape.Page, dblHeight, _
                                                         UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_CENTIMETERS)
                        'Now convert to the units the thread block uses
                        dblHeight = myUnits.ConvertUnits(shape.Page, dblHeight, _
                                                         UnitUtils.ICUnit.UNIT_CENTIMETERS, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                    Else
                        dblHeight = myUnits.ConvertUnits(shape.Page, dblHeight, _
                                                         UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_CENTIMETERS)
                        dblHeight = myUnits.ConvertUnits(shape.Page, dblHeight, _
                                                         UnitUtils.ICUnit.UNIT_CENTIMETERS, UnitUtils.ICUnit.UNIT_INCHES)
                    End If
                    ' A zero or negative measured height leaves the hole as it was. Equal heights
                    ' skip the rewrite, so repeated updates do not touch the shape.
                    If dblHeight > 0 Then
                        If dblHeight <> m_dblL Then
                            m_dblL = dblHeight
                            m_dblLF = m_dblL
                            setProfileDimensions(shape)
                            Me.SetHoleData(shape)
                        End If
                    End If
                End If
            End If
        Catch
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds a turn shape to the part's first history component and makes its sweep a subtract
    ''' operation, so the revolved profile cuts material. The fields must be set through the
    ''' properties first, because UpdateShape uses them as they are. Returns Nothing when objPart is
    ''' Nothing.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        CreateInPart = Nothing
        Dim objIComponent, objIShape, objICompSketch As Object
        If objPart Is Nothing = False Then
            objIComponent = objPart.Components(EyeShapeComponentTypes.triHistory).Item(1)
            objIShape = objIComponent.Shapes(EyeShapeTypes.triTurnShape).Add
            objICompSketch = objIShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
            objICompSketch.Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
            Me.UpdateShape(objIShape)
            CreateInPart = objIShape
        End If
    End Function

    ''' <summary>
    ''' Applies the current fields to a shape and each of its links, in this order: name, profile,
    ''' stored data, behaviour, page update, and only then thread images. Shapes with hole version
    ''' below 6 first get a profile from Utils.CreateHoleNewVersion sized to D and L.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim bForceUpdate As Boolean = False
        If Utils.getHoleVersion(objIShape) < 6 Then
            bForceUpdate = True
        End If
        If bForceUpdate Then
            'Create a profile that matches the new versions
            Utils.CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
        End If
        Dim objIComponent As Object
        Dim l As Long
        Dim StrNomeFabbro As String
        If Not isThread Then
            If Not m_bTypeGAS Then
                ' Str puts a leading space before positive numbers, so D = 8 gives "CDHole  8",
                ' with two spaces, in this branch only.
                StrNomeFabbro = "CDHole " & Str(m_dblD)
            Else
                StrNomeFabbro = "CDHole " & (m_strGAS)
            End If
        Else
            If Not m_bIsImperial Then
                If Not m_bTypeGAS Then
                    ' Str drops the leading zero of values below 1. Pitch 0.5 gives " .5", which
                    ' is trimmed to ".5" and prefixed with "0". Example: D = 3 gives "CDHole
                    ' M3x0.5", and D = 10 with P = 1.5 gives "CDHole M10x1.5".
                    If m_dblP >= 1 Then
                        StrNomeFabbro = "CDHole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP))
                    Else
                        StrNomeFabbro = "CDHole M" & Trim(Str(m_dblD)) & "x" & "0" & Trim(Str(m_dblP))
                    End If
                Else
                    If m_dblP >= 1 Then
                        StrNomeFabbro = "CDHole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP))
                    Else
                        StrNomeFabbro = "CDHole G" & Trim(m_strGAS) & "x" & "0" & Trim(Str(m_dblP))
                    End If
                End If
            Else
                StrNomeFabbro = "CDHole" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_iThreadPerInch))
            End If
        End If
        Utils.SetShapeAndLinkNames(objIShape, StrNomeFabbro)

        setProfileDimensions(objIShape)
        objIComponent = objIShape.Links
        ' Links is a 1-based collection. Each linked shape receives the same profile as the main
        ' shape.
        For l = 1 To objIComponent.Count
            setProfileDimensions(objIComponent.Item(l))
        Next
        Me.SetHoleData(objIShape)
        objIComponent = objIShape.Links
        For l = 1 To objIComponent.Count
            Me.SetHoleData(objIComponent.Item(l))
        Next
        Utils.SetShapeBehavior(objIShape, CLASS_ID)
        objIComponent = objIShape.Links
        For l = 1 To objIComponent.Count
            Utils.SetShapeBehavior(objIComponent.Item(l), CLASS_ID)
        Next

        ' The page is updated before the thread images are set, so the regenerated geometry exists
        ' when UpdateThread works on it.
        objIShape.Page.Update()
        If m_bIsThread Then
            UpdateThread(objIShape)
            'Now update the threads of the linked shapes
            For l = 1 To objIComponent.Count
                ' Reuses the Links collection fetched for the behaviour loop. UpdateThread reloads
                ' each link's own stored data before drawing its thread.
                Me.UpdateThread(objIComponent.Item(l))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the shape carries this hole type's data, leaving the fields loaded for the
    ''' properties to read. Otherwise it returns False and the fields keep their previous values.
    ''' </summary>
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        If Me.GetHoleData(objShape) Then
            GetHoleInformationsByShape = True
        End If
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Private Scope Routines
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub setProfileDimensions(ByVal objShape As Object)
        ' Writes the seven vertices (0 to 6) of the hole's half-section into the profile path.
        ' First index 1 receives radial values, and index 2 receives axial values that go negative
        ' with depth. Vertex 0 lies on the axis at the top, vertices 1 and 2 trace the counter
        ' section, vertex 3 ends the countersink cone, vertices 4 and 5 run down the wall, and
        ' vertex 6 is the tip on the axis.
        Dim ObjComp, ObjCompFolder As Object
        Dim ObjLink As Object = Nothing
        Dim iCurve As Integer
        ObjComp = objShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        ObjCompFolder = ObjComp.Profile
        For iCurve = 1 To ObjCompFolder.Components(EyeShapeComponentTypes.triPath).Count
            ObjLink = ObjCompFolder.Components(EyeShapeComponentTypes.triPath).Item(iCurve)
            ' And binds tighter than Or. The loop therefore stops at the first path that is
            ' neither construction, infinite construction nor reference, or at any path with more
            ' than six curves. If none matches, ObjLink is the last path visited.
            If ObjLink.Construction <> EyeScalarBTypes.triConstructionGeometry And
            ObjLink.Construction <> EyeScalarBTypes.triInfiniteConstruction And
            ObjLink.Construction <> EyeScalarBTypes.triReferencePath Or
            ObjLink.NumberOfCurves > 6 Then
                Exit For
            End If
        Next
        Dim myUnits As New UnitUtils
        Dim dX, dblLx, dY, dblLy, dblLyt, dbl1, dblLx2 As Double
        ' Every length is converted to page units here, so all the vertex arithmetic below happens
        ' in page units.
        If m_bIsImperial = False Then
            dX = myUnits.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLx = myUnits.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLyt = myUnits.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbl1 = myUnits.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLx2 = myUnits.ConvertUnits(objShape.page, m_dblHToll, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)

            dY = myUnits.ConvertUnits(objShape.page, m_dblDInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLy = myUnits.ConvertUnits(objShape.page, m_dblLInc, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Else

            dX = myUnits.ConvertUnits(objShape.page, m_dblD, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLx = myUnits.ConvertUnits(objShape.page, m_dblL, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLyt = myUnits.ConvertUnits(objShape.page, m_dblLF, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbl1 = myUnits.ConvertUnits(objShape.page, m_dblP, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLx2 = myUnits.ConvertUnits(objShape.page, m_dblHToll, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)

            dY = myUnits.ConvertUnits(objShape.page, m_dblDInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblLy = myUnits.ConvertUnits(objShape.page, m_dblLInc, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If

        Dim dblAxisRadius, dbl3, dbl3T, dbl6, dblRAz As Double
        ' A plain hole uses (D + HToll)/2 as its wall radius. A threaded hole uses (D - P)/2.
        ' Example: D = 10 and P = 1.5 give 4.25, before unit conversion.
        If m_bIsThread = False Then
            dblAxisRadius = (dX + dblLx2) / 2
        Else
            dblAxisRadius = (dX - dbl1) / 2
        End If
        ' dblRAz is the countersink cone's axial height. With DInc = 20, radius 4.25 and AInc = 90
        ' it is 5.75. When AInc ≤ 0 it stays 0 and vertices 2 and 3 share a depth.
        If m_dblAInc > 0 Then dblRAz = Math.Abs((dY / 2 - dblAxisRadius) / Math.Tan(Math.PI / 180 * m_dblAInc / 2))
        ' A through hole is threaded over its full depth.
        If m_bIsThrough Then dblLyt = dblLx
        ' A taper widens vertex 1 by LInc·tan(taper) and vertex 3 by L·tan(taper). Both stay 0
        ' without a taper.
        If m_dblTaperAngle <> 0 Then
            dbl3T = dblLy * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
            dbl3 = dblLx * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
        End If

        ObjLink.Variable(1, 0).Value = 0
        ObjLink.Variable(2, 0).Value = 0
        ObjLink.Variable(1, 1).Value = dY / 2 + dbl3T
        ObjLink.Variable(2, 1).Value = 0
        ObjLink.Variable(1, 2).Value = dY / 2
        ObjLink.Variable(2, 2).Value = -dblLy
        ObjLink.Variable(1, 3).Value = dblAxisRadius + dbl3
        ObjLink.Variable(2, 3).Value = -(dblLy + dblRAz)
        ' In a plain hole, vertex 4 repeats vertex 3, so the profile keeps seven vertices whatever
        ' the hole type.
        If isThread = False Then
            ObjLink.Variable(1, 4).Value = ObjLink.Variable(1, 3).Value
            ObjLink.Variable(2, 4).Value = ObjLink.Variable(2, 3).Value
            ObjLink.Variable(1, 5).Value = dblAxisRadius
            ObjLink.Variable(2, 5).Value = -dblLx
            dbl6 = 0
            ' The tip cone's height is radius / tan(angle/2). With radius 4.25 and 118°, tan 59° ≈
            ' 1.664 gives about 2.554. A zero angle leaves a flat bottom at depth L.
            If m_dblAngPunta > 0 Then dbl6 = dblAxisRadius / Math.Tan(Math.PI / 180 * m_dblAngPunta / 2)
            ObjLink.Variable(1, 6).Value = 0
            ObjLink.Variable(2, 6).Value = -(dblLx + dbl6)
        Else
            ' A partial thread places vertex 4 at the thread depth and vertex 5 at full depth,
            ' with radii scaled by 0.9995 to sit just inside the wall radius. A full thread puts
            ' both vertices at the thread depth on the wall radius.
            If dblLx <> dblLyt Then
                If m_dblTaperAngle <> 0 Then
                    ' The taper term is recomputed over the unthreaded length only, L - LF.
                    dbl3 = (dblLx - dblLyt) * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                    ObjLink.Variable(1, 4).Value = (dblAxisRadius + dbl3) * 0.9995
                    ObjLink.Variable(2, 4).Value = -(dblLyt)
                Else
                    ObjLink.Variable(1, 4).Value = (dblAxisRadius) * 0.9995
                    ObjLink.Variable(2, 4).Value = -(dblLyt)
                End If
                ObjLink.Variable(1, 5).Value = dblAxisRadius * 0.9995
                ObjLink.Variable(2, 5).Value = -dblLx
            Else
                ObjLink.Variable(1, 4).Value = dblAxisRadius
                ObjLink.Variable(2, 4).Value = -(dblLyt)
                ObjLink.Variable(1, 5).Value = dblAxisRadius
                ObjLink.Variable(2, 5).Value = -(dblLyt)
            End If
            dbl6 = 0
            If m_dblAngPunta > 0 Then dbl6 = dblAxisRadius / Math.Tan(Math.PI / 180 * m_dblAngPunta / 2)
            ObjLink.Variable(1, 6).Value = 0
            ObjLink.Variable(2, 6).Value = -(dblLx + dbl6)
        End If
    End Sub

    ''' <summary>
    ''' Stores the hole parameters into the ICAD custom attributes
    ''' </summary>
    ''' <param name="objShape"></param>
    ''' <remarks></remarks>
    Private Sub SetHoleData(ByVal objShape As Object)
        ' Reuses the shape's first variable component or creates one. Slot numbers form the layout
        ' that GetHoleData reads back. Number slot 1 = 4 is the marker GetHoleData requires.
        ' Booleans are stored through CInt, so True becomes -1 and False becomes 0.
        Dim objCompVariables As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objCompVariables = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objCompVariables = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If
        ' An existing identity stored in slot 2 is kept, so rewriting a shape does not renumber
        ' it. A fresh ID is generated only when both the field and the slot are 0.
        If Me.m_lngCompID = 0 Then 'This is a new object
            m_lngCompID = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 2).Value
            If m_lngCompID = 0 Then  'Really a new object
                m_lngCompID = Utils.GenerateUniqueID()
            End If

        End If
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2009
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 1).Value = "HoleCounterDrill"
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 2).Value = ""
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 2009
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 4
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 3).Value = CInt(m_bTypeGAS)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iTypeThread
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_iTypeToll
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 19).Value = m_dblTaperAngle
        ' Slot 6 encodes the thread state: 0 plain, 1 threaded, 3 threaded with callout. Slots 11
        ' and 12 change meaning with it, holding LF and P for threads but L and HToll for plain
        ' holes. Slot 9 is written only for threads.
        If m_bIsThread Then
            If m_bCallout Then
                objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 3
            Else
                objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 1
            End If
            objCompVariables.Variable(EyeVariableComponentVariables.triName, 6).Value = m_strCallout
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 11).Value = m_dblLF
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 12).Value = m_dblP
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 9).Value = m_dblL
        Else
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 0
            objCompVariables.Variable(EyeVariableComponentVariables.triName, 6).Value = ""
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 11).Value = Me.m_dblL
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 12).Value = Me.m_dblHToll
        End If
        If m_bIsThrough Then
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 7).Value = 1
            ' Str adds a leading space, which Val ignores when GetHoleData parses the value back.
            objCompVariables.Variable(EyeVariableComponentVariables.triName, 7).Value = Str(m_MaxHitNumberInRayTest)
        Else
            objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 7).Value = 0
            objCompVariables.Variable(EyeVariableComponentVariables.triName, 7).Value = ""
        End If
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 8).Value = m_dblAngPunta
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objCompVariables.Variable(EyeVariableComponentVariables.triName, 15).Value = m_strDataFile 'No Longer Used
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 16).Value = m_dblDInc
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 17).Value = m_dblLInc
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 18).Value = m_dblAInc
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 25).Value = CInt(m_bCallP)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 26).Value = CInt(m_bCallTd)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 27).Value = CInt(m_bCallH)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 28).Value = CInt(m_bCallD1)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 29).Value = CInt(m_bCallC)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 50).Value = CInt(m_bIsImperial)
        objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 51).Value = m_iThreadPerInch
    End Sub

    'Retrieves the custom attributes from variable form into the class instance
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        ' Returns True only when the first variable component exists and number slot 1 equals 4.
        ' For any other shape it returns False and leaves every field as it was. This makes it
        ' both the loader and the type test for every caller.
        Dim objCompVariables As Object
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objCompVariables = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 1).Value = 4 Then
                m_lngCompID = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 2).Value
                m_bTypeGAS = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 3).Value
                m_iTypeThread = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 4).Value
                m_iTypeToll = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 5).Value
                m_dblTaperAngle = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 19).Value
                ' A positive slot 6 marks a threaded hole. The same value also becomes
                ' m_lDwgTransferFlags, and only the value 3 turns the callout on.
                If objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value > 0 Then
                    Me.m_bIsThread = True
                    m_lDwgTransferFlags = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value
                    If objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 6).Value = 3 Then
                        m_bCallout = True
                    Else : m_bCallout = False
                    End If
                    m_strCallout = objCompVariables.Variable(EyeVariableComponentVariables.triName, 6).Value
                    m_dblLF = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 11).Value
                    m_dblP = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 12).Value
                    m_dblL = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 9).Value
                Else
                    m_bIsThread = False
                    m_bCallout = False
                    m_strCallout = ""
                    ' For plain holes the depth comes from slot 11 and slot 12 fills both the
                    ' pitch and HToll, mirroring the plain branch of SetHoleData.
                    m_dblL = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 11).Value
                    m_dblP = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 12).Value
                    m_dblHToll = m_dblP
                End If
                ' Stored numbers are converted back to Boolean, so the -1 written by CInt(True),
                ' like any non-zero value, reads as True.
                Me.m_bIsThrough = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 7).Value
                Me.m_MaxHitNumberInRayTest = Val(objCompVariables.Variable(EyeVariableComponentVariables.triName, 7).Value)
                Me.m_dblAngPunta = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 8).Value
                Me.m_dblD = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 10).Value
                Me.m_strNorma = objCompVariables.Variable(EyeVariableComponentVariables.triName, 13).Value
                Me.m_strCodice = objCompVariables.Variable(EyeVariableComponentVariables.triName, 14).Value
                Me.m_strDataFile = objCompVariables.Variable(EyeVariableComponentVariables.triName, 15).Value
                Me.m_dblDInc = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 16).Value
                Me.m_dblLInc = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 17).Value
                Me.m_dblAInc = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 18).Value
                Me.m_bCallP = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 25).Value
                Me.m_bCallTd = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 26).Value
                Me.m_bCallH = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 27).Value
                Me.m_bCallD1 = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 28).Value
                Me.m_bCallC = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 29).Value
                m_bIsImperial = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 50).Value
                m_iThreadPerInch = objCompVariables.Variable(EyeVariableComponentVariables.triNumber, 51).Value
                GetHoleData = True
            End If
        End If
    End Function

End Class
