Imports System.Runtime.InteropServices
Imports DordaTra
Imports ICAOCommon
Imports interop.ICApiIronCAD

''' <summary>
''' The catalogue drop of a new gear, after 019's and 023's Placement: finds where the gear goes (the
''' centre and axis of a picked circular edge or cylindrical face, else the hit point) and the part it
''' is dropped on, and opens dlgGears in new mode, which reads the result through the read-only properties.
''' </summary>
<Guid("36980106-45E5-4462-B69B-85421E5BD74E"), ProgId("PROGears.Placement"), ClassInterface(ClassInterfaceType.None)>
Public Class Placement
    Private m_objShapeParent As Object
    Private m_objPartOverDrop As Object
    Private m_cVecPosition As ICVector4d
    Private m_cVecRotation As ICVector4d
    Private m_dRotAngle As Double

    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property
    ''' <summary>The tree shape of the part the gear is dropped on (its instanceshape is the part), or Nothing.</summary>
    Public ReadOnly Property PartOverDrop() As Object
        Get
            Return m_objPartOverDrop
        End Get
    End Property
    Public ReadOnly Property VecPosition() As ICVector4d
        Get
            Return m_cVecPosition
        End Get
    End Property
    Public ReadOnly Property VecRotation() As ICVector4d
        Get
            Return m_cVecRotation
        End Get
    End Property
    Public ReadOnly Property AngleRotation() As Double
        Get
            Return m_dRotAngle
        End Get
    End Property

    Public Sub OnDragDropCreateGear(ByVal pDragDropHook As Object)
        Dim oIzBaseApp As IZBaseApp = Nothing
        Dim lCode As Long = 0
        Dim bLicensed As Boolean = False
        Dim fsApp As Object = pDragDropHook.application

        Try
            oIzBaseApp = fsApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If oIzBaseApp Is Nothing Then oIzBaseApp = fsApp.ZInovateApp
        Catch ex As Exception
        End Try

        ' While any dialog of this process is open, the drop is ignored.
        If Not New IPROGetICOpenDialogs.GetICOpenWindows().AreAllDialogsClosed(CInt(oIzBaseApp.GetProcessID())) Then Exit Sub

        ' The same licences as the gears' DblClick accepts.
        Dim cIProLicense As New IPROMain.IPROLic
        If cIProLicense.IsIronCADAddinVersion() Then
            cIProLicense.SilentMode = False
            Select Case cIProLicense.VerifyIronCADAddInLicense(oIzBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.Network, IPROMain.IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            cIProLicense.SilentMode = True
            bLicensed = cIProLicense.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lCode) - lCode = 15061985
        End If
        If Not bLicensed Then Exit Sub

        Place(pDragDropHook).Show(New IPROMain.Win32HWNDWrapper(New IntPtr(CInt(fsApp.hwnd))))
    End Sub

    ''' <summary>The drop's work behind the licence check: where the gear goes; returns the dialog in new mode.</summary>
    Private Function Place(ByVal pDragDropHook As Object) As dlgGears
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d
        m_objShapeParent = pDragDropHook.Page.shape
        m_objPartOverDrop = Nothing

        Dim mtxAddIn(15) As Double
        Dim mtx As Object = Nothing
        Try
            Dim objParent As Object = pDragDropHook.GetFastenerParent(mtx)
            If Not objParent Is Nothing Then m_objShapeParent = objParent
            For i As Integer = 0 To 15
                mtxAddIn(i) = mtx(i)
            Next
        Catch ex As Exception
        End Try

        If Not pDragDropHook.HitElement Is Nothing Then
            ' The part under the drop, as the tree shape the meshing code reads (instanceshape, CheckInterference).
            m_objPartOverDrop = Utils.XFormShapeToTreeShape(pDragDropHook.Page.shape.ChildShapes, pDragDropHook.HitElement.Part(False))
        End If

        If (pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge AndAlso pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle) Or
           (pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace AndAlso pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder) Then
            setPositionOnEdge(pDragDropHook, GetMatrix4dFromArray(mtxAddIn, pDragDropHook.Page))
        Else
            m_cVecPosition.SetPosition(pDragDropHook.HitPointX(1), pDragDropHook.HitPointY(1), pDragDropHook.HitPointZ(1))
            m_cVecRotation.SetPosition(0, 0, 1)
            m_dRotAngle = 0
        End If

        Dim frmGears As New dlgGears
        frmGears.OnEdit = False
        frmGears.Placement = Me
        Return frmGears
    End Function

    ''' <summary>
    ''' mtx holds 16 values in row order; the translation in row 3 is converted from millimetres to
    ''' page units.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim dmtx(3, 3) As Double
        Dim oUtil As New UnitUtils
        Dim mtxRet As New ICMatrix4d
        For i As Integer = 0 To 15
            dmtx(i \ 4, i Mod 4) = mtx(i)
        Next
        For i As Integer = 0 To 2
            dmtx(3, i) = oUtil.ConvertUnits(objPage, mtx(12 + i), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        Next
        mtxRet.SetMatrix(dmtx)
        Return mtxRet
    End Function

    ''' <summary>
    ''' Puts the gear at the centre of the hit circle with its Z axis along the circle's axis (turned
    ''' towards the hit normal), then through the parent's matrix.
    ''' </summary>
    Private Sub setPositionOnEdge(ByVal hook As Object, ByVal mtxIC As ICMatrix4d)
        Dim obj As Object = hook.HitElement
        Dim vecPosOnEdge As New ICVector4d
        vecPosOnEdge.SetPosition(obj.PointX, obj.PointY, obj.PointZ)

        Dim vecNormal As New ICVector4d
        vecNormal.SetPosition(hook.HitNormalX(hook.ShapePath.Count), hook.HitNormalY(hook.ShapePath.Count), hook.HitNormalZ(hook.ShapePath.Count))
        vecNormal.Normalize()

        Dim vecAxis As New ICVector4d
        vecAxis.SetPosition(obj.DirectionX, obj.DirectionY, obj.DirectionZ)
        vecAxis.Normalize()

        Dim vecPointInRotation As New ICVector4d
        If vecNormal.AngleBetween(vecAxis) < 91 Then
            vecPointInRotation.SetPosition(0, 0, 1)
        Else
            vecPointInRotation.SetPosition(0, 0, -1)
        End If

        Dim mtxIronCAD As New ICMatrix4d
        mtxIronCAD.SetRotationFromPtAndVecToPtAndVec(New ICVector4d, vecPointInRotation, vecPosOnEdge, vecAxis)
        mtxIronCAD.MultiplySelfByMatrix(mtxIC)

        Dim dX, dY, dZ, dRX, dRY, dRZ, dAngle As Double
        mtxIronCAD.GetTranslation(dX, dY, dZ)
        mtxIronCAD.GetAxisAndAngle(dRX, dRY, dRZ, dAngle)
        m_cVecPosition.SetPosition(dX, dY, dZ)
        m_cVecRotation.SetPosition(dRX, dRY, dRZ)
        m_dRotAngle = dAngle
    End Sub
End Class
