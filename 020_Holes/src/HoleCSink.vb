' Holds the parameters of a countersunk hole (plain, metric-threaded, pipe-threaded or imperial)
' in private fields, and moves them between those fields and a variable component on a host shape:
' GetHoleData reads a fixed slot layout and SetHoleData writes it. CreateInPart and UpdateShape
' build or rebuild a subtracting turned shape from the fields. On the shape and on each linked
' shape they set the name, the profile points, the stored record and the behavior, then draw the
' thread image. The IC2DProjectedThreads members answer a drawing projector: Initialize loads the
' record from the shape and must come first, and the Get members then report diameters, depths,
' offsets and flags in metres. PostUpdate, Update and DblClick react to shape events: they reread
' a threaded hole after a 100 ms timer, resync a through hole's depth with the part, or open the
' edit dialog.
Imports System.Math
Imports System.Windows.Forms
Imports Infragistics.Win
Imports DordaTra
Imports System.EventArgs
Imports Holes.Utils
Imports IPROGetICOpenDialogs.GetICOpenWindows
Imports IPROMain.IPROLic

''' <summary>
''' Exposed to COM under this ProgId and Guid with no class interface generated, so COM clients
''' reach the members through the implemented interface; CLASS_ID repeats the same Guid for
''' SetShapeBehavior.
''' </summary>
<System.Runtime.InteropServices.ProgId("Holes.HoleCSink"), System.Runtime.InteropServices.Guid("88D03358-D7EE-11D4-85A2-00E08110F9CF"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class HoleCSink
    Implements ICAOCommon.IC2DProjectedThreads

    'membri privati
    Private m_dblD As Double 'diametro foro (valore nominale)
    Private m_dblL As Double 'profondita di foratura
    Private m_dblLF As Double 'profondita filettatura
    Private m_dblP As Double 'passo filettatura
    Private m_dblAngPunta As Double 'angolo di punta
    ''' <summary>
    ''' Used only for unthreaded holes: it widens the profile radius and is saved in slot 12, which
    ''' GetHoleData also copies into m_dblP.
    ''' </summary>
    Private m_dblHToll As Double 'altezza tollerata
    Private m_dblDInc As Double 'diametro inicisione
    Private m_dblAInc As Double 'angolo sede inicisione
    Private m_dblTaperAngle As Double 'angolo di inclinazione per forature inclinate
    Private m_bIsThread As Boolean 'filettato oppure no
    Private m_bIsThrough As Boolean 'cieco oppure passante
    Private m_bTypeGAS As Boolean 'filettatura GAS
    Private m_strGAS As String 'codice calibro gas
    Private m_bCallout As Boolean 'visualizza il callout
    Private m_bCallP As Boolean
    Private m_bCallTd As Boolean
    Private m_bCallH As Boolean
    Private m_bCallD1 As Boolean
    Private m_bCallC As Boolean
    Private m_iTypeThread As Integer 'Tipologia di filettatura "metrica fine", "metrica grossa", ecc.
    Private m_iTypeToll As Integer 'Tipologia della tolleranza di diametro. (H9, H7, H10)
    Private m_strNorma As String
    Private m_strCodice As String
    Private m_strDataFile As String
    Private m_strCallout As String
    ''' <summary>
    ''' Loaded from slot 6 of the record, so it is 1 or 3 for a threaded hole; ProjectionFlags adds
    ''' bits on top of it.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Zero means no ID has been assigned yet; SetHoleData then takes the ID stored on the shape or
    ''' generates a new one.
    ''' </summary>
    Private m_lngCompID As Long 'ID univoco del componente vite
    ''' <summary>
    ''' Written as text to the name of slot 7, and only for through holes.
    ''' </summary>
    Private m_MaxHitNumberInRayTest As Integer
    Private Const CLASS_ID As String = "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
    ''' <summary>
    ''' Set by Initialize when the host's active environment is a drawing; the interface Callout
    ''' getter reads it.
    ''' </summary>
    Private m_bPlacingOnICD As Boolean
    Private m_bIsImperial As Boolean
    Private m_iThreadPerInch As Integer

    ''' <summary>
    ''' Used instead of the pitch in the shape name of imperial threads; saved in slot 51.
    ''' </summary>
    Public Property ThreadPerInch() As Integer
        Get
            Return m_iThreadPerInch
        End Get
        Set(ByVal Value As Integer)
            m_iThreadPerInch = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches every length field from millimetres to inches; saved in slot 50 as CInt, so True is
    ''' stored as -1.
    ''' </summary>
    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal Value As Boolean)
            m_bIsImperial = Value
        End Set
    End Property

    'proprieta'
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

    ''' <summary>
    ''' A nonzero value set here is kept by SetHoleData instead of being replaced.
    ''' </summary>
    Public Property HoleID() As Long
        Get
            HoleID = m_lngCompID
        End Get
        Set(ByVal Value As Long)
            m_lngCompID = Value
        End Set
    End Property

    ''' <summary>
    ''' In degrees. A nonzero value tilts the profile wall, adds bit 8 in ProjectionFlags and is
    ''' returned unchanged by GetTaperFromMajorDiameter.
    ''' </summary>
    Public Property TaperAngle() As Double
        Get
            TaperAngle = m_dblTaperAngle
        End Get
        Set(ByVal Value As Double)
            m_dblTaperAngle = Value
        End Set
    End Property

    ''' <summary>
    ''' Nominal major diameter; the thread code subtracts the pitch from it to get the minor
    ''' diameter, for example 10 - 1.5 = 8.5.
    ''' </summary>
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

    ''' <summary>
    ''' Point angle in degrees; zero means a flat bottom, which turns off TaperProjection and flag
    ''' 64.
    ''' </summary>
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

    ''' <summary>
    ''' Diameter at the top of the countersink cone, which starts at depth 0 in the profile.
    ''' </summary>
    Public Property CounterDiameter() As Double
        Get
            CounterDiameter = m_dblDInc
        End Get
        Set(ByVal Value As Double)
            m_dblDInc = Value
        End Set
    End Property

    ''' <summary>
    ''' Included angle in degrees; the code halves it before taking the tangent.
    ''' </summary>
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

    ''' <summary>
    ''' When set, Update replaces the depth with the part's measured through height, and
    ''' setProfileDimensions makes the thread run the full depth.
    ''' </summary>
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

    ''' <summary>
    ''' Only saved to slot 4 and restored from it, as TollID is with slot 5.
    ''' </summary>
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

    ''' <summary>
    ''' GetHoleData overwrites this with slot 6, so a value set here lasts only until the next read.
    ''' </summary>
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

    ''' <summary>
    ''' Raw stored text; the interface Callout property below may rebuild it and write it back here.
    ''' </summary>
    Public Property Callout() As String
        Get
            Callout = m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property

#Region "IC2DProjectedThreads Implementation"

    ''' <summary>
    ''' The getter changes m_strCallout as a side effect, so the built text is what SetHoleData
    ''' later saves to the name of slot 6. Read it after Initialize, because m_bPlacingOnICD is
    ''' refreshed there.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Dim prefix As String
            ' The prefix is chosen in order: "M" by default, replaced by "G" for pipe threads,
            ' then cleared for imperial, so imperial wins over the pipe flag.
            If m_bIsThread And m_bCallout Then
                prefix = "M" 'standard metric threads
                If m_bTypeGAS Then
                    prefix = "G" 'British ISO standard pipe threads
                End If
                If m_bIsImperial Then
                    prefix = ""
                End If
                If m_strCallout = "" Then 'callout is blank, build one
                    ' Example: code "10" and pitch 1.5 give "M10 x 1.5". In a culture whose
                    ' decimal separator is a comma, ToString yields "1,5", which the Replace turns
                    ' into "1.5".
                    m_strCallout = prefix & m_strCodice & " x " & (m_dblP.ToString.Replace(",", ".")) 'use "." for the decimal number separator
                Else
                    ' Text with no "x" is replaced by only the prefix, the code and " x " when the
                    ' object is being placed in a drawing; otherwise the user's text is kept as it
                    ' is.
                    If Not (m_strCallout.Contains("x")) Then
                        'put M and the code if not present and if placing on the detail element
                        If m_bPlacingOnICD = True Then m_strCallout = prefix & m_strCodice & " x "
                    End If
                End If
            Else
                ' Unthreaded holes, or threads with the callout turned off, end with an empty
                ' callout.
                m_strCallout = ""
            End If
            IC2DProjectedThreads_Callout = m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' Reports the minor diameter D - P as inner and D as outer, both in metres; for example D 10
    ''' mm and P 1.5 mm give 0.0085 and 0.01. For unthreaded holes m_dblP holds the HToll value
    ''' after GetHoleData, so inner is D - HToll.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        'Here, the shape is a countersink or a counterbore but is using the 2D Thread Block. Thus all diameters are in X, not Y
        Dim CX_Unit As New ICAOCommon.UnitUtils
        If (m_bIsImperial = False) Then
            InnerDiameter = CX_Unit.ConvertUnits(Nothing, m_dblD - m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            OuterDiameter = CX_Unit.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
        Else
            InnerDiameter = CX_Unit.ConvertUnits(Nothing, m_dblD - m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            OuterDiameter = CX_Unit.ConvertUnits(Nothing, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
        End If
        IC2DProjectedThreads_GetDiameters = True
    End Function


    ''' <summary>
    ''' Fills the hole geometry in metres; the counterbore outputs are zeroed because this shape has
    ''' only a countersink.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        'If IC2DProjectedThreads_HoleInformationFlags = GET_ALL_DATA, this function will be called in order to enquire if it is possible to extract the geometric properties of the hole without using an IShape
        'Here, the shape is a countersink or a counterbore but is using the 2D Thread Block.
        bHoleDepthIsFinite = Not (m_bIsThrough)
        ' Depth and countersink diameter are the only lengths converted; the angles pass through
        ' as stored or as radians.
        Dim CX_Unit As New ICAOCommon.UnitUtils
        If (m_bIsImperial = False) Then
            dHoleDepth = CX_Unit.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            dCountersinkDiameter = CX_Unit.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
        Else
            dHoleDepth = CX_Unit.ConvertUnits(Nothing, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            dCountersinkDiameter = CX_Unit.ConvertUnits(Nothing, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
        End If
        dCounterboreDepth = 0
        dCounterboreDiameter = 0
        dCountersinkAngle = m_dblAInc
        dBottomAngle = m_dblAngPunta
        ' Converts degrees to radians on request; for example a 90 degree countersink becomes
        ' about 1.5708.
        If Not bWantAnglesInDegrees Then
            dCountersinkAngle = m_dblAInc * PI / 180
            dBottomAngle = m_dblAngPunta * PI / 180
        End If
        IC2DProjectedThreads_GetHoleInformation = True
    End Function


    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        'This callback routine is called in order to determine if the ICAO object is a hole or a boss
        'Here, we always answer that it is a hole, since this object calculates data only for holes!
        IsHole = True
        IC2DProjectedThreads_GetIsHole = True
    End Function


    ''' <summary>
    ''' The block below runs only when diameter, countersink diameter, pitch and countersink angle
    ''' are all positive. Otherwise Length and OffsetDistance are left as the caller passed them,
    ''' and the function still returns True.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        'Here, the shape is a hole (is either a thread or a countersink or a counterbore).  Hole detection code is required in order to prepare the correct data from this callback routine.
        'First of all, the information contained in the Y point of the diameter determines the required length of the threads
        'In fact PointIC2DProjectedThreads.Y contains the full length of the possible thread length.
        'The concept of the X coordinate instead is ambiguos: it determines if the length dimension must be applied starting from the smallest diameter or from the greatest one (minor or major diameter).
        'Since point.Y > rThreadLength, the X position identifies the threaded depth zone.

        'X : offset to apply to the thread length;
        'Y : Thread length.

        If (m_dblD > 0) And (m_dblDInc > 0) And (m_dblP > 0) And (m_dblAInc > 0) Then
            Dim radD As Double

            ' Minor radius of the thread, for example (10 - 1.5) / 2 = 4.25.
            radD = (m_dblD - m_dblP) / 2

            Dim radInc As Double
            Dim offSert As Double

            'Serve per definire l'offset
            radInc = (m_dblDInc / 2)

            ' Axial height of the countersink cone between the countersink radius and the minor
            ' radius. With countersink diameter 20 and angle 90: (10 - 4.25) / tan(45 degrees) =
            ' 5.75, so the thread starts 5.75 below the top.
            offSert = (radInc - radD) / Tan(PI / 180 * m_dblAInc / 2)
            ' Rounded to three decimals before conversion; UpdateThread computes the same height
            ' without rounding.
            offSert = Round(offSert, 3)

            Dim CX_Unit As New ICAOCommon.UnitUtils
            If (m_bIsImperial = False) Then
                ' The thread length is measured from the end of the cone, for example thread depth
                ' 15 - 5.75 = 9.25 mm, which is reported as 0.00925 m.
                Length = CX_Unit.ConvertUnits(Nothing, m_dblLF - offSert, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                OffsetDistance = CX_Unit.ConvertUnits(Nothing, offSert, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            Else
                Length = CX_Unit.ConvertUnits(Nothing, m_dblLF - offSert, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
                OffsetDistance = CX_Unit.ConvertUnits(Nothing, offSert, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_METERS)
            End If
        End If

        IC2DProjectedThreads_GetPositionInformation = True
    End Function

    ''' <summary>
    ''' Runs the individual callbacks in the same order as a caller using them one by one, and stops
    ''' at the first that returns False. In this class only Initialize can return False, because
    ''' every other callback here returns True.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation
        'This callback routine is called after Initialize and before Terminate and it is used in ICAO V3 and better.
        Dim boolRtn As Boolean = True
        ' Must come first: it loads every field the later calls read from the shape's record.
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_Initialize(Shape)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetIsHole(IsHole)
        If (boolRtn = True) Then boolRtn = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        Return boolRtn
    End Function


    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        Angle = m_dblTaperAngle
        IC2DProjectedThreads_GetTaperFromMajorDiameter = True
    End Function


    ''' <summary>
    ''' A taper projection is reported only for a blind hole with a nonzero point angle.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        'Bools projection active if the hole is not a through hole and has a bottom angle
        If m_bIsThrough = True Or m_dblAngPunta = 0 Then
            TaperProjection = False
        Else
            TaperProjection = True
        End If

        IC2DProjectedThreads_GetTaperProjection = True
    End Function

    ''' <summary>
    ''' Projects along negative Z, matching the profile, whose depth values are all zero or
    ''' negative.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        'This function returns the direction where to project. Must be a unit vector
        VecX = 0
        VecY = 0
        VecZ = -1
        IC2DProjectedThreads_GetThreadDirection = True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        'Contains the part of information to return to the ICAD program
        Get
            ' Base value 3, with bit 64 added when there is a point angle; for example a 118
            ' degree point gives 3 Or 64 = 67.
            Dim flags As Integer = 3
            If m_dblAngPunta <> 0 Then flags = flags Or 64
            Return flags
        End Get
    End Property


    ''' <summary>
    ''' Returns False without touching m_bPlacingOnICD when the shape carries no countersink record;
    ''' otherwise the fields are loaded and the drawing flag is recomputed.
    ''' </summary>
    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        'The only argument is a Shape which can be also the assembly object
        If GetHoleData(Shape) = True Then
            Dim CXObject As Object, CX As interop.ICApiIronCAD.IZBaseApp
            m_bPlacingOnICD = False
            ' Late-bound access: Shape must expose an application object. Failures in resolving
            ' the host or its environment are swallowed and leave m_bPlacingOnICD False.
            CXObject = Shape.application
            CX = Nothing
            Try
                CX = CXObject.ZIronCADApp
                Try
                    If CX.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            ' True here does not depend on whether the host environment could be read.
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Starts from the stored slot 6 value, adds bit 8 when the hole is tapered, and adds bit 4
    ''' when bit 2 is set. For example 3 (callout on) gives 3 Or 4 = 7, and with a taper 3 Or 8 Or 4
    ''' = 15; 1 (callout off) stays 1.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        'Values passed to ICAO to tune projections
        Get
            Dim flags As Long = m_lDwgTransferFlags
            If (m_dblTaperAngle <> 0) Then
                flags = m_lDwgTransferFlags Or 8
            End If
            If (flags And 2) <> 0 Then
                IC2DProjectedThreads_ProjectionFlags = CInt(flags Or 4) 'Project Thread Dia As Aux View = 4
            Else
                IC2DProjectedThreads_ProjectionFlags = CInt(flags)
            End If
        End Get
    End Property

#End Region

    'metodi pubblici
    'esegue un doppio click sul foro per eseguire la ridefinizione dei parametri
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)
        'define objects
        Dim objApp As Object
        ' Opens the hole dialog in edit mode for the double-clicked shape. The dialog is shown
        ' modelessly and does the editing itself; this method only prepares it.
        Dim frm As dlgHoles
        Dim EyeOpenDialogs As IPROGetICOpenDialogs.GetICOpenWindows
        Dim LicenseMgr As IPROMain.IPROLic
        Dim IRFlag As Boolean
        Dim Expired1 As Long
        Dim Serial As Long

        ' Expired1 and Serial are filled only on the non-add-in license path.
        LicenseMgr = New IPROMain.IPROLic
        Expired1 = 0
        Serial = 0

        IRFlag = False


        ' Late-bound: the shape must expose Application, and the host object is read from it by
        ' trying two property names in turn.
        objApp = objShapeHole.Application

        Dim CX As interop.ICApiIronCAD.IZBaseApp = Nothing

        Try
            CX = objApp.ZIronCADApp
        Catch ex As Exception

        End Try

        Try

            ' The second name is tried only when the first gave nothing; both failures are
            ' swallowed.
            If CX Is Nothing Then
                CX = objApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try

        Dim iProcessID As Integer
        ' Needs CX resolved by one of the tries above, since the process ID is read from it.
        iProcessID = CInt(CX.GetProcessID())
        EyeOpenDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Leaves without opening anything while the host process still has any of its dialogs
        ' open.
        If Not EyeOpenDialogs.AreAllDialogsClosed(iProcessID) Then
            Exit Sub
        End If

        If LicenseMgr.IsIronCADAddinVersion Then

            LicenseMgr.SilentMode = False
            ' Only Full or Network licenses set IRFlag; any other result leaves it False.
            Select Case LicenseMgr.VerifyIronCADAddInLicense(objApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    IRFlag = True
                Case IPROMain.IPROLic.LicenseAddinType.Network
                    IRFlag = True
            End Select
        Else
            ' Silent verification against a license file in the application folder; IRFlag comes
            ' from comparing the returned values with a fixed number.
            LicenseMgr.SilentMode = True
            Expired1 = LicenseMgr.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", Serial)
            If (Expired1 - Serial) <> 15061985 Then IRFlag = False Else IRFlag = True
        End If


        frm = New dlgHoles
        frm.IZBaseApp = CX
        frm.ShapeHole = objShapeHole
        frm.OnEdit = True
        ' The dialog is told the license is expired whenever IRFlag stayed False.
        frm.LicenseExpired = Not (IRFlag)
        objApp = objShapeHole.Application
        Dim hWnd As Integer

        ' The host's main window handle becomes the owner of the modeless dialog through the
        ' wrapper.
        hWnd = CType(objApp.hwnd, Integer)

        Dim MyWindow As New Win32HWNDWrapper(hWnd)


        frm.Show(MyWindow)
    End Sub

    ''' <summary>
    ''' Reacts to a shape update by scheduling a thread image rebuild for threaded countersinks.
    ''' Exceptions anywhere in it are swallowed, so a failure leaves the shape unchanged.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)
        Try
            If shape Is Nothing Then
                Exit Sub
            End If
            ' Shapes that Utils.CanUpdate rejects are left alone before any lock is taken.
            If Utils.CanUpdate(shape) = False Then
                Exit Sub
            End If
            ' Update locks bracket the read of the hole record. The decrement runs before the
            ' timer is created, also when the read fails.
            Utils.IncrementUpdateLocks()
            Dim IsCountersinkCandidate As Boolean
            IsCountersinkCandidate = False
            Try
                If GetHoleData(shape) = True Then
                    ' Only a readable record with a thread schedules the rebuild; plain
                    ' countersinks need no thread image.
                    If m_bIsThread = True Then
                        IsCountersinkCandidate = True
                    End If
                End If
            Finally
                Utils.DecrementUpdateLocks()
            End Try
            If IsCountersinkCandidate = True Then
                ' The 100 ms delay moves the rebuild out of the current update.
                Dim CS_Timer As New System.Timers.Timer(100)
                ' Each timer rebuilds the shape of its own call, so a second PostUpdate within
                ' 100 ms does not replace the first one's shape.
                AddHandler CS_Timer.Elapsed, Sub(source As Object, e As System.Timers.ElapsedEventArgs) OnTimedEvent(shape)
                CS_Timer.Enabled = True
                ' AutoReset False makes the timer fire once.
                CS_Timer.AutoReset = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnTimedEvent(ByVal shape As Object)
        ' A fresh instance does the work, so this object's fields are not overwritten by the
        ' reread.
        Dim hole As New HoleCSink
        ' Runs on the timer's thread-pool thread, because no synchronizing object is set on the
        ' timer.
        hole.UpdateThread(shape)
    End Sub

    ''' <summary>
    ''' Draws the thread image on a threaded shape from its own stored record, passing lengths in
    ''' the stored units (mm or in). It does nothing when the record cannot be read, the depth is
    ''' not positive or the hole is unthreaded.
    ''' </summary>
    Public Sub UpdateThread(ByVal Shape As Object)
        If Me.GetHoleData(Shape) Then
            If (m_dblL > 0) Then
                If (m_bIsThread) Then

                    Dim offSert As Double
                    Dim OffTaper As Double
                    Dim radD As Double


                    ' Minor radius, for example (10 - 1.5) / 2 = 4.25.
                    radD = (m_dblD - m_dblP) / 2

                    ' Cone height down to the minor radius, as in GetPositionInformation but
                    ' without rounding; for example 5.75 for a 20 diameter, 90 degree countersink.
                    offSert = ((m_dblDInc / 2) - radD) / Tan(PI / 180 * m_dblAInc / 2)

                    If m_dblTaperAngle <> 0 Then
                        ' Radial growth over the full depth: depth 20 with a 2 degree taper adds
                        ' 20 * tan(2 degrees), about 0.70, to the radius.
                        OffTaper = m_dblL * Tan(PI / 180 * m_dblTaperAngle)
                        Utils.SetThreadImageNEW(Shape, ((radD) + OffTaper), ((offSert) + 0.01), m_dblP)
                    Else
                        ' The thread image starts slightly below the cone, by 5% of the remaining
                        ' depth: depth 20 and cone 5.75 give 5.75 + 0.05 * 14.25 = 6.4625.
                        Utils.SetThreadImageNEW(Shape, ((radD)), ((offSert) + (Abs(m_dblL - offSert) * 0.05)), m_dblP)
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a through hole's depth equal to the part's thickness along the hole; blind holes and
    ''' shapes without a record pass through unchanged, and errors are swallowed.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)
        'Update shape
        Try
            Dim offset As Double
            If GetHoleData(shape) Then
                If m_bIsThrough Then
                    ' The height comes in page units and is converted through centimetres to
                    ' millimetres or inches, matching the stored depth.
                    offset = Utils.GetThroughHoleHeight(shape) 'find distance from XY plane to opposite hole wall
                    Dim CX_Unit As New ICAOCommon.UnitUtils
                    If (m_bIsImperial = False) Then
                        offset = CX_Unit.ConvertUnits(shape.Page, offset, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
                        offset = CX_Unit.ConvertUnits(shape.Page, offset, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
                    Else
                        offset = CX_Unit.ConvertUnits(shape.Page, offset, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS)
                        offset = CX_Unit.ConvertUnits(shape.Page, offset, ICAOCommon.UnitUtils.ICUnit.UNIT_CENTIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
                    End If


                    ' A non-positive height is ignored, and an unchanged one skips the rewrite, so
                    ' repeated updates with the same thickness do not touch the shape.
                    If offset > 0 Then
                        If offset <> m_dblL Then
                            m_dblL = offset
                            m_dblLF = m_dblL
                            ' The thread depth follows the new depth, and the profile is rewritten
                            ' before the record so both agree.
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
    ''' Adds a new turned shape to the first history component of objPart, sets it to subtract
    ''' material, and builds it from the current fields, so the properties must be set before the
    ''' call. Returns Nothing when objPart is Nothing.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objSubPart As Object
        Dim objShape, objTapCompo As Object

        CreateInPart = Nothing
        If objPart Is Nothing Then
            Exit Function
        End If
        objSubPart = objPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
        objShape = objSubPart.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
        objTapCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
        ' Subtract makes the turned profile cut the hole out of the part.
        objTapCompo.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract
        UpdateShape(objShape)
        CreateInPart = objShape
    End Function

    ''' <summary>
    ''' Rebuilds a hole shape and every shape linked to it from the current fields, applying name,
    ''' profile, record and behavior in that order to each.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim OldVersion As Boolean = False

        ' Records with a version below 6 are first converted through CreateHoleNewVersion, using
        ' the current diameter and depth.
        If getHoleVersion(objIShape) < 6 Then OldVersion = True

        If OldVersion = True Then
            CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
        End If


        ' Builds the shape name. Str gives no leading zero for values below 1, so "x0" is inserted
        ' before it: pitch 0.75 gives "CSHole M10x0.75", while pitch 1.5 gives "CSHole M10x1.5".
        Dim iTemp As String
        If Not Me.isThread Then
            If Not Me.m_bTypeGAS Then
                iTemp = "CSHole " & Str(Me.m_dblD)
            Else
                iTemp = "CSHole " & Me.m_strGAS
            End If
        Else
            If Not Me.m_bIsImperial Then
                If Not Me.m_bTypeGAS Then
                    If m_dblP >= 1 Then
                        iTemp = "CSHole M" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(m_dblP))
                    Else
                        iTemp = "CSHole M" & Trim(Str(Me.m_dblD)) & "x0" & Trim(Str(m_dblP))
                    End If
                Else
                    If m_dblP >= 1 Then
                        iTemp = "CSHole G" & Trim(Me.m_strGAS) & "x" & Trim(Str(m_dblP))
                    Else
                        iTemp = "CSHole G" & Trim(Me.m_strGAS) & "x0" & Trim(Str(m_dblP))
                    End If
                End If
            Else
                ' Imperial threads name the shape by diameter and threads per inch instead of
                ' pitch.
                iTemp = "CSHole" & Trim(Str(Me.m_dblD)) & "x" & Trim(Str(m_iThreadPerInch))
            End If
        End If
        SetShapeAndLinkNames(objIShape, iTemp)
        setProfileDimensions(objIShape)

        ' Links is read again before each loop, so each pass sees the link list as it is at that
        ' point.
        Dim objLinks As Object
        Dim j As Long
        objLinks = objIShape.Links
        For j = 1 To objLinks.Count
            setProfileDimensions(objLinks.Item(j))
        Next
        ' The record is written after the profile and before UpdateThread, because UpdateThread
        ' rereads its data from this record.
        SetHoleData(objIShape)

        objLinks = objIShape.Links
        For j = 1 To objLinks.Count
            SetHoleData(objLinks.Item(j))
        Next
        SetShapeBehavior(objIShape, CLASS_ID)

        objLinks = objIShape.Links
        For j = 1 To objLinks.Count
            SetShapeBehavior(objLinks.Item(j), CLASS_ID)
        Next

        ' The page is updated before the thread image is drawn, so the image is built on the
        ' regenerated geometry.
        objIShape.Page.Update()

        If m_bIsThread Then
            UpdateThread(objIShape)
            For j = 1 To objLinks.Count
                UpdateThread(objLinks.Item(j))
            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the shape carries a countersink record, which is then loaded into the
    ''' fields; otherwise False and the fields are untouched.
    ''' </summary>
    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean
        'restituisce informazioni su un foro data la shape del foro.
        If GetHoleData(objShape) Then GetHoleInformationsByShape = True
    End Function

    'metodi privati
    'determina i dimensionali dell'oggetto
    Private Sub setProfileDimensions(ByVal objShape As Object)
        ' Writes the seven profile points of the turned section as radius (index 1) and depth
        ' (index 2) in page units. Points run from the axis at the top, out to the countersink
        ' edge, down the cone to the hole wall, down to the hole depth, and back to the axis at
        ' the drill point.
        Dim objEx As Object
        Dim objProfile As Object
        Dim profile As Object
        Dim holeProximityOriginal As Double
        Dim zOffset As Double
        Dim dimA As Double
        Dim dimL As Double
        Dim dimLF As Double
        Dim dimP As Double
        Dim dimL1 As Double
        Dim dimD1 As Double
        Dim vertDistVariable As Double
        Dim intProfile As Integer

        profile = Nothing

        'disimpegno e verifica exptrude
        objProfile = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)

        'attiva il profilo
        objEx = objProfile.Profile

        ' Picks the first path that is not construction, infinite construction or reference
        ' geometry, or that has more than 6 curves; when none matches, the last path examined is
        ' used.
        For intProfile = 1 To objEx.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
            profile = objEx.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(intProfile)

            If ((profile.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry) And (profile.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction) And (profile.Construction <> DordaTra.EyeScalarBTypes.triReferencePath)) Or profile.NumberOfCurves > 6 Then Exit For
        Next


        Dim UTL As New ICAOCommon.UnitUtils
        If (m_bIsImperial = False) Then
            dimA = UTL.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS) 'holeDiameter
            dimL = UTL.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS) 'holeDepth
            dimLF = UTL.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS) 'threadDepth
            dimP = UTL.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimL1 = UTL.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimD1 = UTL.ConvertUnits(objShape.page, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Else
            dimA = UTL.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimL = UTL.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimLF = UTL.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimP = UTL.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimL1 = UTL.ConvertUnits(objShape.page, m_dblHToll, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dimD1 = UTL.ConvertUnits(objShape.page, m_dblDInc, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If

        ' The wall radius is the nominal radius widened by half of HToll for a plain hole, and the
        ' minor radius for a thread.
        If Not Me.m_bIsThread Then
            zOffset = (dimA + dimL1) / 2
        Else
            zOffset = (dimA - dimP) / 2
        End If

        ' Cone height from the countersink radius down to the wall radius; it stays 0 when the
        ' countersink angle is not positive, which puts point 3 at the top.
        If Me.m_dblAInc > 0 Then vertDistVariable = (dimD1 / 2 - zOffset) / Tan(PI / 180 * m_dblAInc / 2)
        ' A through hole is threaded over its full depth.
        If m_bIsThrough Then dimLF = dimL
        ' Radial growth over the full depth for tapered holes; it is 0 otherwise.
        If m_dblTaperAngle <> 0 Then holeProximityOriginal = dimL * Tan(PI / 180 * m_dblTaperAngle)


        ' Points 0 to 2 are the axis and the countersink edge at depth 0; point 2 repeats point 1.
        profile.Variable(1, 0).Value = 0
        profile.Variable(2, 0).Value = 0
        profile.Variable(1, 1).Value = dimD1 / 2
        profile.Variable(2, 1).Value = 0
        profile.Variable(1, 2).Value = profile.Variable(1, 1).Value
        profile.Variable(2, 2).Value = profile.Variable(2, 1).Value
        ' End of the cone, moved outward by the taper growth.
        profile.Variable(1, 3).Value = zOffset + holeProximityOriginal
        profile.Variable(2, 3).Value = (-vertDistVariable)

        ' A plain hole has a single wall from the cone to the full depth, so point 4 repeats point
        ' 3.
        If Not Me.isThread Then
            profile.Variable(1, 4).Value = profile.Variable(1, 3).Value
            profile.Variable(2, 4).Value = profile.Variable(2, 3).Value
            profile.Variable(1, 5).Value = zOffset
            profile.Variable(2, 5).Value = -(dimL)
            Dim smussValue As Double = 0

            ' Height of the drill point cone: radius / tan(half angle), for example 4.25 / tan(59
            ' degrees), about 2.55, for a 118 degree point.
            If Me.m_dblAngPunta > 0 Then smussValue = zOffset / Tan(PI / 180 * m_dblAngPunta / 2)
            profile.Variable(1, 6).Value = 0
            profile.Variable(2, 6).Value = -(dimL + smussValue)
        Else
            ' When the thread stops before the hole bottom, point 4 marks the thread end and point
            ' 5 the hole bottom.
            If (dimL <> dimLF) Then
                If m_dblTaperAngle <> 0 Then
                    holeProximityOriginal = (dimL - dimLF) * Tan(PI / 180 * m_dblTaperAngle)
                    ' Point 4 uses the taper growth over only the unthreaded length and is scaled
                    ' by 0.9995, which places it just inside that radius.
                    profile.Variable(1, 4).Value = ((zOffset) + holeProximityOriginal) * 0.9995

                    profile.Variable(2, 4).Value = -(dimLF)
                Else
                    profile.Variable(1, 4).Value = (zOffset) * 0.9995
                    profile.Variable(2, 4).Value = -(dimLF)
                End If

                profile.Variable(1, 5).Value = zOffset
                profile.Variable(2, 5).Value = -(dimL)
            Else
                ' Thread and hole depth are equal, so points 4 and 5 coincide at the bottom.
                profile.Variable(1, 4).Value = zOffset
                profile.Variable(2, 4).Value = -(dimLF)
                profile.Variable(1, 5).Value = zOffset
                profile.Variable(2, 5).Value = -(dimLF)
            End If
            Dim smussValue As Double = 0
            If Me.m_dblAngPunta > 0 Then smussValue = zOffset / Tan(PI / 180 * m_dblAngPunta / 2)
            profile.Variable(1, 6).Value = 0
            profile.Variable(2, 6).Value = -(dimL + smussValue)
        End If
    End Sub

    'imposta i dati del foro nel model builder
    Private Sub SetHoleData(ByVal objShape As Object)
        ' Writes the fields into the shape's first variable component, creating it when the shape
        ' has none. The slot layout must match GetHoleData, which reads the same slots back.
        Dim objHoleVarCompo As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            objHoleVarCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            objHoleVarCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        ' An ID already stored on the shape is reused before a new one is generated, so rewriting
        ' a record keeps its ID.
        If m_lngCompID = 0 Then
            m_lngCompID = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            If m_lngCompID = 0 Then
                m_lngCompID = Utils.GenerateUniqueID()
            End If
        End If
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HoleCounterSink"
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = ""
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009
        ' Slot 1 = 3 is the marker that GetHoleData requires before reading anything else.
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = 3 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID) 'tag
        ' Booleans are saved with CInt, so True is stored as -1 and False as 0; GetHoleData turns
        ' any nonzero value back into True.
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value = CInt(m_bTypeGAS) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value = m_iTypeThread 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value = m_iTypeToll 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value = m_dblTaperAngle
        ' Slot 6 encodes the thread state: 0 plain, 1 threaded without callout, 3 threaded with
        ' callout. GetHoleData also loads it as the drawing transfer flags.
        If (m_bIsThread) Then
            If m_bCallout Then
                objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3
            Else
                objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 1
            End If
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value = m_strCallout
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblLF
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_dblP
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = m_dblL
        Else
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 0
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value = ""
            ' For a plain hole, slots 11 and 12 hold depth and HToll instead of thread depth and
            ' pitch, and slot 9 is not written.
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblL
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_dblHToll
        End If
        If m_bIsThrough = True Then
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = 1
            ' Str puts a leading space before a non-negative number; Val in GetHoleData ignores it
            ' when reading back.
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = Str(m_MaxHitNumberInRayTest) ' tag
        Else
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = 0
            objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = ""
        End If
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value = m_dblAngPunta
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = m_dblD
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value = m_strNorma
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value = m_strCodice
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value = m_dblDInc 'diametro smusso
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 18).Value = m_dblAInc
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value = CInt(m_bCallP) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 26).Value = CInt(m_bCallTd) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 27).Value = CInt(m_bCallH) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 28).Value = CInt(m_bCallD1) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 29).Value = CInt(m_bCallC) 'tag

        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value = CInt(m_bIsImperial) 'tag
        objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 51).Value = m_iThreadPerInch 'tag
    End Sub

    'ottiene i dimensionali del foro/filettatura nel model builder. I dati sono irrecuperabili e quindi la funzione ritorna False
    'se non ci sono informazioni sul foro/filettatura.
    Private Function GetHoleData(ByVal objShape As Object) As Boolean
        ' Loads every field from the shape's first variable component and returns True, but only
        ' when that component exists and slot 1 is 3. Otherwise it returns False and leaves the
        ' fields as they were.
        Dim objHoleVarCompo As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            objHoleVarCompo = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = 3 Then
                m_lngCompID = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value 'tag id univoco componente
                m_bTypeGAS = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 3).Value
                m_iTypeThread = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 4).Value
                m_iTypeToll = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 5).Value
                m_dblTaperAngle = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value
                ' Any positive slot 6 value means a threaded hole; only the value 3 also restores
                ' the callout text.
                If (objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value > 0) Then
                    m_bIsThread = True
                    m_lDwgTransferFlags = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
                    If (objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3) Then
                        m_bCallout = True
                        m_strCallout = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value
                    Else
                        m_bCallout = False
                        m_strCallout = ""
                    End If
                    m_dblLF = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value 'LF
                    m_dblP = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value 'P
                    m_dblL = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value 'L

                Else
                    m_bIsThread = False
                    m_bCallout = False
                    m_strCallout = ""
                    ' For a plain hole, slot 11 is the depth and slot 12 is HToll, which is loaded
                    ' into both m_dblP and m_dblHToll.
                    m_dblL = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value 'L
                    m_dblP = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value
                    m_dblHToll = m_dblP
                End If
                ' The through flag and the ray-test count are read for both kinds of hole; an
                ' empty slot 7 name gives 0 through Val.
                m_bIsThrough = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value
                m_MaxHitNumberInRayTest = Val(objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value)
                m_dblAngPunta = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value
                m_dblD = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value
                m_strNorma = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value
                m_strCodice = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value
                m_strDataFile = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value
                m_dblDInc = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 16).Value 'diametro smusso
                m_dblAInc = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 18).Value

                m_bCallP = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 25).Value
                m_bCallTd = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 26).Value
                m_bCallH = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 27).Value
                m_bCallD1 = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 28).Value
                m_bCallC = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 29).Value

                m_bIsImperial = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 50).Value
                m_iThreadPerInch = objHoleVarCompo.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 51).Value
                ' The fields above are assigned before this point, so a caller that gets True sees
                ' a complete set read from this one shape.
                GetHoleData = True
            End If
        End If
    End Function

End Class
