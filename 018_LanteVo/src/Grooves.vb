' When GenerateICOPENDIALOG is not defined, this compiles a COM-visible groove feature for the CAD
' host. It has two entry points that open dlgGroove with this instance. OnDragDropCreateGroove
' handles a new groove dropped on a cylindrical face, and DblClick edits an existing groove shape.
' Both first resolve the host application object and stop if any of its dialogs are open. The
' class also implements IC2DProjectedThreads so drawing projection can query it. Initialize loads
' the groove data from the shape, and the other queries return fixed values or values from
' GetValueInSystemUnits.
#If Not GenerateICOPENDIALOG Then
Imports System.Runtime.InteropServices
Imports IPROMain
Imports IPROGetICOpenDialogs
Imports LanteVo.Utils
Imports DordaTra
Imports ICAOCommon

<Guid("3AB9A016-0B16-43c2-863C-B45E756743D7")>
<ProgId("LanteVo.Grooves")>
<ClassInterface(ClassInterfaceType.None)>
Partial Public Class Grooves
    Implements IC2DProjectedThreads
#Region "Class Private Variables"
    ''' <summary>
    ''' The part that receives the groove. On drag-drop it is the hit element's part; on edit it is
    ''' the parent of the tree shape that matches the groove.
    ''' </summary>
    Private m_objTShapeToDrill As Object
    Private m_objPage As Object
    ''' <summary>
    ''' Holds the cylindrical face that was hit on drag-drop. Its MajorRadius, point and direction
    ''' set the diameter and the orientation.
    ''' </summary>
    Private m_cSelEdge As Object
    Private m_lStandardID As Integer
    Private m_iDirection As Integer
    Private m_iGrooveType As Integer
    Private m_strGrooveLabel As String
    Private m_strCallout As String
    Private m_strStandard As String
    ''' <summary>
    ''' Diameter of the selected cylinder, exposed read-only through d. For example, a face with
    ''' MajorRadius 5 gives m_D = 10.
    ''' </summary>
    Private m_D As Double
    Private m_r As Double
    Private m_t As Double
    Private m_b As Double
    Private m_c As Double
    Private m_t1 As Double
    Private m_a As Double
    ''' <summary>
    ''' Set True by DblClick, so later code can tell editing an existing groove apart from creating
    ''' a new one.
    ''' </summary>
    Private m_bOnEdit As Boolean
    Private m_bInner As Boolean
    Private m_bOnCounterPart As Boolean
    ''' <summary>
    ''' The existing groove shape being edited. DblClick sets it.
    ''' </summary>
    Private m_objGrooveShape As Object
    Private m_objSMShape As Object
    Private m_lIDAssCylinder As Object
    ''' <summary>
    ''' m_drX, m_drY, m_drZ and m_drAngle hold the axis and angle of the rotation that turns +Z onto
    ''' the selected cylinder's direction.
    ''' </summary>
    Private m_drX As Double
    Private m_drY As Double
    Private m_drZ As Double
    Private m_drAngle As Double
    ''' <summary>
    ''' Resolved on each entry point from ZIronCADApp, falling back to ZInovateApp, before any
    ''' process-ID or license call uses it.
    ''' </summary>
    Private m_cIZApp As interop.ICApiIronCAD.IZBaseApp    ' The IronCAD Application
    ''' <summary>
    ''' Same GUID as the class's Guid attribute, in braced form.
    ''' </summary>
    Private Const CLASS_ID As String = "{3AB9A016-0B16-43c2-863C-B45E756743D7}"
#End Region

#Region "Public Properties"
    Public ReadOnly Property IZBaseApp As Object
        Get
            Return m_cIZApp
        End Get
    End Property
    Public ReadOnly Property Precision As Integer
        Get
            ' Read live from the page's application each time, so it needs m_objPage to be set by
            ' one of the entry points first.
            Return m_objPage.application.dialogprecision
        End Get
    End Property

    Public ReadOnly Property Page As Object
        Get
            Return m_objPage
        End Get
    End Property

    Public Property GrooveLabel As String
        Get
            Return m_strGrooveLabel
        End Get
        Set(ByVal value As String)
            m_strGrooveLabel = value
        End Set
    End Property

    Public Property StandardName As String
        Get
            Return m_strStandard
        End Get
        Set(ByVal value As String)
            m_strStandard = value
        End Set
    End Property

    Public Property StandardID As Integer
        Get
            Return m_lStandardID
        End Get
        Set(ByVal value As Integer)
            m_lStandardID = value
        End Set
    End Property

    Public Property GrooveType As Short
        Get
            Return m_iGrooveType
        End Get
        Set(ByVal value As Short)
            m_iGrooveType = value
        End Set
    End Property

    Public Property OnEdit As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public ReadOnly Property OnCounterPart As Boolean
        Get
            Return m_bOnCounterPart
        End Get
    End Property

    Public ReadOnly Property InnerGroove As Boolean
        Get
            Return m_bInner
        End Get
    End Property

    ''' <summary>
    ''' Read-only here; only OnDragDropCreateGroove sets it, from the cylinder radius.
    ''' </summary>
    Public ReadOnly Property d As Double
        Get
            Return m_D
        End Get
    End Property

    Public Property r As Double
        Get
            Return m_r
        End Get
        Set(ByVal value As Double)
            m_r = value
        End Set
    End Property

    Public Property t As Double
        Get
            Return m_t
        End Get
        Set(ByVal value As Double)
            m_t = value
        End Set
    End Property

    Public Property t1 As Double
        Get
            Return m_t1
        End Get
        Set(ByVal value As Double)
            m_t1 = value
        End Set
    End Property

    Public Property b As Double
        Get
            Return m_b
        End Get
        Set(ByVal value As Double)
            m_b = value
        End Set
    End Property

    Public Property c As Double
        Get
            Return m_c
        End Get
        Set(ByVal value As Double)
            m_c = value
        End Set
    End Property

    Public Property a As Double
        Get
            Return m_a
        End Get
        Set(ByVal value As Double)
            m_a = value
        End Set
    End Property
#End Region

#Region "Class Subroutines and Methods"

#Region "IC2DProjectedThreads Methods"
    Public ReadOnly Property IC2DProjectedThreads_Callout As String Implements ICAOCommon.IC2DProjectedThreads.Callout
        Get
            Return m_strCallout
        End Get
    End Property

    Public Function IC2DProjectedThreads_GetDiameters(ByRef InnerDiameter As Double, ByRef OuterDiameter As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetDiameters
        ' The outer and inner diameters come from GetValueInSystemUnits indices 40 and 38. Nothing
        ' is computed here, so Initialize must have loaded the groove data first.
        OuterDiameter = GetValueInSystemUnits(40)
        InnerDiameter = GetValueInSystemUnits(38)
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetHoleInformation(ByVal bWantAnglesInDegrees As Boolean, ByRef bHoleDepthIsFinite As Boolean, ByRef dHoleDepth As Double, ByRef dCounterboreDepth As Double, ByRef dCounterboreDiameter As Double, ByRef dCountersinkDiameter As Double, ByRef dCountersinkAngle As Double, ByRef dBottomAngle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetHoleInformation
        ' Reports no hole information and leaves every ByRef output untouched, so callers must not
        ' read them.
        Return False
    End Function

    Public Function IC2DProjectedThreads_GetIsHole(ByRef IsHole As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetIsHole
        ' A groove is always reported as not a hole.
        IsHole = False
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetPositionInformation(ByRef Length As Double, ByRef OffsetDistance As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetPositionInformation
        ' Length comes from GetValueInSystemUnits index 0, and the offset is always zero.
        Length = GetValueInSystemUnits(0)
        OffsetDistance = 0.0
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetProjectedThreadInformation(ByRef Shape As Object, ByRef InnerDiameter As Double, ByRef OuterDiameter As Double, ByRef TaperAngle As Double, ByRef ThreadLength As Double, _
                     ByRef OffsetDistance As Double, ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double, ByRef IsHole As Boolean, ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetProjectedThreadInformation

        ' Each step runs only while the previous one returned True, so the first False stops the
        ' chain and is returned. Outputs from later steps are then left unchanged.
        Dim bVal As Boolean = True

        ' Initialize must run first because it passes Shape to GetGrooveData before any value is
        ' read.
        If bVal Then : bVal = IC2DProjectedThreads_Initialize(Shape)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetDiameters(InnerDiameter, OuterDiameter)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetTaperFromMajorDiameter(TaperAngle)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetPositionInformation(ThreadLength, OffsetDistance)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetThreadDirection(VecX, VecY, VecZ)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetIsHole(IsHole)
        End If
        If bVal Then : bVal = IC2DProjectedThreads_GetTaperProjection(TaperProjection)
        End If
        Return bVal
    End Function

    Public Function IC2DProjectedThreads_GetTaperFromMajorDiameter(ByRef Angle As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperFromMajorDiameter
        ' No taper: the angle is always 0, and TaperProjection is likewise always False.
        Angle = 0.0
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetTaperProjection(ByRef TaperProjection As Boolean) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetTaperProjection
        TaperProjection = False
        Return True
    End Function

    Public Function IC2DProjectedThreads_GetThreadDirection(ByRef VecX As Double, ByRef VecY As Double, ByRef VecZ As Double) As Boolean Implements ICAOCommon.IC2DProjectedThreads.GetThreadDirection
        ' The direction is the fixed unit vector (0, 0, 1) in every case; it does not depend on
        ' the stored axis or angle.
        VecX = 0.0
        VecY = 0.0
        VecZ = 1.0
        Return True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_HoleInformationFlags As Integer Implements ICAOCommon.IC2DProjectedThreads.HoleInformationFlags
        Get
            ' No hole-information flags are set, which matches GetHoleInformation returning False.
            Return 0

        End Get
    End Property

    Public Function IC2DProjectedThreads_Initialize(ByRef Shape As Object) As Boolean Implements ICAOCommon.IC2DProjectedThreads.Initialize
        ' Always reports success; the result does not depend on what GetGrooveData finds.
        GetGrooveData(Shape)
        Return True
    End Function

    Public ReadOnly Property IC2DProjectedThreads_ProjectionFlags As Integer Implements ICAOCommon.IC2DProjectedThreads.ProjectionFlags
        Get
            ' Returns 2 only when a callout string is present. Otherwise the Get ends without a
            ' Return, so the property yields the Integer default, 0.
            If Not m_strCallout = "" Then
                Return 2
            End If
        End Get

    End Property
#End Region

    ''' <summary>
    ''' Creation path. It checks the host state and the license, then accepts only a face hit on a
    ''' cylindrical surface. It records the diameter and orientation and opens dlgGroove; any other
    ''' selection shows dlgBadSelection.
    ''' </summary>
    Public Sub OnDragDropCreateGroove(ByVal pDragDropHook As Object)
        Dim bCreate As Boolean
        Dim iProcessID As Integer
        Dim OpenWins As GetICOpenWindows
        Dim Lic As New IPROMain.IPROLic
        Dim licType As IPROMain.IPROLic.LicenseAddinType
        Dim BadSelectionDlg As dlgBadSelection
        Dim bPassed As Boolean = False
        Dim Key As Long = 0
        Dim ResultCode As Long = 0

        'Check license first'
        Dim objApp As Object
        objApp = pDragDropHook.application
        m_cIZApp = Nothing
        ' The exceptions are swallowed so that a host without ZIronCADApp can still be tried
        ' through ZInovateApp.
        Try
            m_cIZApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If (m_cIZApp Is Nothing) Then
                m_cIZApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' Both lookups above must have produced an object by this point, because the process ID is
        ' read from it directly.
        iProcessID = m_cIZApp.GetProcessID

        OpenWins = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Stops silently, with no bad-selection message, if the host process still has dialogs
        ' open.
        If Not (OpenWins.AreAllDialogsClosed(iProcessID) = True) Then
            Exit Sub
        End If


        ' Add-in builds pass only when VerifyIronCADAddInLicense returns Full. Other builds check
        ' a license file in the application folder.
        If Lic.IsIronCADAddinVersion = True Then
            Lic.SilentMode = False
            licType = Lic.VerifyIronCADAddInLicense(m_cIZApp)
            Select Case licType
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bPassed = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bPassed = True
            End Select
        Else
            Lic.SilentMode = False
            Key = Lic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", ResultCode)
            ' Passes only when Key minus ResultCode equals a fixed constant; any other result
            ' exits silently.
            If Not (Key - ResultCode) = 15061985 Then
                Exit Sub
            Else
                bPassed = True
            End If
        End If
        Lic = Nothing
        ' After a failed license check, the page and part state stay unset.
        If bPassed = False Then
            Exit Sub
        End If

        m_objPage = pDragDropHook.Page

        bCreate = False

        ' With an empty shape path there is no hit to use, so bCreate stays False and the
        ' bad-selection dialog appears.
        If (pDragDropHook.ShapePath.Count > 0) Then
            ' The part is recorded before the face checks, so it is set even when the selection is
            ' then rejected.
            m_objTShapeToDrill = pDragDropHook.HitElement.part(True)

            ' Both conditions must hold: the hit must be a face, and that face must be
            ' cylindrical. Edges and other surface types fall through to dlgBadSelection.
            If pDragDropHook.HitElementType = DordaTra.EyeHitElementTypes.triElementHitTypeFace Then
                If pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder Then
                    m_cSelEdge = pDragDropHook.HitElement
                    m_D = m_cSelEdge.MajorRadius * 2
                    bCreate = True
                    Dim vecSelEDGE As New ICVector4d
                    Dim vecBase As New ICVector4d
                    Dim objMat As New ICVector4d
                    Dim vecTarget As New ICVector4d
                    Dim mEdge As New ICMatrix4d
                    ' Builds a rotation that maps the origin with direction +Z onto the cylinder's
                    ' point and axis direction.
                    vecSelEDGE.SetPosition(0, 0, 1)
                    vecBase.SetPosition(0, 0, 0)
                    objMat.SetPosition(m_cSelEdge.Pointx, m_cSelEdge.PointY, m_cSelEdge.Pointz)
                    vecTarget.SetPosition(m_cSelEdge.DirectionX, m_cSelEdge.DirectionY, m_cSelEdge.DirectionZ)
                    mEdge.SetRotationFromPtAndVecToPtAndVec(vecBase, vecSelEDGE, objMat, vecTarget)
                    ' Converts that rotation into an axis and an angle, stored in m_drX, m_drY,
                    ' m_drZ and m_drAngle for later placement.
                    mEdge.GetAxisAndAngle(m_drX, m_drY, m_drZ, m_drAngle)
                    ' Runs after the diameter and orientation are stored, so both calls can use
                    ' them.
                    verifyIntersectEdge()
                    getDirection()
                    Dim GrooveDlg As New dlgGroove
                    objApp = pDragDropHook.application
                    Dim nHwnd As Integer = objApp.hwnd
                    Dim ihWindow As New Win32HWNDWrapper(nHwnd)

                    ' The dialog gets this instance, reading and writing the groove state through
                    ' its properties. The host's window handle is wrapped so it can serve as the
                    ' dialog's owner.
                    GrooveDlg.Groove = Me
                    GrooveDlg.Show(ihWindow)

                End If

            End If

        End If

        ' Shown only when the face checks did not pass. License failures and open dialogs have
        ' already exited without showing it.
        If bCreate = False Then
            BadSelectionDlg = New dlgBadSelection
            BadSelectionDlg.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Edit path, entered on a double-click on an existing groove shape. It resolves the host the
    ''' same way as the creation path but performs no license check. It then loads the shape's
    ''' groove data and opens dlgGroove.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)
        Dim iProcessID As Integer
        Dim OpenWins As GetICOpenWindows
        Dim objApp As Object
        objApp = objShape.application
        m_cIZApp = Nothing
        Try
            m_cIZApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If (m_cIZApp Is Nothing) Then
                m_cIZApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        iProcessID = m_cIZApp.GetProcessID()
        OpenWins = New IPROGetICOpenDialogs.GetICOpenWindows
        If Not (OpenWins.AreAllDialogsClosed(iProcessID) = True) Then
            Exit Sub
        End If

        ' Marks this instance as editing before the dialog sees it.
        m_bOnEdit = True
        m_objGrooveShape = objShape
        m_objPage = objShape.Page
        Dim objTShape As Object
        ' Finds the tree shape among the page's top-level child shapes that corresponds to the
        ' clicked groove shape. If none matches, no dialog opens.
        objTShape = XFormShapeToTreeShape(m_objGrooveShape.Page.Shape.ChildShapes, m_objGrooveShape)
        If Not (objTShape Is Nothing) Then

            ' The matched shape's parent is treated as the part that holds the groove.
            m_objTShapeToDrill = objTShape.Parent
            ' Loads the stored groove parameters from the shape so the dialog opens with the
            ' current values.
            GetGrooveData(m_objGrooveShape)
            Dim GrooveDlg As New dlgGroove
            Dim nHwnd As Integer = objApp.hwnd
            Dim ihWindow As New Win32HWNDWrapper(nHwnd)

            GrooveDlg.Groove = Me
            GrooveDlg.Show(ihWindow)
        End If


    End Sub

#End Region
End Class
#End If
