' Supplies the drawing side, through IC2DProjectedThreads, with the data it needs to draw a boss
' thread in projection: callout text, inner and outer diameters, length, offset, direction and
' fixed taper and hole answers. GetProjectedThreadInformation drives the sequence: it stores the
' shape, calls Initialize (which calls GetData and detects whether the drawing environment is
' active), then asks each Get method in turn and stops at the first False. GetDiameters and
' GetPositionInformation read the page of m_objIShape, so a shape must be set first. Values are
' held in page units and turned into millimetres by GetValueInSystemUnits.
Imports System
Imports System.Runtime.InteropServices
Imports IROS = interop.ICApiIronCAD
Imports Microsoft.Win32

<Guid("DE33A837-FD95-11D4-85CB-00E08110F9CF"), ClassInterface(ClassInterfaceType.None), ProgId("BossThread.PShape")> Partial Public Class PShape
    Implements ICAOCommon.IC2DProjectedThreads

    Private m_dblD As Double        'Diametro del filetto
    Private m_dblL As Double        'Lunghezza del filetto
    Private m_dblP As Double        'Passo del filetto
    ''' <summary>
    ''' Values 1 and 3 shorten the reported thread length by half a pitch on a plain boss; see
    ''' GetPositionInformation.
    ''' </summary>
    Private m_intSm As Integer      'Smussi (start mill)
    Private m_dblEdge As Double     'Diametro Edge
    ''' <summary>
    ''' Any value above zero makes the callout use m_strThreadDiam and m_strThreadLabel instead of
    ''' the numeric diameter and the "M" prefix.
    ''' </summary>
    Private m_iThreadType As Integer
    Private m_strThreadDiam As String

    Private m_bPInCallout As Boolean
    Private m_bHInCallout As Boolean

    'Variabili per l'output dei dati
    Private m_bCallout As Boolean
    ''' <summary>
    ''' Handed out as ProjectionFlags through CInt, so it must fit in an Integer.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Rewritten by the IC2DProjectedThreads Callout getter, so reading Callout after that getter
    ''' returns the rebuilt text.
    ''' </summary>
    Private m_strCallout As String

    Private m_dCenterX As Double
    Private m_dCenterY As Double
    Private m_dCenterZ As Double

    Private m_dDirX As Double
    Private m_dDirY As Double
    Private m_dDirZ As Double

    Private m_objPartSelected As Object
    ''' <summary>
    ''' Set by Initialize and by GetProjectedThreadInformation; its page property supplies the
    ''' length units for every conversion below.
    ''' </summary>
    Private m_objIShape As Object

    Private m_bCreateRunOut As Boolean
    Private m_dLenRunOut As Double
    Private m_dDiamRunOut As Double

    Private m_dDg As Double
    Private m_dG1 As Double
    Private m_dG2 As Double
    Private m_dR As Double

    Private m_objRunOutIShape As Object

    Private m_dTaperAngle As Double

    Private m_objPage As Object
    ' CHANGE for BOSS Variant
    ' 27/01/2011
    Private m_bIsImperial As Boolean

    Private m_strThreadLabel As String
    ' 08/08/2011
    Private m_iUnitLenght As Integer
    Private m_bUserPitch As Boolean

    ''' <summary>
    ''' Any value above zero marks a left-hand thread and adds "SX" to the callout.
    ''' </summary>
    Private m_iThreadMode As Integer

    ' 16/08/2013
    ' Varianti
    Private m_iBossShapeID As Integer
    Private m_iRunoutShapeID As Integer

    'Varaibili per il bosslink tipo giunto
    Private m_bIsEnglisUnit As Boolean

    'Variabili per il boss link selezionato (tipo giunto o cilindro)
    Public Property dblLenCyl As Double
    Public Property dblDiamCyl As Double
    Public Property dblLenROut As Double
    Public Property dblDiamRout As Double
    ''' <summary>
    ''' When non-zero, the thread starts after the cylinder and run-out, so GetPositionInformation
    ''' offsets it by dblLenCyl + dblLenROut and skips the chamfer shortening.
    ''' </summary>
    Public Property iBossThreadType As Integer


    ''' <summary>
    ''' Same GUID as the Guid attribute on the class.
    ''' </summary>
    Private Const CLASS_ID As String = "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
    Private Const FILE_THREAD_TEXTURE As String = "3iaoftt.jpg"

    Private m_cIZBaseApp As IROS.IZBaseApp

    ' 25 Maggio 2017
    Private m_bPlacingOnICD As Boolean

#Region "ROUTINE"

    ''' <summary>
    ''' GetDiameters also forces the backing field to True when the page is in feet, inches or
    ''' yards, and nothing here sets it back to False.
    ''' </summary>
    Public Property EnglishUnit() As Boolean
        Get
            Return m_bIsEnglisUnit
        End Get
        Set(ByVal value As Boolean)
            m_bIsEnglisUnit = value
        End Set
    End Property

    Public ReadOnly Property IZBaseApp() As Object
        Get
            Return m_cIZBaseApp
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public Property ThreadLabel() As String
        Get
            Return m_strThreadLabel
        End Get
        Set(ByVal value As String)
            m_strThreadLabel = value
        End Set
    End Property

    Public Property ThreadMode() As Integer
        Get
            Return m_iThreadMode
        End Get
        Set(ByVal value As Integer)
            m_iThreadMode = value
        End Set
    End Property

    Public Property TaperAngle() As Double
        Get
            Return m_dTaperAngle
        End Get
        Set(ByVal value As Double)
            m_dTaperAngle = value
        End Set
    End Property

    Public Property ThreadType() As Integer
        Get
            Return m_iThreadType
        End Get
        Set(ByVal value As Integer)
            m_iThreadType = value
        End Set
    End Property

    Public Property ThreadValue() As String
        Get
            Return m_strThreadDiam
        End Get
        Set(ByVal value As String)
            m_strThreadDiam = value
        End Set
    End Property

    Public Property Diameter() As Double
        Get
            Return m_dblD
        End Get
        Set(ByVal value As Double)
            m_dblD = value
        End Set
    End Property

    Public Property DiameterSelEdge() As Double
        Get
            Return m_dblEdge
        End Get
        Set(ByVal value As Double)
            m_dblEdge = value
        End Set
    End Property

    ' 16/08/2013
    ' Parametro utente 
    Public Property Length() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal value As Double)
            m_dblL = value
        End Set
    End Property

    ' 05/03/2018
    Public Property ThreadPitch() As Double
        Get
            Return m_dblP
        End Get
        Set(value As Double)
            m_dblP = value
        End Set
    End Property

    Public Property ChamferType() As Integer
        Get
            Return m_intSm
        End Get
        Set(ByVal value As Integer)
            m_intSm = value
        End Set
    End Property


    Public Property TransferFlags() As Long
        Get
            Return m_lDwgTransferFlags
        End Get
        Set(ByVal value As Long)
            m_lDwgTransferFlags = value
        End Set
    End Property

    Public Property isCallout() As Boolean
        Get
            Return m_bCallout
        End Get
        Set(ByVal value As Boolean)
            m_bCallout = value
        End Set
    End Property

    Public Property PitchInCallout() As Boolean
        Get
            Return m_bPInCallout
        End Get
        Set(ByVal value As Boolean)
            m_bPInCallout = value
        End Set
    End Property

    Public Property LengthInCallout() As Boolean
        Get
            Return m_bHInCallout
        End Get
        Set(ByVal value As Boolean)
            m_bHInCallout = value
        End Set
    End Property

    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal value As String)
            m_strCallout = value
        End Set
    End Property

    Public ReadOnly Property Precision() As Integer
        ' Restituisce la precisione del callout (Quote di GARSAVIK5 Slot)
        Get
            Try
                ' Int truncates the application's dialog precision; any failure of the late-bound
                ' call, such as no part selected, falls back to 2 decimals.
                Return Int(m_objPartSelected.application.DialogPrecision)
            Catch ex As Exception
                Return 2
            End Try
        End Get
    End Property

#End Region

#Region "Shift Data"

    Public Property CreateRunOut() As Boolean
        Get
            Return m_bCreateRunOut
        End Get
        Set(ByVal value As Boolean)
            m_bCreateRunOut = value
        End Set
    End Property

    Public Property RunOutLength() As Double
        Get
            Return m_dLenRunOut
        End Get
        Set(ByVal value As Double)
            m_dLenRunOut = value
        End Set
    End Property

    Public Property RunOutDiameter() As Double
        Get
            Return m_dDiamRunOut
        End Get
        Set(ByVal value As Double)
            m_dDiamRunOut = value
        End Set
    End Property

    Public Property Dg() As Double
        Get
            Return m_dDg
        End Get
        Set(ByVal value As Double)
            m_dDg = value
        End Set
    End Property

    Public Property G1() As Double
        Get
            Return m_dG1
        End Get
        Set(ByVal value As Double)
            m_dG1 = value
        End Set
    End Property

    Public Property G2() As Double
        Get
            Return m_dG2
        End Get
        Set(ByVal value As Double)
            m_dG2 = value
        End Set
    End Property

    Public Property R() As Double
        Get
            Return m_dR
        End Get
        Set(ByVal value As Double)
            m_dR = value
        End Set
    End Property

    Public ReadOnly Property IShape() As Object
        Get
            Return m_objIShape
        End Get
    End Property

#End Region

    ' CHANGE for BOSS Variant
    ' 27/01/2011
    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal value As Boolean)
            m_bIsImperial = value
        End Set
    End Property

    '' 16/08/2013
    '' Varianti con una apposita scelta della lunghezza in 
    '' corrispondenza del fondo o all'interno delle sedi
    '' di montaggio
    Public Property UnitLenght() As Integer
        Get
            Return m_iUnitLenght
        End Get
        Set(ByVal value As Integer)
            m_iUnitLenght = value
        End Set
    End Property

    Public Property IsUserPitch() As Boolean
        Get
            Return m_bUserPitch
        End Get
        Set(ByVal value As Boolean)
            m_bUserPitch = value
        End Set
    End Property

#Region "IC2DProjectedThreads"

    ''' <summary>
    ''' Builds the thread callout, e.g. thread type 0, diameter 10, pitch 1.5 and no stored text
    ''' gives "M10 x 1.5"; the pitch's decimal comma is swapped for a point so locales with comma
    ''' decimals still print "1.5".
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Dim strDiam As String = CStr(m_dblD)
            Dim strMode As String
            Dim strLabel As String = "M"
            strMode = ""

            If m_iThreadType > 0 Then
                strDiam = m_strThreadDiam
                strLabel = m_strThreadLabel
            End If

            If m_iThreadMode > 0 Then strMode = "SX"

            ' Unless the stored callout already holds " x", this getter writes the rebuilt
            ' text back into m_strCallout, so the Callout property returns it afterwards.
            If m_strCallout = "" Then
                m_strCallout = strLabel & strDiam & " x " & m_dblP.ToString().Replace(",", ".")
            Else
                If Not m_strCallout.Contains(" x") Then
                    If strMode = "" Then
                        ' In the drawing environment the text keeps a trailing " x ", e.g. "M10 x
                        ' "; elsewhere it is just "M10".
                        If m_bPlacingOnICD Then
                            m_strCallout = strLabel & strDiam & " x "
                        Else
                            m_strCallout = strLabel & strDiam
                        End If
                    Else
                        ' A left-hand thread without stored pitch text becomes, e.g., "M10 x SX".
                        m_strCallout = strLabel & strDiam & " x " & strMode
                    End If
                Else
                    ' Text already holding " x" is returned with the mode appended but is not
                    ' stored, e.g. "M10 x 1.5 SX", or "M10 x 1.5 " with a trailing space for a
                    ' right-hand thread.
                    Return m_strCallout & " " & strMode
                End If
            End If

            Return m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' Outer diameter is the nominal diameter; inner diameter is nominal minus one pitch, e.g. 10 -
    ''' 1.5 = 8.5, both in page units before being converted to millimetres.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters

        Dim oUnit As New ICAOCommon.UnitUtils
        Dim dblDiam As Double = m_dblD
        Dim dblPitch As Double
        Dim ICPageUnit As ICAOCommon.UnitUtils.ICUnit
        Dim lPageUnit As Long
        Dim objPage As Object

        ' A unit setting of 1 means the diameter was entered in inches and is converted to
        ' millimetres first.
        If m_iUnitLenght = 1 Then dblDiam = oUnit.ConvertUnits(m_objIShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

        ICPageUnit = oUnit.GetPageLengthUnits(m_objIShape.page)
        If ICPageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_FEET Or ICPageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES Or ICPageUnit = ICAOCommon.UnitUtils.ICUnit.UNIT_YARDS Then m_bIsEnglisUnit = True

        dblPitch = m_dblP
        ' On English-unit pages the pitch field holds threads per inch, so 1 / m_dblP gives the
        ' pitch in inches, e.g. 20 gives 0.05 in, which is then converted to page units.
        If m_bIsEnglisUnit Then dblPitch = Utils.InchesToPageUnits(m_objIShape.page, 1 / m_dblP)

        OuterDiameter = GetValueInSystemUnits(m_objIShape.page, dblDiam)

        objPage = m_objIShape.page
        lPageUnit = oUnit.GetPageLengthUnits(objPage)

        ' This converts the stored pitch field itself, after dblPitch was already taken, so it
        ' does not change this call's inner diameter but does change the half-pitch used later by
        ' GetPositionInformation and each later call.
        If m_bIsImperial Then m_dblP = oUnit.ConvertUnits(m_objIShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

        InnerDiameter = GetValueInSystemUnits(m_objIShape.page, dblDiam - dblPitch)

        Return True

    End Function

    ''' <summary>
    ''' A boss is not a hole, so no hole data is reported and the call returns False.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        Return False
    End Function

    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        IsHole = False
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation

        Dim oUnit As ICAOCommon.UnitUtils
        Dim dblOffset As Double = 0
        Dim dblLen As Double
        Dim lPageUnit As Long
        Dim objPage As Object

        ' Example: cylinder length 5 and run-out length 3 give an offset of 8.
        If iBossThreadType <> 0 Then dblOffset = dblLenCyl + dblLenROut

        dblLen = m_dblL

        oUnit = New ICAOCommon.UnitUtils
        objPage = m_objIShape.page
        lPageUnit = oUnit.GetPageLengthUnits(objPage)

        ' Imperial lengths are converted from inches to millimetres before the chamfer adjustment.
        If m_bIsImperial Then dblLen = oUnit.ConvertUnits(m_objIShape.page, dblLen, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

        ' Chamfer type 1 or 3 (the thread end chamfer) on a plain boss (iBossThreadType = 0)
        ' shortens the thread by half a pitch, e.g. 20 - 1.5 / 2 = 19.25.
        If (m_intSm = 1 Or m_intSm = 3) And iBossThreadType = 0 Then dblLen -= m_dblP / 2

        Length = GetValueInSystemUnits(m_objIShape.page, dblLen)
        OffsetDistance = GetValueInSystemUnits(m_objIShape.page, dblOffset)

        Return True

    End Function

    ''' <summary>
    ''' Each step runs only while every earlier one succeeded; GetDiameters must run before
    ''' GetPositionInformation because it may convert the stored pitch used there.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation

        Dim bResult As Boolean = True

        ' Stored before Initialize so the shape is kept even if Initialize fails early.
        m_objIShape = Shape

        ' Returns False for a Nothing shape, which skips every later step and leaves the ByRef
        ' outputs untouched.
        If bResult Then bResult = IC2DProjectedThreads_Initialize(Shape)
        If bResult Then bResult = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bResult Then bResult = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bResult Then bResult = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bResult Then bResult = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bResult Then bResult = IC2DProjectedThreads_GetIsHole(IsHole)
        If bResult Then bResult = IC2DProjectedThreads_GetTaperProjection(TaperProjection)

        Return bResult

    End Function

    ''' <summary>
    ''' The boss thread is always straight, whatever the TaperAngle property holds.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        Angle = 0
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        TaperProjection = False
        Return True
    End Function

    ''' <summary>
    ''' The thread axis is always reported as +Z.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        VecX = 0
        VecY = 0
        VecZ = 1
        Return True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Loads the thread data through GetData for a non-null shape and decides whether the callout
    ''' is being placed in a drawing.
    ''' </summary>
    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize

        Dim bResult As Boolean = True
        Dim cIZBaseApp As IROS.IZBaseApp
        Dim objApp As Object

        If Not Shape Is Nothing Then
            m_objIShape = Shape
            bResult = GetData()

            ' Reset on every call so a previous drawing-environment result cannot carry over.
            m_bPlacingOnICD = False
            objApp = Shape.application
            cIZBaseApp = Nothing
            ' Any failure reaching the IronCAD application or its active environment is swallowed
            ' and leaves the flag False, so the callout is built as for a non-drawing placement.
            Try
                cIZBaseApp = CType(objApp.ZIronCADApp, IROS.IZBaseApp)
                Try
                    If cIZBaseApp.EnvironmentMgr.ActiveEnvironment.EnvType = IROS.eZEnvType.Z_ENV_DRAWING Then m_bPlacingOnICD = True
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        Else
            bResult = False
        End If

        Return bResult

    End Function

    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            ' CInt raises an OverflowException if the stored Long is outside the Integer range.
            Return CInt(m_lDwgTransferFlags)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Converts a value from the page's length unit to millimetres, e.g. 0.5 on an inch page
    ''' returns 12.7.
    ''' </summary>
    Private Function GetValueInSystemUnits(ByVal objPage As Object, ByVal Value As Double) As Double

        Dim oUnit As ICAOCommon.UnitUtils
        Dim ICPageUnit As Long

        oUnit = New ICAOCommon.UnitUtils
        'From Page Units to Inches
        ICPageUnit = oUnit.GetPageLengthUnits(objPage)

        ' Debug.Print is compiled only into debug builds and prints the inch value for tracing; it
        ' does not affect the result.
        Debug.Print(oUnit.ConvertUnits(objPage, Value, ICPageUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES))

        GetValueInSystemUnits = oUnit.ConvertUnits(objPage, Value, ICPageUnit, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        oUnit = Nothing

    End Function


End Class
