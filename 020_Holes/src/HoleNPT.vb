' Implements a threaded hole feature for the host CAD scene. It builds a subtracting turn shape
' and draws its half-profile from the diameter, pitch, depths and taper. All parameters are kept
' in the shape's variable component, so that later calls can reload them. GetHoleData loads that
' table and the live profile Radius/Length into the private fields, and SetHoleData writes the
' fields back; Initialize, PostUpdate and the projected-thread queries all read fields that
' GetHoleData must have filled first. CreateInPart and UpdateShape build or resize the geometry,
' DropHook and DblClick open the dialog only after a license check, and PostUpdate refreshes the
' thread image while holding an update lock.
Imports System.Runtime.InteropServices
Imports ICAOCommon.SceneUtils
Imports ICAOCommon.Utils

<Guid("A29D69B1-77A0-4aa8-A174-03450CDF6BD2"), ProgId("Holes.HoleNPT"), ClassInterface(ClassInterfaceType.None)> _
Public Class HoleNPT

    Implements ICAOCommon.IC2DProjectedThreads
    ''' <summary>
    ''' Nominal diameter in user units: millimeters, or inches when m_bIsImperial is set.
    ''' Overwritten by twice the profile Radius whenever that parameter exists.
    ''' </summary>
    Private m_dblD As Double
    ''' <summary>
    ''' Hole depth, in millimeters, or inches when m_iUnitLenght is nonzero in the interface methods
    ''' or equals 1 in the geometry code. Stored in variable slot 9.
    ''' </summary>
    Private m_dblL As Double
    ''' <summary>
    ''' Thread depth, in the same units as m_dblL. GetHoleData resets it to the hole depth whenever
    ''' the profile has a Length parameter.
    ''' </summary>
    Private m_dblLF As Double
    ''' <summary>
    ''' Thread pitch, in the units chosen by m_bIsImperial. It sets the inner and outer projected
    ''' diameters and the profile radius (D - P) / 2.
    ''' </summary>
    Private m_dblP As Double
    ''' <summary>
    ''' Taper angle in degrees, converted with PI / 180 before Tan. Any nonzero value tapers the
    ''' profile and adds bit 8 to ProjectionFlags.
    ''' </summary>
    Private m_dblTaperAngle As Double
    ''' <summary>
    ''' Saved into number slot 6 as 3 when True and as 1 when False. GetHoleData maps a stored 3
    ''' back to True.
    ''' </summary>
    Private m_bCallout As Boolean
    Private m_iTypeThread As Integer
    Private m_strNorma As String
    Private m_strCodice As String
    Private m_strDataFile As String
    Private m_strCallout As String
    ''' <summary>
    ''' Loaded from number slot 6 only when that slot is positive. ProjectionFlags derives its
    ''' result from it.
    ''' </summary>
    Private m_lDwgTransferFlags As Long
    ''' <summary>
    ''' Hole identifier kept in number slot 2. Zero means not yet assigned, which makes SetHoleData
    ''' look one up or generate one.
    ''' </summary>
    Private m_lngCompID As Long
    ''' <summary>
    ''' Set by Initialize to the last shape that loaded successfully.
    ''' </summary>
    Private m_objIShapeHole

    Private m_objPage
    Private m_bIsImperial As Boolean
    Private m_strThreadLabel As String
    ''' <summary>
    ''' Length unit for the depths. The geometry code treats exactly 1 as inches, while the
    ''' interface methods treat any nonzero value as inches.
    ''' </summary>
    Private m_iUnitLenght As Integer

    Private m_iThreadType As Integer
    ''' <summary>
    ''' Persisted in number slot 22. It is separate from ThreadID, which wraps m_iTypeThread.
    ''' </summary>
    Public Property ThreadType() As Integer
        Get
            Return m_iThreadType
        End Get
        Set(ByVal value As Integer)
            m_iThreadType = value
        End Set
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


    Public Property HoleID() As Long
        Get
            Return m_lngCompID
        End Get
        Set(ByVal value As Long)
            m_lngCompID = value
        End Set
    End Property


    ''' <summary>
    ''' Same GUID as the class attribute. UpdateShape writes it through SetShapeBehavior on the
    ''' shape and each of its links.
    ''' </summary>
    Const CLASS_ID = "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"

    Public Property TaperAngle() As Double
        Get
            Return m_dblTaperAngle
        End Get
        Set(ByVal value As Double)
            m_dblTaperAngle = value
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

    Public Property Depth() As Double
        Get
            Return m_dblL
        End Get
        Set(ByVal value As Double)
            m_dblL = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps m_iTypeThread, which SetHoleData and GetHoleData never read or write.
    ''' </summary>
    Public Property ThreadID() As Integer
        Get
            Return m_iTypeThread
        End Get
        Set(ByVal value As Integer)
            m_iTypeThread = value
        End Set
    End Property

    Public Property ThreadDepth() As Double
        Get
            Return m_dblLF
        End Get
        Set(ByVal value As Double)
            m_dblLF = value
        End Set
    End Property

    Public Property ThreadPitch() As Double
        Get
            Return m_dblP
        End Get
        Set(ByVal value As Double)
            m_dblP = value
        End Set
    End Property

    Public Property Norme() As String
        Get
            Return m_strNorma
        End Get
        Set(ByVal value As String)
            m_strNorma = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_strCodice
        End Get
        Set(ByVal value As String)
            m_strCodice = value
        End Set
    End Property
    Public Property FileData() As String
        Get
            Return m_strDataFile
        End Get
        Set(ByVal value As String)
            m_strDataFile = value
        End Set
    End Property

    ''' <summary>
    ''' Selects inches or millimeters for Diameter and ThreadPitch only. The depths follow
    ''' UnitLenght instead.
    ''' </summary>
    Public Property IsImperial() As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(ByVal value As Boolean)
            m_bIsImperial = value
        End Set
    End Property
    Public Property UnitLenght() As Integer
        Get
            Return m_iUnitLenght
        End Get
        Set(ByVal value As Integer)
            m_iUnitLenght = value
        End Set
    End Property

    Public Property TransferFlags() As Long
        Get
            Return m_lDwgTransferFlags
        End Get
        Set(ByVal Value As Long)
            m_lDwgTransferFlags = Value
        End Set
    End Property

    Public Property isCallout() As Boolean
        Get
            Return m_bCallout
        End Get
        Set(ByVal Value As Boolean)
            m_bCallout = Value
        End Set
    End Property
    Public Property Callout() As String
        Get
            Return m_strCallout
        End Get
        Set(ByVal Value As String)
            m_strCallout = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the callout lazily and caches it. When empty, it becomes "NPT" + code + " x " + pitch
    ''' with any comma turned into a point. For example, code "1/2" and pitch 1,814 on a
    ''' comma-decimal system give "NPT1/2 x 1.814". A stored callout with no "x" is reset to the
    ''' prefix, code and " x " only while Initialize has found a drawing environment.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_Callout() As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Dim stringaPre As String = "NPT"
            If m_strCallout = "" Then
                m_strCallout = stringaPre & m_strCodice & " x " & m_dblP.ToString.Replace(",", ".")
            Else
                If Not (m_strCallout.Contains("x")) Then
                    If m_bPlacingOnICD = True Then
                        m_strCallout = stringaPre & m_strCodice & " x "
                    End If
                End If
            End If
            Return m_strCallout
        End Get
    End Property

    ''' <summary>
    ''' Inner and outer diameters are the nominal diameter minus and plus one pitch. For example, D
    ''' = 20 and P = 1.5 give 18.5 and 21.5 millimeters before conversion to system units.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        InnerDiameter = ConvertUserToSystem(m_dblD - m_dblP, m_bIsImperial)
        OuterDiameter = ConvertUserToSystem(m_dblD + m_dblP, m_bIsImperial)
        Return True
    End Function

    ''' <summary>
    ''' Reports the depth as not finite and converts it by m_iUnitLenght rather than m_bIsImperial.
    ''' Counterbore, countersink and bottom-angle values are all reported as zero.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        bHoleDepthIsFinite = False
        If m_iUnitLenght = 0 Then
            dHoleDepth = ConvertUserToSystem(Me.m_dblL, False)
        Else
            dHoleDepth = ConvertUserToSystem(Me.m_dblL, True)
        End If

        dCounterboreDepth = 0.0
        dCounterboreDiameter = 0.0
        dCountersinkDiameter = 0.0
        dCountersinkAngle = 0.0
        dBottomAngle = 0.0
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        IsHole = True
        Return True
    End Function

    ''' <summary>
    ''' Reports the thread depth as Length. OffsetDistance is never assigned, so the caller's value
    ''' passes through unchanged.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        If m_iUnitLenght = 0 Then
            Length = ConvertUserToSystem(m_dblLF, False)
        Else
            Length = ConvertUserToSystem(m_dblLF, True)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Chains the queries in a fixed order, with Initialize first, so that the fields are loaded
    ''' from the shape before any of them is read. The first False stops the chain and leaves the
    ''' later ByRef outputs untouched.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation
        Dim bSuccess As Boolean = True
        If bSuccess Then bSuccess = IC2DProjectedThreads_Initialize(Shape)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetIsHole(IsHole)
        If bSuccess Then bSuccess = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        Return bSuccess
    End Function

    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        Angle = m_dblTaperAngle
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        TaperProjection = True
        Return True
    End Function

    ''' <summary>
    ''' The thread runs along negative Z. This matches setProfileDimensions, which places every
    ''' depth at a negative axial coordinate.
    ''' </summary>
    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        VecX = 0.0
        VecY = 0.0
        VecZ = -1.0
        Return True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            Dim Flags As Integer = 1
            Return Flags
        End Get
    End Property

    Private m_bPlacingOnICD As Boolean
    ''' <summary>
    ''' Loads the stored hole data before doing anything else; a shape without the data table fails
    ''' here, and the drawing flag stays as it was. Any failure while resolving the host application
    ''' or its environment is swallowed, leaving m_bPlacingOnICD False, which affects how the
    ''' Callout getter treats an existing text.
    ''' </summary>
    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        If GetHoleData(Shape) Then
            m_bPlacingOnICD = False
            Dim oApp = Shape.application
            Dim app As interop.ICApiIronCAD.IZBaseApp = Nothing
            Try
                app = oApp.ZIronCADApp
                Try
                    If app.EnvironmentMgr.ActiveEnvironment.EnvType = interop.ICApiIronCAD.eZEnvType.Z_ENV_DRAWING Then
                        m_bPlacingOnICD = True
                    End If
                Catch ex9 As Exception
                End Try
            Catch ex As Exception

            End Try
            m_objIShapeHole = Shape

            Return True
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Bit 2 of the stored flags pulls in bit 4, and a nonzero taper adds bit 8. For example, a
    ''' stored 3 (callout on) gives 3 Or 4 = 7, or 15 with a taper. A stored 1 gives 1, or 9 with a
    ''' taper.
    ''' </summary>
    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags() As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            Dim Flags As Integer
            If (m_lDwgTransferFlags And 2) <> 0 Then
                Flags = m_lDwgTransferFlags Or 4
            Else
                Flags = m_lDwgTransferFlags
            End If
            If m_dblTaperAngle <> 0 Then
                Flags = Flags Or 8
            End If
            Return Flags
        End Get
    End Property

    ''' <summary>
    ''' Passes Nothing for the page, so the result does not depend on any page scale, unlike the
    ''' page-unit conversions in PostUpdate and setProfileDimensions.
    ''' </summary>
    Private Function ConvertUserToSystem(ByVal Value As Double, ByVal bIsImperial As Boolean) As Double
        ' Converte dal sistema di misura impostato nelle preferenze di IRONCAD a Meters, ovvero l'unit di misura accettata internamente da IRONCAD. 
        Dim DC As New ICAOCommon.UnitUtils

        If bIsImperial = False Then
            ConvertUserToSystem = DC.ConvertUnits(Nothing, Value, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Else
            ConvertUserToSystem = DC.ConvertUnits(Nothing, Value, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        End If

        DC = Nothing
    End Function


    ''' <summary>
    ''' Runs when a hole is dropped. It resolves the host through ZIronCADApp and falls back to
    ''' ZInovateApp, then checks the license. On failure it deletes the dropped shape; otherwise it
    ''' opens the dialog in create mode, owned by the host window.
    ''' </summary>
    Public Sub DropHook(ByVal objHole As Object, ByVal pDragDropHook As Object)
        Dim Lic As New IPROMain.IPROLic
        Dim app As interop.ICApiIronCAD.IZBaseApp
        Dim lSerial As Long = 0
        Dim lReturnCode As Long = 0
        Dim bSuccess As Boolean = False
        Dim oApp = pDragDropHook.application
        app = Nothing
        Try
            app = oApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If app Is Nothing Then
                app = oApp.ZInovateApp
            End If
        Catch ex As Exception


        End Try

        If Lic.IsIronCADAddinVersion Then
            Lic.SilentMode = False
            ' Only the Trial and Full results grant use. Any other result leaves bSuccess False.
            Select Case Lic.VerifyIronCADAddInLicense(app)
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bSuccess = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bSuccess = True
            End Select
        Else
            Lic.SilentMode = False
            ' Reads a license file in the application folder. It succeeds only when the return
            ' code minus the returned serial equals the fixed constant below.
            lReturnCode = Lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lSerial)
            If lReturnCode - lSerial <> 15061985 Then
                bSuccess = False
            Else
                bSuccess = True
            End If
        End If
        ' Removes the just-dropped hole so that an unlicensed drop leaves no geometry behind.
        If bSuccess = False Then
            Dim scn As New ICAOCommon.SceneUtils
            scn.DeleteShape(objHole)
            Exit Sub
        End If


        Dim holes As New dlgHolesNPT
        holes.IZBaseApp = app
        holes.ShapeHole = objHole
        holes.OnEdit = False
        oApp = pDragDropHook.application
        Dim lHWND As Integer = oApp.hwnd
        ' Wraps the host window handle so that the dialog opens as its child.
        Dim iWind As New Win32HWNDWrapper(CType(lHWND, IntPtr))
        holes.Show(iWind)
    End Sub
    ''' <summary>
    ''' Runs when an existing hole is double-clicked. Unlike DropHook, it first exits if any dialog
    ''' of this host process is still open. The file check runs silently, and a license failure only
    ''' returns, without deleting anything. The dialog opens in edit mode.
    ''' </summary>
    Public Sub DblClick(ByVal objShapeHole As Object, ByVal x As Long, ByVal Y As Long)

        Dim Lic As New IPROMain.IPROLic
        Dim app As interop.ICApiIronCAD.IZBaseApp
        Dim lSerial As Long = 0
        Dim lReturnCode As Long = 0
        Dim bSuccess As Boolean = False
        Dim oApp = objShapeHole.application
        app = Nothing
        Try
            app = oApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If app Is Nothing Then
                app = oApp.ZInovateApp
            End If
        Catch ex As Exception


        End Try

        Dim lCurrentIronCADProcessID As Integer = app.GetProcessID()
        Dim GetICOpenWindowClass As New IPROGetICOpenDialogs.GetICOpenWindows
        If Not GetICOpenWindowClass.AreAllDialogsClosed(lCurrentIronCADProcessID) Then
            Exit Sub
        End If


        If Lic.IsIronCADAddinVersion Then
            Lic.SilentMode = False
            Select Case Lic.VerifyIronCADAddInLicense(app)
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bSuccess = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bSuccess = True
            End Select
        Else
            Lic.SilentMode = True
            lReturnCode = Lic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lSerial)
            If lReturnCode - lSerial <> 15061985 Then
                bSuccess = False
            Else
                bSuccess = True
            End If
        End If
        If bSuccess = False Then
            Exit Sub
        End If
        Dim holes As New dlgHolesNPT

        holes.IZBaseApp = app
        holes.ShapeHole = objShapeHole
        holes.OnEdit = True
        oApp = objShapeHole.application
        Dim lHWND As Integer = oApp.hwnd
        Dim iWind As New Win32HWNDWrapper(CType(lHWND, IntPtr))
        holes.Show(iWind)

    End Sub

    ''' <summary>
    ''' Refreshes the thread image after the host regenerates the shape. It skips when the shape is
    ''' Nothing or Utils.CanUpdate refuses. Every exception is swallowed, and the Finally block
    ''' releases the update lock only when this call took it, so that the lock count stays balanced.
    ''' </summary>
    Public Sub PostUpdate(ByVal shape As Object)
        Dim bLocked As Boolean = False
        Try


            Dim dblHypotenuce As Double
            Dim bHasDimensionChange As Boolean
            Dim dbH As Double
            Dim dbF As Double
            Dim dbD As Double
            Dim dbP As Double
            If shape Is Nothing Then Exit Sub
            If Utils.CanUpdate(shape) = False Then Exit Sub

            Utils.IncrementUpdateLocks()
            bLocked = True
            bHasDimensionChange = False


            ' Continues only for shapes carrying this hole's data table. Profile Radius and Length
            ' then override the stored diameter and depth.
            If (GetHoleData(shape)) Then ' Updates the Shape Symbol with the new defined geometry

                Dim dblRadius As Double = 0.0
                Dim profC As Object

                Dim objComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
                profC = objComponent.Profile


                ' GetHoleData has already applied the same Radius, so here the flag simply records
                ' whether the profile has a Radius parameter. When it does, the image uses the
                ' full radius D / 2.
                If (Utils.GetParamInShape(profC, "Radius", dblRadius, "") > 0) Then
                    m_dblD = dblRadius * 2
                    bHasDimensionChange = True
                End If

                Dim dblLength As Double = 0.0
                If (Utils.GetParamInShape(profC, "Length", dblLength, "") > 0) Then
                    m_dblL = dblLength
                End If

                If m_dblL > 0 Then
                    Dim DC As New ICAOCommon.UnitUtils

                    If m_bIsImperial Then
                        dbD = DC.ConvertUnits(shape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                        dbP = DC.ConvertUnits(shape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    Else
                        dbD = DC.ConvertUnits(shape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                        dbP = DC.ConvertUnits(shape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    End If
                    If m_iUnitLenght = 1 Then
                        dbH = DC.ConvertUnits(shape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                        dbF = DC.ConvertUnits(shape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    Else
                        dbH = DC.ConvertUnits(shape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                        dbF = DC.ConvertUnits(shape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
                    End If

                    ' Chooses the image radius. Example in millimeters at a 1:1 page: D = 20, P =
                    ' 1.5, L = 10 and a 2 degree taper give 9.25 + 10 * tan(2°) ≈ 9.599 with a
                    ' fixed 0.01 second argument. With no taper, the radius is 9.25 and the second
                    ' argument is 10 * 0.05 = 0.5.
                    If Not bHasDimensionChange Then
                        If m_dblTaperAngle <> 0.0 Then

                            dblHypotenuce = dbH * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
                            Utils.SetThreadImage(shape, (dbD - dbP) / 2 + dblHypotenuce, 0.01, dbP)
                        Else
                            Utils.SetThreadImage(shape, (dbD - dbP) / 2, dbH * 0.05, dbP)
                        End If
                    Else
                        Utils.SetThreadImage(shape, dbD / 2, dbH * 0.05, dbP)
                    End If
                End If

            End If
        Catch ex As Exception
        Finally
            If bLocked Then Utils.DecrementUpdateLocks()
        End Try
    End Sub

    ''' <summary>
    ''' Intentionally empty; PostUpdate and UpdateShape do the geometry work.
    ''' </summary>
    Public Sub Update(ByVal shape As Object)


    End Sub

    ''' <summary>
    ''' Adds a turn shape to the part's history component and sets its sweep to subtract, so that
    ''' the revolved profile cuts the hole. Returns Nothing when objPart is Nothing.
    ''' </summary>
    Public Function CreateInPart(ByVal objPart As Object) As Object
        Dim objIShape As Object = Nothing
        Dim objComp
        Dim objIShapeTmp
        Dim objVarComp

        If Not objPart Is Nothing Then
            objComp = objPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1)
            objIShapeTmp = objComp.Shapes(DordaTra.EyeShapeTypes.triTurnShape).Add
            objVarComp = objIShapeTmp.Components(DordaTra.EyeShapeComponentTypes.triSweep).Item(1)
            objVarComp.Variable(DordaTra.EyeSolidComponentVariables.triOperationType).Value = DordaTra.EyeShapeOperationTypes.triSubtract
            ' Crea l'elemento Hole scrivendo le variabili standard e i valori di proprieta utente
            UpdateShape(objIShapeTmp)
            objIShape = objIShapeTmp

        End If
        Return objIShape

    End Function

    ''' <summary>
    ''' Takes one of two paths. When the profile lacks a Radius parameter, the shape is new: an
    ''' older hole version (below 6) is rebuilt first, then the shape and its links are named and
    ''' their profile points written. Otherwise only Radius and Length are reset, keeping the 3D
    ''' position and leader points. Both paths then write the data table and behavior to the shape
    ''' and every link before updating the shape and its page.
    ''' </summary>
    Public Sub UpdateShape(ByVal objIShape As Object)
        Dim dblR As Double = 0.0
        Dim pProfileCyl As Object
        Dim bFounded As Boolean
        Dim lnks As Object

        pProfileCyl = objIShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1).Profile
        If Not pProfileCyl Is Nothing Then
            If (Utils.GetParamInShape(pProfileCyl, "Radius", dblR, "") > 0) Then

                bFounded = True
            End If
        End If
        Dim iType As Long
        If bFounded = False Then
            Dim bIsOldVersion As Boolean
            bIsOldVersion = False
            If Utils.getHoleVersion(objIShape) < 6 Then
                bIsOldVersion = True
            End If
            If bIsOldVersion Then
                Utils.CreateHoleNewVersion(objIShape, m_dblD, m_dblL)
            End If
            ' The code is trimmed and appended with no space, for example " 1/2 " gives "Hole
            ' NPT1/2".
            Dim strName As String = "Hole NPT" & m_strCodice.Trim
            Utils.SetShapeAndLinkNames(objIShape, strName)
            setProfileDimensions(objIShape)

            lnks = objIShape.Links

            For iType = 1 To lnks.Count Step 1
                setProfileDimensions(lnks.Item(iType))
            Next iType
        Else
            ' se esiste allora modifica il raggio dell'HOLE e lascia 
            ' immutata la posizione nel 3D e  gli leaderpoint
            If Not pProfileCyl Is Nothing Then

                If Utils.SetLengthParamInShape(pProfileCyl, "Radius", m_dblD / 2, "") > 0 Then

                End If
                ' modifia anche lo sviluppo in Z della Tacca Hole
                If Utils.SetLengthParamInShape(pProfileCyl, "Length", m_dblL, "") > 0 Then

                End If
            End If
        End If
        SetHoleData(objIShape)
        lnks = objIShape.Links

        ' Each link gets the same data table, so any linked copy reloads identical parameters
        ' through GetHoleData.
        For iType = 1 To lnks.Count Step 1

            SetHoleData(lnks.Item(iType))
        Next iType

        Utils.SetShapeBehavior(objIShape, CLASS_ID)
        Dim lnks2 As Object = objIShape.Links

        For iType = 1 To lnks2.Count Step 1
            Utils.SetShapeBehavior(lnks2.Item(iType), CLASS_ID)
        Next iType
        objIShape.Update()
        objIShape.Page.Update()
    End Sub

    Public Function GetHoleInformationsByShape(ByVal objShape As Object) As Boolean

        If Not GetHoleData(objShape) Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Writes the seven points of the hole's half-profile, with the first coordinate radial and the
    ''' second axial, going negative into the part. The first path is picked by the loop below, and
    ''' if none matches, var is left at the last path examined. The names are odd here: dbH holds
    ''' the converted diameter, dbDx the hole depth and dbDr the thread depth.
    ''' </summary>
    Private Sub setProfileDimensions(ByVal objShape As Object)
        Dim dbModuloB As Double
        Dim DC As ICAOCommon.UnitUtils

        Dim var As Object
        var = Nothing


        Dim compPre As Object
        Dim compHoleTmp As Object
        compHoleTmp = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)


        compPre = compHoleTmp.Profile

        For iType As Integer = 1 To compPre.Components(DordaTra.EyeShapeComponentTypes.triPath).Count

            var = compPre.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(iType)
            ' And binds tighter than Or. A path is taken when it is not construction,
            ' infinite-construction or reference geometry, or when it has more than 6 curves.
            If var.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And var.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And _
                var.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Or var.NumberOfCurves > 6 Then


                Exit For
            End If
        Next
        Dim dbH As Double
        Dim dbDx As Double
        Dim dbDr As Double
        Dim dbP As Double
        Dim dbF As Double


        DC = New ICAOCommon.UnitUtils
        If m_bIsImperial Then
            dbH = DC.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbP = DC.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Else
            dbH = DC.ConvertUnits(objShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbP = DC.ConvertUnits(objShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If

        If m_iUnitLenght = 1 Then
            dbDx = DC.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbDr = DC.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Else
            dbDx = DC.ConvertUnits(objShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
            dbDr = DC.ConvertUnits(objShape.page, m_dblLF, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        End If

        ' Base radius is (D - P) / 2. With a taper, dbF widens the top by the depth times the
        ' tangent of the angle.
        dbModuloB = (dbH - dbP) / 2
        If m_dblTaperAngle <> 0.0 Then

            dbF = dbDx * Math.Tan(Math.PI / 180 * m_dblTaperAngle)
        End If

        ' Point 0 sits on the axis at the top face. Points 1 to 3 all sit at the top radius, on
        ' the face.
        var.Variable(1, 0).Value = 0
        var.Variable(2, 0).Value = 0
        var.Variable(1, 1).Value = dbModuloB + dbF
        var.Variable(2, 1).Value = 0

        var.Variable(1, 2).Value = var.Variable(1, 1).Value
        var.Variable(2, 2).Value = var.Variable(2, 1).Value


        var.Variable(1, 3).Value = var.Variable(1, 1).Value
        var.Variable(2, 3).Value = var.Variable(2, 1).Value
        ' Example with D = 20, P = 1.5, L = 10, LF = 6 and a 2 degree taper: the top radius is
        ' 9.25 + 0.349 = 9.599. Point 4 is (9.25 + 4 * 0.0349) * 0.9995 ≈ 9.385 at -6, and point 5
        ' is (9.25, -10). With L = LF, points 4 and 5 coincide at the base radius and full depth.
        If dbDx <> dbDr Then
            If m_dblTaperAngle <> 0.0 Then

                dbF = (dbDx - dbDr) * Math.Tan(Math.PI / 180 * m_dblTaperAngle)

                var.Variable(1, 4).Value = (dbModuloB + dbF) * 0.9995
                var.Variable(2, 4).Value = -dbDr
            Else
                var.Variable(1, 4).Value = dbModuloB * 0.9995
                var.Variable(2, 4).Value = -dbDr

            End If
            var.Variable(1, 5).Value = dbModuloB
            var.Variable(2, 5).Value = -dbDx
        Else
            var.Variable(1, 4).Value = dbModuloB
            var.Variable(2, 4).Value = -dbDr

            var.Variable(1, 5).Value = dbModuloB
            var.Variable(2, 5).Value = -dbDr
        End If


        ' Point 6 closes the profile back onto the axis at the full hole depth.
        dbF = 0.0
        var.Variable(1, 6).Value = 0
        var.Variable(2, 6).Value = -(dbDx + dbF)

    End Sub

    ''' <summary>
    ''' Reuses the shape's first variable component, adding one when none exists, then writes every
    ''' field into fixed slots that GetHoleData reads back. Number slot 1 is set to 1, which
    ''' GetHoleData requires before loading anything.
    ''' </summary>
    Private Sub SetHoleData(ByVal objShape As Object)
        Dim btf As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0 Then
            btf = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
        Else
            btf = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
        End If
        ' Keeps an existing ID. Otherwise it takes the one already stored in slot 2, and generates
        ' a fresh ID only when both are zero.
        If m_lngCompID = 0 Then
            m_lngCompID = btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
            If m_lngCompID = 0 Then
                m_lngCompID = Utils.GenerateUniqueID()
            End If
        End If
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009

        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HoleNPT"
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = ""
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = 2009


        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).Value = 1
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value = CDbl(m_lngCompID)

        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value = m_dblTaperAngle

        ' Flusso dati
        If m_bCallout Then
            btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3
        Else
            btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 1
        End If
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value = m_strCallout
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value = m_dblLF ' Profondit filettatura
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value = m_dblP ' Passo filettatura

        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value = m_dblL ' Profondit foro
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 7).Value = 0
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 7).Value = ""
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 8).Value = 0
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value = m_dblD ' Torna il diametro senza dover fare la somma
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value = m_strNorma  ' Normativa
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value = m_strCodice ' sigla della sezione
        btf.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value = m_strDataFile

        ' CInt(True) is -1 in Visual Basic, so an imperial hole stores -1. GetHoleData turns any
        ' nonzero value back into True.
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value = CInt(m_bIsImperial)
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).Value = m_iUnitLenght
        btf.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).Value = m_iThreadType
    End Sub

    ''' <summary>
    ''' Returns False, leaving every field untouched, when the shape has no variable component or
    ''' number slot 1 is not 1. Otherwise it loads all stored values and returns True even when the
    ''' profile has no Radius or Length parameter.
    ''' </summary>
    Private Function GetHoleData(ByVal objShape As Object) As Boolean

        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim compTablevar As Object
            compTablevar = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 1).value = 1 Then
                m_lngCompID = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).Value
                m_dblTaperAngle = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 19).Value
                ' A zero or negative slot 6 leaves the previous transfer flags and callout flag in
                ' place.
                If compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value > 0 Then
                    m_lDwgTransferFlags = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value
                    If compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 6).Value = 3 Then
                        m_bCallout = True
                    Else
                        m_bCallout = False
                    End If
                End If
                m_strCallout = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triName, 6).Value
                m_dblLF = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 11).Value ' Profondit filettatura
                m_dblP = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 12).Value ' Passo filettatura
                m_dblL = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 9).Value ' Profondit foro
                m_dblD = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 10).Value ' Torna il diametro senza dover fare la somma
                m_strNorma = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triName, 13).Value ' Normativa
                m_strCodice = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triName, 14).Value ' sigla della sezione
                m_strDataFile = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triName, 15).Value
                m_bIsImperial = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 20).Value
                m_iUnitLenght = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 21).Value
                m_iThreadType = compTablevar.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 22).Value

                Dim dblR As Double = 0.0
                Dim objProfileCyl
                Dim shapeComponent As Object
                shapeComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(1)
                objProfileCyl = shapeComponent.Profile

                ' Live profile parameters take precedence over the stored diameter and depth, so
                ' edits made directly to the shape in the host are picked up.
                If (Utils.GetParamInShape(objProfileCyl, "Radius", dblR, "") > 0) Then

                    m_dblD = dblR * 2

                End If
                Dim iLength As Double = 0.0
                ' A Length parameter also sets the thread depth equal to the hole depth, so the
                ' thread then runs the full depth.
                If Utils.GetParamInShape(objProfileCyl, "Length", iLength, "") > 0 Then
                    m_dblL = iLength
                    m_dblLF = m_dblL
                End If
                Return True
            End If
        End If


        Return False
    End Function

End Class
