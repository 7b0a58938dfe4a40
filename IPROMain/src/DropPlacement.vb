Imports DordaTra
Imports ICAOCommon

''' <summary>
''' Where a catalogue drop puts a new bearing, gear, ring or spring, after 023's Placement: the shape the drop
''' lands in, and the centre and axis of a picked circular edge or cylindrical face with its diameter, else the
''' hit point. The parts' Placement classes inherit it; their dialogs read the result through the properties.
''' </summary>
Public Class DropPlacement
    Private m_objShapeParent As Object
    Private m_cVecPosition As ICVector4d
    Private m_cVecRotation As ICVector4d
    Private m_dRotAngle As Double
    Private m_dEdgeDiameter As Double
    Private m_objPage As Object

    Public ReadOnly Property EdgeDiameter() As Double
        Get
            Return m_dEdgeDiameter
        End Get
    End Property
    Public ReadOnly Property Parent() As Object
        Get
            Return m_objShapeParent
        End Get
    End Property
    Public ReadOnly Property Page() As Object
        Get
            Return m_objPage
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

    ''' <summary>
    ''' Finds where the drop puts the new piece. A circular edge or a cylindrical face gives centre, axis and
    ''' diameter; any other hit takes the hit point, the rotation axis (0, 0, dOffEdgeAxisZ), angle 0 and no
    ''' diameter (no automatic size search).
    ''' </summary>
    Protected Sub Locate(ByVal pDragDropHook As Object, ByVal dOffEdgeAxisZ As Double)
        m_cVecPosition = New ICVector4d
        m_cVecRotation = New ICVector4d
        m_objPage = pDragDropHook.Page
        m_objShapeParent = pDragDropHook.Page.shape

        ' The piece lands in the shape the drop hits (the scene when the host names none).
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

        If (pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge AndAlso pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triCurveCircle) Or
           (pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeFace AndAlso pDragDropHook.HitElement.GeometryType = EyeGeometryTypes.triSurfaceCylinder) Then
            setPositionOnEdge(pDragDropHook, GetMatrix4dFromArray(mtxAddIn, pDragDropHook.Page))
        Else
            m_cVecPosition.SetPosition(pDragDropHook.HitPointX(1), pDragDropHook.HitPointY(1), pDragDropHook.HitPointZ(1))
            m_cVecRotation.SetPosition(0, 0, dOffEdgeAxisZ)
            m_dRotAngle = 0
            m_dEdgeDiameter = 0
        End If
    End Sub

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
    ''' Puts the piece at the centre of the hit circle with its Z axis along the circle's axis (turned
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

        ' The diameter is twice MajorRadius, in page units.
        m_dEdgeDiameter = obj.MajorRadius * 2
    End Sub
End Class
