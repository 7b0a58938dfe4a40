' Defines a COM-registered hole feature that keeps its parameters in fields and serialises them
' into numbered slots of the shape's first variable component (SetHoleData writes them,
' GetHoleData reads them back). It also builds the hole's profile on the shape and answers the
' host's 2D projected-thread queries. CreateInPart, DropHook and DblClick create or edit a hole
' through dlgHoles. UpdateShape then writes the name, profile, data record and behaviour to the
' shape and to each of its Links. Update and PostUpdate refresh an existing hole from its stored
' record. Almost every method starts by calling GetHoleData, so the fields reflect the last shape
' read or the values set through the properties before a create.
Imports System.Runtime.InteropServices
''' <summary>
''' The GUID here must match CLASS_ID, because SetShapeBehavior attaches CLASS_ID to shapes so the
''' host can route callbacks back to this class.
''' </summary>
<Guid("88D03352-D7EE-11D4-85A2-00E08110F9CF"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("Holes.HoleSimple")> _
Public Class HoleSimple
    Implements ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Nominal diameter, in millimetres unless m_bIsImperial is set, in which case in inches; the
    ''' same unit rule holds for every length field below.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Hole depth; for through holes Update overwrites it with the measured height of the material.
    ''' </summary>
    Private m_dblL As Double
    ''' <summary>
    ''' Threaded length, stored separately from the depth so the profile can switch from thread
    ''' radius to plain radius at this height.
    ''' </summary>
    Private m_dblLF As Double
    ''' <summary>
    ''' Thread pitch for threaded holes; for plain holes GetHoleData loads the stored tolerance into
    ''' this field as well as into m_dblHToll.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Bottom (drill point) angle in degrees; 0 means a flat bottom with no cone.
    ''' </summary>
    Private m_dblAngPunta As Double
    ''' <summary>
    ''' Allowance added to the diameter of a plain hole when its profile radius is computed.
    ''' </summary>
    Private m_dblHToll As Double
    ''' <summary>
    ''' Taper angle in degrees; a non-zero value widens the profile radius toward the top by depth ×
    ''' tan(angle).
    ''' </summary>
    Private m_dblTaperAngle As Double
    Private m_bIsThread As Boolean
    Private m_bIsThrough As Boolean
    Private m_bTypeGAS As Boolean
    Private m_strGAS As String
    ''' <summary>
    ''' True only when slot 6 of the stored record holds 3; it gates whether the callout text is
    ''' built and shown.
    ''' </summary>
    Private m_bCallout As Boolean
    Private m_bCallP As Boolean
    Private m_bCallTd As Boolean
    Private m_bCallH As Boolean
    Private m_bCallD1 As Boolean
    Private m_bCallC As Boolean
    Private m_iTypeThread As Integer
    Private m_iTypeToll As Integer
    Private m_strNorma As String
    Private m_strCodice As String
    Private m_strDataFile As String
    Private m_strCallout As String
    ''' <summary>
    ''' Loaded from slot 6 of a threaded hole's record (1 or 3 as SetHoleData writes it) and used as
    ''' the base for ProjectionFlags.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Hole identifier; 0 means not yet assigned, and SetHoleData then takes the stored one or
    ''' generates a new one.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Persisted as text in name slot 7 and only for through holes; GetHoleData parses it back with
    ''' Val, so empty text reads as 0.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer
    ''' <summary>
    ''' Written onto every shape and link by SetShapeBehavior; must stay equal to the Guid attribute
    ''' of the class.
    ''' </summary>
    Const CLASS_ID As String = "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Set by Initialize only when the host's active environment is a drawing; it decides whether a
    ''' callout without an "x" is rebuilt.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean
    'PPR 10889
    Private m_bIsImperial As Boolean
    ''' <summary>
    ''' Threads per inch, used instead of the pitch in the shape name of imperial threaded holes.
    ''' </summary>
    Private m_iThreadPerInch As Integer
    Property ThreadPerInch() As Integer
        Get
            Return m_iThreadPerInch
        End Get
        Set(ByVal Value As Integer)
            m_iThreadPerInch = Value
        End Set
    End Property
    Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property
    Property CalloutP() As Boolean
        Get
            Return m_bCallP
        End Get
        Set(ByVal Value As Boolean)
            m_bCallP = Value
        End Set
    End Property
    Property CalloutTD() As Boolean
        Get
            Return m_bCallTd
        End Get
        Set(ByVal Value As Boolean)
            m_bCallTd = Value
        End Set
    End Property
    Property CalloutH() As Boolean
        Get
            Return m_bCallH
        End Get
        Set(ByVal Value As Boolean)
            m_bCallH = Value
        End Set
    End Property
    Property CalloutD1() As Boolean
        Get
            Return m_bCallD1
        End Get
        Set(ByVal Value As Boolean)
            m_bCallD1 = Value
        End Set
    End Property
    Property CalloutC() As Boolean
        Get
            Return m_bCallC
        End Get
        Set(ByVal Value As Boolean)
            m_bCallC = Value
        End Set
    End Property
    Property MaxHitNumberInRayTest() As Integer
        Get
            Return m_MaxHitNumberInRayTest
        End Get
        Set(ByVal Value As Integer)
            m_MaxHitNumberInRayTest = Value
        End Set
    End Property
    ''' <summary>
    ''' Text used in names and record slot in place of the numeric diameter when isTypeGAS is set.
    ''' </summary>
    Property GASValue() As String
        Get
            Return m_strGAS
        End Get
        Set(ByVal Value As String)
            m_strGAS = Value
        End Set
    End Property
    Property HoleID() As Long
        Get
            Return (m_lngCompID)
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property
    Property TaperAngle() As Double
        Get
            Return m_dblTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dblTaperAngle = Value
        End Set
    End Property
    Property Diameter() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal Value As Double)
            m_dblD = Value
        End Set
    End Property

    Property Depth() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal Value As Double)
            m_dblL = Value
        End Set
    End Property
    Property ThreadDepth() As Double
        Get
            Return m_dblLF
        End Get
        Set(ByVal Value As Double)
            m_dblLF = Value
        End Set
    End Property
    ''' <summary>
    ''' Shares its field with the plain-hole tolerance read from the record, so its value depends on
    ''' whether the last loaded hole was threaded.
    ''' </summary>
    Property ThreadPitch() As Double
        Get
            Return m_dblP
        End Get
        Set(ByVal value As Double)
            m_dblP = value
        End Set
    End Property
    Property ThreadID() As Integer
        Get
            Return m_iTypeThread
        End Get
        Set(ByVal Value As Integer)
            m_iTypeThread = Value
        End Set
    End Property

    Property BottomAngle() As Double
        Get
            Return m_dblAngPunta
        End Get
        Set(ByVal Value As Double)
            m_dblAngPunta = Value
        End Set
    End Property

    Property TollID() As Integer
        Get
            Return m_iTypeToll
        End Get
        Set(ByVal Value As Integer)
            m_iTypeToll = Value
        End Set
    End Property
    Property HToll() As Double
        Get
            Return m_dblHToll
        End Get
        Set(ByVal Value As Double)
            m_dblHToll = Value
        End Set
    End Property
    Property isThread() As Boolean
        Get
            Return m_bIsThread
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThread = Value
        End Set
    End Property
    Property isThrough() As Boolean
        Get
            Return m_bIsThrough
        End Get
        Set(ByVal Value As Boolean)
            m_bIsThrough = Value
        End Set
    End Property
    Property isTypeGAS() As Boolean
        Get
            Return m_bTypeGAS
        End Get
        Set(ByVal Value As Boolean)
            m_bTypeGAS = Value
        End Set
    End Property
    Property Norme() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal Value As String)
            m_strNorma = Value
        End Set
    End Property

    Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal Value As String)
            m_strCodice = Value
        End Set
    End Property
    Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal Value As String)
            m_strDataFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Base value for ProjectionFlags; GetHoleData replaces it only when loading a threaded hole.
    ''' </summary>
    Property TransferFlags() As Long
        Get
            Return m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            m_lDwgTransferFlags = Value
        End Set
    End Property
    Property isCallout() As Boolean
        Get
            Return m_bCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bCallout = Value
        End Set
    End Property
    ''' <summary>
    ''' Raw stored text; unlike IC2DProjectedThreads_Callout this getter never rebuilds or clears
    ''' it.
    ''' </summary>
    Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

#Region " ICAOCommon.IC2DProjectedThreads members "
    ''' <summary>
    ''' The getter rebuilds m_strCallout as well as returning it, so reading it changes what the
    ''' next SetHoleData will store; it clears the text when the hole is unthreaded or the callout
    ''' is off.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout

        Get
            Dim str As String
            ' Prefix is "M" for metric, "G" for GAS, and empty for imperial, because the imperial
            ' flag is tested last and overrides both.
            If m_bIsThread And m_bCallout Then
                str = "M"
                If m_bTypeGAS Then str = "G"
                If m_bIsImperial Then str = ""
                If m_strCallout = "" Then
                    ' With code "10" and pitch 1.5 this yields "M10 x 1.5"; the Replace turns a
                    ' comma decimal separator from the current culture into a point.
                    m_strCallout = str & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
                ElseIf Not m_strCallout.Contains("x") Then
                    ' Stored text that has no "x" is reset to prefix, code and " x " with no
                    ' pitch, but only while placing on a drawing; otherwise it is returned
                    ' unchanged.
                    If m_bPlacingOnICD Then
                        m_strCallout = str & m_strCodice & " x "

                    End If
                End If
            Else
                m_strCallout = ""
            End If
            Return m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' Inner diameter is the nominal diameter minus one pitch, e.g. D = 10, P = 1.5 gives 8.5 and
    ''' 10 in millimetres before conversion; Nothing is passed as the page so the conversion targets
    ''' system length units.
    ''' </summary>
    Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        Dim utl As New ICAOCommon.UnitUtils

        'Return the sizes, converted to drawing units
        If Not m_bIsImperial Then
            InnerDiameter = utl.ConvertUnits(Nothing, m_dblD - m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            OuterDiameter = utl.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            InnerDiameter = utl.ConvertUnits(Nothing, m_dblD - m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            OuterDiameter = utl.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

        End If
        Return True 'always
    End Function

    ''' <summary>
    ''' Fills the host's hole description from the fields; counterbore and countersink values are
    ''' always zero because this hole kind has neither.
    ''' </summary>
    Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation

        ' A through hole reports its depth as not finite, though dHoleDepth is still filled with
        ' the stored depth.
        bHoleDepthIsFinite = Not m_bIsThrough
        Dim utl As New ICAOCommon.UnitUtils    'doesnt raise events
        If Not m_bIsImperial Then
            dHoleDepth = utl.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            dHoleDepth = utl.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        dCounterboreDepth = 0
        dCounterboreDiameter = 0
        dCountersinkDiameter = 0
        dCountersinkAngle = 0
        dBottomAngle = m_dblAngPunta
        ' Converts the stored degrees when radians are asked for, e.g. a 118° point becomes about
        ' 2.0595 rad.
        If Not bWantAnglesInDegrees Then dBottomAngle = m_dblAngPunta * Math.PI / 180

        Return True 'always

    End Function


    ''' <summary>
    ''' Every hole handled here is a hole rather than a bolt, so IsHole is true on every call.
    ''' </summary>
    Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        IsHole = True 'Always
        Return True 'Always
    End Function

    ''' <summary>
    ''' Reports the threaded length, not the full depth, as the thread length; the thread always
    ''' starts at the hole's entry, so the offset is zero.
    ''' </summary>
    Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        Dim utl As New ICAOCommon.UnitUtils    'doesnt raise events
        If Not m_bIsImperial Then
            Length = utl.ConvertUnits(Nothing, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            Length = utl.ConvertUnits(Nothing, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If
        OffsetDistance = 0
        Return True 'always
    End Function

    ''' <summary>
    ''' Gathers all projection data in one call; Initialize runs first because it loads the fields
    ''' from Shape that every later step reads. The chain stops at the first False, and only
    ''' Initialize can return False (when the shape holds no hole record), which leaves every other
    ''' output untouched.
    ''' </summary>
    Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation
        Dim bRetOK As Boolean
        bRetOK = True

        'Returning a Boolean for success, checked after each step,
        'was an attempt to minimize performance degradation.
        bRetOK = IC2DProjectedThreads_Initialize(Shape)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetIsHole(IsHole)
        If bRetOK Then bRetOK = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        Return bRetOK

    End Function

    ''' <summary>
    ''' Returns the stored taper angle in degrees with no unit conversion.
    ''' </summary>
    Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        Angle = m_dblTaperAngle
        Return True 'always
    End Function

    ''' <summary>
    ''' A through hole has no bottom to project, and a 0° bottom angle means a flat bottom, so in
    ''' both cases no tapered end is drawn.
    ''' </summary>
    Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        If m_bIsThrough Or m_dblAngPunta = 0 Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If

        Return True 'always
    End Function

    ''' <summary>
    ''' The direction is a fixed unit vector along negative Z, matching the profile, whose depth
    ''' coordinates are all negative.
    ''' </summary>
    Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        VecX = 0
        VecY = 0
        VecZ = -1
        Return True 'always
    End Function

    ''' <summary>
    ''' Starts from 3 and adds bit 64 when the hole has a pointed bottom, so a hole with a 118°
    ''' bottom reports 67 and a flat-bottomed one 3.
    ''' </summary>
    ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            Dim iFlags As Integer = 0
            iFlags = 3
            'Additional flag might need to be set.
            If m_dblAngPunta <> 0 Then iFlags = iFlags Or 64

            Return iFlags
        End Get
    End Property

    ''' <summary>
    ''' Loads the hole record from Shape into the fields. It returns True when a record was found
    ''' and False when none was found, and the host's other queries rely on that state.
    ''' </summary>
    Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        Dim bRetOK As Boolean

        'Override the information contained in the shape with
        'non-persistent information supplied inside this method,
        'then return False (to avoid looking up the properties
        'in the shape).
        'as we are not implementing BoltInformationFlags, members are used instead

        'If 3rd party's code does not want to override, just return True (to access the shape)

        bRetOK = GetHoleData(Shape)

        ' m_bPlacingOnICD is reset before the test so a previous call cannot leave it set; any
        ' failure to reach the host application or its environment manager is swallowed and leaves
        ' it False.
        If bRetOK Then
            'Provide any data here that is not provided within the shape
            m_bPlacingOnICD = False
            Dim objApp As Object
            objApp = Shape.application
            Dim zApp As interop.ICApiIronCAD.IZBaseApp
            zApp = Nothing
            Try
                zApp = objApp.ZIronCADApp
                Try
                    ' bRetOK is reused here only to hold the environment test; the method returns
                    ' True whatever it yields.
                    bRetOK = (zApp.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING)
                    If bRetOK Then m_bPlacingOnICD = True
                Catch ex2 As Exception
                End Try
            Catch ex As Exception
            End Try
            Return True

        Else
            'exit routine
        End If

        'Return False to override the information in the shape with
        'information provided by this function outside the shape.
        Return False
    End Function

    ''' <summary>
    ''' Combines the stored transfer flags with extra bits: a tapered hole adds 8, and stored flags
    ''' with bit 2 set also get bit 4. For example flags 3 with a non-zero taper give 11, then 11 Or
    ''' 7 = 15; flags 1 with no taper give 1.
    ''' </summary>
    ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            'Return a flag indicating capabilities to the projection and annotation routines.
            'This is the old "TransferFlags"
            Dim iFlags As Integer
            'countersink handling
            If m_dblTaperAngle <> 0 Then
                ' iFlags stays 0 when there is no taper, and the stored flags are merged in by the
                ' next branch.
                iFlags = CInt(m_lDwgTransferFlags Or 8)
            End If
            'PPR 6587
            If (m_lDwgTransferFlags And 2) <> 0 Then
                iFlags = iFlags Or CInt(m_lDwgTransferFlags Or 4) 'Make sure to do this
            Else
                iFlags = iFlags Or CInt(m_lDwgTransferFlags)
            End If
            Return iFlags
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Opens the hole dialog in edit mode for a double-clicked hole. It exits without showing
    ''' anything while any other dialog of the host process is open. When the licence check fails,
    ''' the dialog still opens but is told the licence has expired.
    ''' </summary>
    Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        Dim dlg As dlgHoles
        Dim ICOpendialogs As IPROGetICOpenDialogs.GetICOpenWindows
        Dim lic As New IPROMain.IPROLic
        Dim licAddin As IPROMain.IPROLic.LicenseAddinType
        Dim lngValue As Long = 0
        Dim lngControl As Long = 0
        Dim zApp As interop.ICApiIronCAD.IZBaseApp
        Dim hWnd As Win32HWNDWrapper
        Dim oApp As Object, iHwnd As Integer
        Dim iID As Integer
        Dim bValid As Boolean = False
        oApp = objShapeHole.application
        zApp = Nothing
        Try
            ' Tries one application interface first and the other as a fallback; failures of
            ' either lookup are swallowed.
            zApp = oApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If zApp Is Nothing Then
                zApp = oApp.ZInovateApp
            End If
        Catch ex2 As Exception
        End Try
        ' The process ID scopes the open-dialog check to windows of this host instance.
        iID = zApp.GetProcessID()
        ICOpendialogs = New IPROGetICOpenDialogs.GetICOpenWindows()
        If Not (ICOpendialogs.AreAllDialogsClosed(iID)) Then Exit Sub

        ' Under the add-in licence only Full and WarningValid count as valid; every other result
        ' leaves bValid False.
        If lic.IsIronCADAddinVersion Then
            lic.SilentMode = False
            licAddin = lic.VerifyIronCADAddInLicense(zApp)
            Select Case licAddin
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bValid = True
                Case IPROMain.IPROLic.LicenseAddinType.WarningValid
                    bValid = True
            End Select
        Else
            lic.SilentMode = True
            ' The stand-alone licence is accepted only when the returned value minus the control
            ' value equals the fixed constant.
            lngValue = lic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lngControl)
            If lngValue - lngControl <> 15061985 Then
                bValid = False
            Else
                bValid = True
            End If

        End If

        ' The dialog receives the application, the shape and the edit flag before Show, so it can
        ' read the existing hole when it opens.
        dlg = New dlgHoles
        dlg.IZBaseApp = zApp
        dlg.ShapeHole = objShapeHole
        dlg.OnEdit = True
        dlg.LicenseExpired = Not (bValid)



        oApp = objShapeHole.application
        ' The host's main window handle is wrapped so the dialog is shown owned by that window.
        iHwnd = oApp.hwnd
        hWnd = New Win32HWNDWrapper(CType(iHwnd, IntPtr))

        dlg.Show(hWnd)

    End Sub

    ''' <summary>
    ''' A catalogue drop of a hole: the dropped shape becomes the new hole, shaped by dlgHoles (any of
    ''' the four kinds). As HoleNPT.DropHook, without a valid licence the shape is deleted.
    ''' </summary>
    Public Sub DropHook(ByVal objHole As Object, ByVal pDragDropHook As Object)
        ' Same licence rules as DblClick; here a failed check deletes the dropped shape instead of
        ' opening the dialog.
        Dim lic As New IPROMain.IPROLic
        Dim zApp As interop.ICApiIronCAD.IZBaseApp = pDragDropHook.application.ZIronCADApp
        Dim lngControl As Long = 0
        Dim bValid As Boolean
        If lic.IsIronCADAddinVersion Then
            lic.SilentMode = False
            Dim licAddin = lic.VerifyIronCADAddInLicense(zApp)
            bValid = licAddin = IPROMain.IPROLic.LicenseAddinType.Full Or licAddin = IPROMain.IPROLic.LicenseAddinType.WarningValid
        Else
            lic.SilentMode = False
            bValid = lic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lngControl) - lngControl = 15061985
        End If
        If Not bValid Then
            Call New ICAOCommon.SceneUtils().DeleteShape(objHole)
            Exit Sub
        End If

        ' The fastener parent transform arrives as 16 values that are copied row by row into a 4×4
        ' matrix.
        Dim mtx As Object = Nothing
        pDragDropHook.GetFastenerParent(mtx)
        Dim cParent As New ICAOCommon.ICMatrix4d
        Dim cUnits As New ICAOCommon.UnitUtils
        ' Index i goes to row i \ 4 and column i Mod 4, e.g. i = 13 lands in row 3, column 1; only
        ' indices 12 to 14 are unit-converted.
        For i As Integer = 0 To 15
            ' The translation (12 to 14) comes in mm; MultiHoles reads the matrix in page units.
            cParent(i \ 4, i Mod 4) = If(i < 12 Or i > 14, mtx(i), cUnits.ConvertUnits(objHole.Page, mtx(i), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS))
        Next
        ' OnEdit False puts the dialog in create mode with the parent matrix used to place the new
        ' hole.
        Dim dlg As New dlgHoles
        dlg.IZBaseApp = zApp
        dlg.ShapeHole = objHole
        dlg.ParentMatrix = cParent
        dlg.OnEdit = False
        dlg.Show(New Win32HWNDWrapper(CType(CInt(pDragDropHook.application.hwnd), IntPtr)))
    End Sub
    ''' <summary>
    ''' Re-reads the hole after a host update and, for threaded holes only, schedules the thread
    ''' image refresh; any exception is swallowed so the host's update is never interrupted.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)
        Try
            ' A missing shape, or one CanUpdate rejects, is left untouched.
            If shape Is Nothing Then Exit Sub
            If CanUpdate(shape) = False Then
                Exit Sub
            End If
            Dim timerCheckUpdate As System.Timers.Timer
            ' The lock pair wraps the read, and the Finally releases it even when GetHoleData
            ' throws.
            IncrementUpdateLocks()
            Dim bUpdate As Boolean = False
            Try
                If GetHoleData(shape) Then
                    ' Plain holes need no thread image, so only a loaded threaded record schedules
                    ' the timer.
                    If m_bIsThread Then
                        bUpdate = True
                    End If
                End If
            Finally
                DecrementUpdateLocks()
            End Try
            If bUpdate Then

                ' Each timer rebuilds the shape of its own call, so two calls within 100 ms
                ' both get their thread image.
                timerCheckUpdate = New System.Timers.Timer(100)
                ' The lambda captures this call's shape, and the timer raises Elapsed once after
                ' 100 ms on a thread-pool thread.
                AddHandler timerCheckUpdate.Elapsed, Sub(source As Object, e As System.Timers.ElapsedEventArgs) OnTimedEvent(shape)
                timerCheckUpdate.Enabled = True
                timerCheckUpdate.AutoReset = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works on a fresh instance so the timer callback does not reuse this object's fields;
    ''' UpdateThread reloads everything it needs from the shape.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal shape As Object)
        Dim CompHole As New HoleSimple
        CompHole.UpdateThread(shape)
    End Sub

    ''' <summary>
    ''' Redraws the thread image only for a threaded hole with positive depth that carries a record.
    ''' It uses the minor radius (D − P) / 2 in the hole's own units, not page units.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)
        If GetHoleData(Shape) Then
            If m_bIsThread Then
                If m_dblL > 0 Then
                    'Calcolo l'aumento del raggio dovuto alla svasatura
                    If m_dblTaperAngle <> 0 Then
                        Dim dblExtraRadius As Double
                        ' The radius grows by depth × tan(taper), e.g. depth 20 with a 2° taper
                        ' adds about 0.698, so D = 10, P = 1.5 gives 4.25 + 0.698 ≈ 4.948.
                        dblExtraRadius = m_dblL * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                        SetThreadImageNEW(Shape, ((m_dblD - m_dblP) / 2) + dblExtraRadius, 0.01, m_dblP)
                    Else
                        SetThreadImageNEW(Shape, (m_dblD - m_dblP) / 2, 0.01, m_dblP)
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-measures through holes and rewrites the profile and record when the depth changed; blind
    ''' holes and shapes without a record are left as they are, and all exceptions are swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)

        Dim dblNewDepth As Double
        Dim bResult As Boolean
        Dim utl As ICAOCommon.UnitUtils
        Try
            bResult = GetHoleData(shape)

            If bResult Then
                If m_bIsThrough Then
                    ' The measured height comes in page units and goes through metres to
                    ' millimetres or inches, matching the unit of the stored depth.
                    dblNewDepth = GetThroughHoleHeight(shape)
                    utl = New ICAOCommon.UnitUtils
                    If Not m_bIsImperial Then
                        dblNewDepth = utl.ConvertUnits(shape.Page, dblNewDepth, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                        dblNewDepth = utl.ConvertUnits(shape.Page, dblNewDepth, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                    Else
                        dblNewDepth = utl.ConvertUnits(shape.Page, dblNewDepth, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                        dblNewDepth = utl.ConvertUnits(shape.Page, dblNewDepth, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
                        ' Imperial depths get a small extra length added after conversion.
                        dblNewDepth += 0.0001
                    End If
                    ' A zero or negative measurement is ignored, and an unchanged depth causes no
                    ' rewrite, so repeated updates do not rebuild the shape.
                    If dblNewDepth > 0 Then
                        If dblNewDepth <> m_dblL Then
                            ' The thread length follows the depth, so a threaded through hole
                            ' stays threaded over its full height.
                            m_dblL = dblNewDepth
                            m_dblLF = m_dblL
                            setProfileDimensions(shape)
                            SetHoleData(shape)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new turned shape to the part's first history component and turns it into a hole with
    ''' the current field values; it returns Nothing when objPart is Nothing.
    ''' </summary>
    Function CreateInPart(ByVal objPart As Object) As Object
        Dim objIShape As Object = Nothing
        Dim objComponents As Object
        Dim objCircleComponent As Object

        If Not (objPart Is Nothing) Then
            'Add a Shape into the Part to hold the Holes
            objComponents = objPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).item(1)
            ' The fields must already hold the hole parameters (set through the properties)
            ' because UpdateShape reads them directly.
            objIShape = objComponents.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
            'Insert a Profile to host the Hole

            objCircleComponent = objIShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).item(1)
            ' Setting the sweep to subtract makes the revolved profile cut material from the part.
            objCircleComponent.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract
            UpdateShape(objIShape)
            Return (objIShape)
        End If
        Return (objIShape)

    End Function
    ''' <summary>
    ''' Applies the current fields to the shape and to each of its Links. The order is fixed: names,
    ''' profile, record, behaviour, page update, then thread image. UpdateThread reloads the fields
    ''' from the shape, so SetHoleData must come before it.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)

        Dim bNewVersion As Boolean = False
        Dim oLinks As Object
        ' Shapes whose hole version is below 6 are rebuilt first on the shape and every link with
        ' the current diameter and depth.
        If getHoleVersion(objIShape) < 6 Then
            bNewVersion = True
        End If
        If bNewVersion Then
            CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
            oLinks = objIShape.Links
            Dim l As Long
            For l = 1 To oLinks.Count
                CreateHoleNewVersion(oLinks.item(l), m_dblD, m_dblL)
            Next l
        End If

        ' Plain holes are named by diameter, or by the GAS text when that flag is set.
        If Not isThread Then
            If Not m_bTypeGAS Then
                SetShapeAndLinkNames(objIShape, "Hole " & Str(m_dblD))
            Else
                SetShapeAndLinkNames(objIShape, "Hole " & m_strGAS)
            End If
        Else
            'Dettaglieremo poi in base allo standard scelto Se comunque non Vuoto
            If Not m_bIsImperial Then
                If Not m_bTypeGAS Then
                    ' For pitches below 1 an explicit "x0" is written, since VB Str drops the
                    ' leading zero: P = 0.75 gives "Hole M6x0.75", while P = 1.25 on D = 8 gives
                    ' "Hole M8x1.25".
                    If m_dblP >= 1 Then
                        SetShapeAndLinkNames(objIShape, "Hole M" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_dblP)))
                    Else
                        SetShapeAndLinkNames(objIShape, "Hole M" & Trim(Str(m_dblD)) & "x0" & Trim(Str(m_dblP)))

                    End If
                Else
                    If m_dblP >= 1 Then
                        SetShapeAndLinkNames(objIShape, "Hole G" & Trim(m_strGAS) & "x" & Trim(Str(m_dblP)))
                    Else
                        SetShapeAndLinkNames(objIShape, "Hole G" & Trim(m_strGAS) & "x0" & Trim(Str(m_dblP)))
                    End If
                End If
            Else
                ' Imperial threaded holes are named by diameter and threads per inch rather than
                ' pitch.
                SetShapeAndLinkNames(objIShape, "Hole" & Trim(Str(m_dblD)) & "x" & Trim(Str(m_iThreadPerInch)))
            End If

        End If
        Dim i As Long
        ' The profile is recomputed on the shape and on each link so all copies share the same
        ' geometry.
        setProfileDimensions(objIShape)
        oLinks = objIShape.Links
        For i = 1 To oLinks.Count
            setProfileDimensions(oLinks.item(i))
        Next i

        'Set Shape hole Data
        SetHoleData(objIShape)
        ' Every link gets its own copy of the record, so a later GetHoleData on any link reads the
        ' same values.
        oLinks = objIShape.Links
        Dim l1 As Long
        For l1 = 1 To oLinks.Count
            SetHoleData(oLinks.item(l1))
        Next l1
        'Connect module to shape
        SetShapeBehavior(objIShape, CLASS_ID)
        ' Attaching CLASS_ID to the shape and its links lets the host send later events for any of
        ' them to this class.
        oLinks = objIShape.Links
        Dim l2 As Long
        For l2 = 1 To oLinks.Count
            SetShapeBehavior(oLinks.item(l2), CLASS_ID)
        Next l2
        ' The page is updated before the thread image is touched, so the thread is drawn on
        ' geometry that has been regenerated.
        objIShape.Page.Update(True)
        If m_bIsThread Then
            'If we just converted the hole to the new version, we need to do the connection again to the Links.
            If bNewVersion Then
                ' After a version rebuild the thread image is reset on the shape and each link,
                ' and each link is written back into the collection.
                ResetThreadImageNEW(objIShape)
                Dim i1, count As Long
                count = oLinks.Count
                For i1 = 1 To count
                    Dim oComp As Object
                    oComp = oLinks.item(i1)
                    ResetThreadImageNEW(oComp)
                    oLinks.item(i1) = oComp
                Next i1
            End If
            ' Each call reloads the record from the shape it is given, so links get their own
            ' stored values.
            UpdateThread(objIShape)
            Dim l3 As Long
            For l3 = 1 To oLinks.Count
                UpdateThread(oLinks.item(l3))
            Next l3

        End If
    End Sub

    Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        ' True only when the shape carries the hole record; the fields then hold its values for
        ' the caller to read through the properties.
        If GetHoleData(objShape) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes seven points of the hole's half profile into the first qualifying path: Variable(1,
    ''' k) holds the radius and Variable(2, k) the height, which is negative downward. Lengths are
    ''' converted to page units first, while angles stay in degrees.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)
        Dim objComp As Object = Nothing
        Dim iProfile As Object
        Dim dblAttuatoreDiamCalc As Double
        Dim dblWrenchBase As Double
        Dim dblThreadedL As Double
        Dim objProf As Object
        Dim dblWrenchDisp As Double
        Dim iCurrCircle As Integer
        Dim utl As ICAOCommon.UnitUtils
        Dim dblHToll As Double
        Dim dblThroughHoleHeight As Double
        Dim dblBendingHeight As Double = 0.0
        iProfile = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).item(1)
        objProf = iProfile.Profile

        ' Selects the first path that is real geometry or has more than six curves; when none
        ' qualifies, the last path examined is the one used.
        For iCurrCircle = 1 To objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            objComp = objProf.Components(DordaTra.EyeShapeComponentTypes.triPath).item(iCurrCircle)
            If (objComp.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And _
                objComp.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And _
                 objComp.Construction <> DordaTra.EyeScalarBTypes.triReferencePath) Or _
                objComp.NumberOfCurves > 6 Then Exit For
        Next


        utl = New ICAOCommon.UnitUtils
        If Not m_bIsImperial Then
            dblAttuatoreDiamCalc = utl.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblThroughHoleHeight = utl.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblThreadedL = utl.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblWrenchDisp = utl.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblHToll = utl.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Else


            dblAttuatoreDiamCalc = utl.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblThroughHoleHeight = utl.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblThreadedL = utl.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblWrenchDisp = utl.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dblHToll = utl.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If


        ' A plain hole's radius includes the tolerance, (D + HToll) / 2; a threaded hole uses the
        ' minor radius, (D − P) / 2, so D = 10, P = 1.5 gives 4.25.
        If Not m_bIsThread Then
            dblWrenchBase = (dblAttuatoreDiamCalc + dblHToll) / 2
        Else
            dblWrenchBase = (dblAttuatoreDiamCalc - dblWrenchDisp) / 2
        End If


        'Modifiche fatte per considerare le PUNTE svasate + incremento annesso
        If m_dblTaperAngle <> 0 Then
            ' The widening at the top is the full depth times tan(taper); it is 0 when there is no
            ' taper, so points 1 to 3 then sit at the base radius.
            dblBendingHeight = dblThroughHoleHeight * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
        End If
        ' Point 0 lies on the axis at the top face.
        objComp.Variable(1, 0).Value = 0
        objComp.Variable(2, 0).Value = 0

        ' Points 1 to 3 all share the top radius and height 0, so they coincide.
        objComp.Variable(1, 1).Value = dblWrenchBase + dblBendingHeight
        objComp.Variable(2, 1).Value = 0
        objComp.Variable(1, 2).Value = objComp.Variable(1, 1).Value
        objComp.Variable(2, 2).Value = objComp.Variable(2, 1).Value


        objComp.Variable(1, 3).Value = objComp.Variable(1, 1).Value
        objComp.Variable(2, 3).Value = objComp.Variable(2, 1).Value

        ' A plain hole runs straight from the top radius down to the base radius at full depth.
        If Not isThread Then
            objComp.Variable(1, 4).Value = objComp.Variable(1, 1).Value
            objComp.Variable(2, 4).Value = objComp.Variable(2, 1).Value
            objComp.Variable(1, 5).Value = dblWrenchBase
            objComp.Variable(2, 5).Value = -dblThroughHoleHeight

        Else

            ' When the thread is shorter than the depth, point 4 marks the thread end just inside
            ' the wall (factor 0.9995) and point 5 the bottom at base radius. With a taper, point
            ' 4's radius is widened by (depth − thread length) × tan(taper).
            If Not (m_dblL = m_dblLF) Then
                If m_dblTaperAngle <> 0 Then
                    dblBendingHeight = (dblThroughHoleHeight - dblThreadedL) * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                    objComp.Variable(1, 4).Value = (dblWrenchBase + dblBendingHeight) * 0.9995
                    objComp.Variable(2, 4).Value = -dblThreadedL
                Else
                    objComp.Variable(1, 4).Value = dblWrenchBase * 0.9995
                    objComp.Variable(2, 4).Value = -dblThreadedL
                End If
                objComp.Variable(1, 5).Value = dblWrenchBase
                objComp.Variable(2, 5).Value = -dblThroughHoleHeight
            Else
                ' A thread over the full depth puts points 4 and 5 at the same place at the
                ' thread's end.
                objComp.Variable(1, 4).Value = dblWrenchBase
                objComp.Variable(2, 4).Value = -dblThreadedL
                objComp.Variable(1, 5).Value = dblWrenchBase
                objComp.Variable(2, 5).Value = -dblThreadedL
            End If
        End If

        ' The cone height is radius / tan(angle / 2), e.g. radius 4.25 with a 118° point gives
        ' 4.25 / tan 59° ≈ 2.554; a 0 or negative angle leaves a flat bottom.
        Dim dblHToBottom As Double
        dblHToBottom = 0
        'added check on bottom angle > 0
        If m_dblAngPunta > 0 Then dblHToBottom = dblWrenchBase / Math.Tan(Math.PI / 180 * m_dblAngPunta / 2)
        ' Point 6 closes the profile on the axis below the hole depth by the cone height.
        objComp.Variable(1, 6).Value = 0
        objComp.Variable(2, 6).Value = -(dblThroughHoleHeight + dblHToBottom)

    End Sub
    ''' <summary>
    ''' Writes the fields into the shape's first variable component, creating one if the shape has
    ''' none. The slot layout must match GetHoleData exactly, since each slot is read back by its
    ''' index.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)
        Dim objCmp As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objCmp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).add
        Else
            objCmp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        ' An existing identifier is kept; otherwise the one already stored in number slot 2 is
        ' reused, and a new one is generated only when that is also 0.
        If m_lngCompID = 0 Then
            m_lngCompID = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            If m_lngCompID = 0 Then m_lngCompID = Utils.GenerateUniqueID
        End If
        ' The name and number slots at index 0 hold fixed marker values for the record.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009

        'Aux 1 contiene il codice di IRONPRO corrente
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HoleSimple"
        'Aux 2 contiene la versione IRONPRO --- La utilizzeremo poi per eventuali incompatibilità tra versioni
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = ""
        'Settiamo i parametri
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009
        ' Number slot 1 set to 1 is the check GetHoleData relies on to accept the record.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = 1
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)
        ' CInt(True) stores -1, and any non-zero value is read back as True.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = CInt(m_bTypeGAS)
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = m_iTypeThread
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = m_iTypeToll
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value = m_dblTaperAngle

        If m_bIsThread Then
            If m_bCallout Then
                ' Slot 6 encodes the thread state: 3 for threaded with callout, 1 for threaded
                ' without, 0 for plain; GetHoleData treats any value above 0 as threaded.
                objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3
            Else
                'Da non passare in disegno
                objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 1
            End If
            ' Threaded holes store the threaded length in slot 11, pitch in 12 and depth in 9.
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value = m_strCallout
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblLF
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_dblP
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = m_dblL
        Else
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 0
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value = ""

            ' Plain holes reuse slots 11 and 12 for depth and tolerance, and slot 9 is left as it
            ' was.
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblL
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_dblHToll
        End If

        ' The through flag goes in number slot 7, and the ray-test hit count is stored as text
        ' only for through holes.
        If m_bIsThrough Then
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = 1
            ' Str gives a leading space for non-negative values, and Val ignores it when the
            ' record is read back.
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = Str(m_MaxHitNumberInRayTest)
        Else
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = 0
            objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = ""
        End If

        ' Bottom angle, diameter, standard, code and data file are stored the same way for every
        ' hole kind.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value = m_dblAngPunta
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile

        'PPR 8965
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value = CInt(m_bCallP)
        ' Slots 25 to 29 hold the five callout option flags as -1 or 0.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 26).Value = CInt(m_bCallTd)
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 27).Value = CInt(m_bCallH)
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 28).Value = CInt(m_bCallD1)
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 29).Value = CInt(m_bCallC)

        'PPR 10889
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value = CInt(m_bIsImperial)
        ' Slots 50 and 51 hold the unit system and threads per inch; a record without them reads
        ' back as metric with 0 threads per inch.
        objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 51).Value = m_iThreadPerInch
    End Sub

    ''' <summary>
    ''' Loads the fields from the shape's record and returns True. It returns False when the shape
    ''' has no variable component or its number slot 1 is not 1, and then no field is changed.
    ''' </summary>
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        Dim objCmp As Object

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            ' Only the first variable component is read, matching where SetHoleData writes.
            objCmp = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

            'The Inov8 Property is object key
            If objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = 1 Then
                'PPR 7155

                m_lngCompID = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
                m_bTypeGAS = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
                m_iTypeThread = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
                m_iTypeToll = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value

                m_dblTaperAngle = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value
                ' Any positive slot 6 value marks a threaded hole, and that same value becomes the
                ' transfer flags.
                If objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value > 0 Then
                    m_bIsThread = True
                    m_lDwgTransferFlags = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
                    ' Only the value 3 turns the callout on; 1 is threaded with no callout.
                    If objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3 Then
                        m_bCallout = True
                    Else
                        m_bCallout = False
                    End If
                    m_strCallout = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value
                    m_dblLF = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value
                    m_dblP = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value

                    m_dblL = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value
                Else

                    ' For a plain hole the callout is cleared and the thread length is not loaded,
                    ' so m_dblLF keeps its earlier value.
                    m_bIsThread = False
                    m_bCallout = False
                    m_strCallout = ""
                    m_dblL = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value

                    m_dblP = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value
                    ' The tolerance read from slot 12 is also copied into the pitch field,
                    ' mirroring how SetHoleData wrote it.
                    m_dblHToll = m_dblP

                End If
                ' The stored number converts to Boolean, so any non-zero value means a through
                ' hole.
                m_bIsThrough = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value

                ' Val parses the stored text and returns 0 for empty text.
                m_MaxHitNumberInRayTest = CInt(Val(objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value))
                m_dblAngPunta = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value

                m_dblD = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
                m_strNorma = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value
                'PPR 8965
                m_bCallP = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value
                m_bCallTd = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 26).Value
                m_bCallH = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 27).Value
                m_bCallD1 = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 28).Value
                m_bCallC = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 29).Value
                'PPR 10889
                m_bIsImperial = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value
                ' All fields have been loaded at this point, so callers can rely on the full
                ' record.
                m_iThreadPerInch = objCmp.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 51).Value
                Return True

            End If
        End If

        ' No record was found, so the fields still hold whatever they held before the call.
        Return False
    End Function
End Class
