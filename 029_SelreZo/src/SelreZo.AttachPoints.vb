' Keeps the shape's axes connectors, used as attach points, in step with its geometry.
' CreateAttachPoints rebuilds the connector set and hands off to UpdateConnectors, or clears every
' connector when creation is off. The set is two end connectors first, then four bottom "B" and
' four top "T" lateral connectors when the matching taper angle is zero, or an attribute-driven
' set when attachment attributes are stored. UpdateConnectors places connectors by index and name
' prefix, using getStartPointMatrix and getEndPointMatrix for indexes 0 and 1 and
' getBottomLatMatrix or getTopLatMatrix for lateral ones. m_cIZElement is derived lazily from
' m_objShapePart, and m_cIShapeList(0) supplies the geometry.
Imports System.Math
Imports System.Windows.Forms
Imports interop
Imports ICADApi
Imports ICADAppUtils
Imports IPROMain.CommandUtils
Imports ICAOCommon
Imports ICAOCommon.SettingsAndConstants
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.StringUtils
Imports ICAOCommon.ArrayUtils
Imports System.Collections

Partial Public Class SelreZo

    ''' <summary>
    ''' Rebuilds the connectors from scratch on every call, so repeated calls do not pile up
    ''' duplicates, then positions them through UpdateConnectors.
    ''' </summary>
    Public Sub CreateAttachPoints()
        ' The API element is derived once from the shape part and cached for later calls and for
        ' UpdateConnectors.
        If (m_cIZElement Is Nothing) = True Then
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        End If

        If m_bCreateConnectors = True Then
            Dim cIConnMgr As ICApiIronCAD.IZConnectorMgr = m_cIZElement
            'remove all the conectors from the shape 
            For iCt As Integer = cIConnMgr.GetConnectorsCount() - 1 To 0 Step -1
                ' Index 0 is removed once per connector counted at loop start, which empties the
                ' list front to back. A failed removal is swallowed, so connectors can survive,
                ' and the count check below then skips creating the end pair.
                Try
                    cIConnMgr.RemoveConnectorByIndex(0)
                Catch ex As Exception
                End Try
            Next

            ' Sixteen values, one per cell of a 4x4 matrix, shared by every new connector. The
            ' real transforms are assigned afterwards in UpdateConnectors.
            Dim dValues(4 * 4 - 1) As Double
            Dim cIMathUtil As ICApiIronCAD.IZMathUtility = m_cIZElement.Application
            Dim cIMat As ICApiIronCAD.ZMathMatrix
            ' The two end connectors must be created before any lateral ones so they sit at
            ' indexes 0 and 1, which UpdateConnectors addresses by index rather than by name.
            If cIConnMgr.GetConnectorsCount() < 2 Then
                cIMat = cIMathUtil.CreateMathMatrix((dValues))
                cIConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N", cIMat)
                cIMat = cIMathUtil.CreateMathMatrix((dValues))
                cIConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N", cIMat)
            End If

            ' Without stored attachment attributes, four lateral connectors are made per end, but
            ' only for an end whose taper angle is exactly zero.
            If AreAttachmentAttrStored() = False Then
                If m_dStartTaperAngle = 0 Then
                    For iCt As Integer = 1 To 4
                        ' The prefix check skips a B connector that is already present, so a
                        ' surviving one is not duplicated.
                        If ConnectorExist(cIConnMgr, "B" & iCt) = False Then
                            cIMat = cIMathUtil.CreateMathMatrix((dValues))
                            cIConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (B" & iCt & ")", cIMat)
                        End If
                    Next
                End If

                If m_dEndTaperAngle = 0 Then
                    For iCt As Integer = 1 To 4
                        If ConnectorExist(cIConnMgr, "T" & iCt) = False Then
                            cIMat = cIMathUtil.CreateMathMatrix((dValues))
                            cIConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (T" & iCt & ")", cIMat)
                        End If
                    Next
                End If
            Else
                ' With stored attributes, the lateral connectors come from those attributes
                ' instead of the fixed B1–B4/T1–T4 set.
                CreateAttachPointsReadingAttr(cIConnMgr)
            End If

            ' Must run after creation, because the connectors above all share the same initial
            ' matrix until placed.
            UpdateConnectors()
        Else
            ' With connector creation off, any existing connectors are stripped, and the shape is
            ' then nudged.
            Dim cIConnMgr As ICApiIronCAD.IZConnectorMgr = m_cIZElement
            If cIConnMgr.GetConnectorsCount() > 0 Then
                'remove all the conectors from the shape 
                For iCt As Integer = cIConnMgr.GetConnectorsCount() - 1 To 0 Step -1
                    Try
                        cIConnMgr.RemoveConnectorByIndex(0)
                    Catch ex As Exception
                    End Try
                Next

                Dim objTemp As Object
                ' The move behaviour is switched to no-move, the shape shifted up 0.1 and then
                ' back down by 0.1 with moving in space re-enabled, for a net displacement of
                ' zero. This is skipped when the shape has no UI behaviour component.
                If m_objShapePart.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).count > 0 Then
                    objTemp = m_objShapePart.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
                    objTemp.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triNoMove
                    m_objShapePart.update()
                    m_objShapePart.shift(0, 0, 0.1, True)
                    objTemp.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = DordaTra.EyeMoveBehaviorTypes.triMoveInSpace
                    m_objShapePart.shift(0, 0, -0.1, True)
                End If
            End If
        End If
        ' Runs on both branches, so the shape is updated even when nothing was removed.
        m_objShapePart.update()
    End Sub

    ''' <summary>
    ''' Matches by prefix "IPROSteels_N (" plus the given name, so "B1" finds "IPROSteels_N (B1)".
    ''' Returns True at the first hit and False for an empty connector list.
    ''' </summary>
    Private Function ConnectorExist(ByVal cIZConnMgr As ICApiIronCAD.IZConnectorMgr, ByVal strNameToSearch As String) As Boolean
        ConnectorExist = False
        Dim strConnName As String
        For iCt As Integer = 0 To cIZConnMgr.GetConnectorsCount() - 1
            strConnName = cIZConnMgr.GetConnectorNameByIndex(iCt)
            If strConnName.StartsWith("IPROSteels_N (" & strNameToSearch) Then
                ConnectorExist = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Sets the transforms of every connector and drops lateral connectors whose end has become
    ''' tapered. It relies on the ordering CreateAttachPoints establishes.
    ''' </summary>
    Private Sub UpdateConnectors()
        m_objShapePart.update()
        If (m_cIZElement Is Nothing) = True Then
            m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
        End If

        Dim cIConnMgr As ICApiIronCAD.IZConnectorMgr = m_cIZElement
        Dim cIMathUtil As ICApiIronCAD.IZMathUtility = m_cIZElement.Application
        Dim lID As Integer
        Dim cIMat As ICApiIronCAD.ZMathMatrix

        ' Indexes 0 and 1 are assumed to be the end connectors, so at least two connectors must
        ' already exist.
        Dim cIMat2 As ICApiIronCAD.ZMathMatrix = getStartPointMatrix()
        lID = cIConnMgr.GetConnectorIdByIndex(0)
        cIConnMgr.SetConnectorTransform(lID, cIMat2)

        Dim cIMat1 As ICApiIronCAD.ZMathMatrix = getEndPointMatrix()
        lID = cIConnMgr.GetConnectorIdByIndex(1)
        cIConnMgr.SetConnectorTransform(lID, cIMat1)
        'update the bottom attach points
        Dim strConnName As String

        If AreAttachmentAttrStored() = False Then
            If m_dStartTaperAngle = 0 Then
                ' iActPoint counts B connectors in index order, so the nth B connector found gets
                ' face n regardless of the digit in its name. For example, B connectors at indexes
                ' 2, 3, 4 and 5 receive faces 1, 2, 3 and 4.
                Dim iActPoint As Integer = 1
                For iCt As Integer = 0 To cIConnMgr.GetConnectorsCount() - 1
                    strConnName = cIConnMgr.GetConnectorNameByIndex(iCt)
                    If strConnName.StartsWith("IPROSteels_N (B") Then
                        'move plane 1
                        lID = cIConnMgr.GetConnectorIdByIndex(iCt)
                        cIMat2 = getBottomLatMatrix(iActPoint)
                        cIConnMgr.SetConnectorTransform(lID, cIMat2)
                        iActPoint = iActPoint + 1
                    End If
                Next
            Else
                ' A non-zero start taper removes all B connectors. Walking backwards keeps
                ' not-yet-visited indexes stable as items are removed.
                For iCt As Integer = cIConnMgr.GetConnectorsCount() - 1 To 0 Step -1
                    strConnName = cIConnMgr.GetConnectorNameByIndex(iCt)
                    If strConnName.StartsWith("IPROSteels_N (B") Then
                        cIConnMgr.RemoveConnectorByIndex(iCt)
                    End If
                Next
            End If

            ' The same rule applies to the top connectors: place them when the end taper is zero,
            ' otherwise remove them, walking backwards.
            If m_dEndTaperAngle = 0 Then
                Dim iActPoint As Integer = 1
                For iCt As Integer = 0 To cIConnMgr.GetConnectorsCount() - 1
                    strConnName = cIConnMgr.GetConnectorNameByIndex(iCt)
                    If strConnName.StartsWith("IPROSteels_N (T") Then
                        'move plane 1
                        lID = cIConnMgr.GetConnectorIdByIndex(iCt)
                        cIMat = getTopLatMatrix(iActPoint)
                        cIConnMgr.SetConnectorTransform(lID, cIMat)
                        iActPoint = iActPoint + 1
                    End If
                Next
            Else
                For iCt As Integer = cIConnMgr.GetConnectorsCount() - 1 To 0 Step -1
                    strConnName = cIConnMgr.GetConnectorNameByIndex(iCt)
                    If strConnName.StartsWith("IPROSteels_N (T") Then
                        cIConnMgr.RemoveConnectorByIndex(iCt)
                    End If
                Next
            End If
        Else
            ' Stored attributes take over positioning of the lateral connectors. The end
            ' connectors were already placed above.
            UpdateAttachPointsReadingAttr(cIConnMgr)
        End If
    End Sub

    ''' <summary>
    ''' Builds the transform for bottom lateral point iIdx (1–4) from the first input shape's size
    ''' box, anchor and Z position, expressed in millimetres.
    ''' </summary>
    Private Function getBottomLatMatrix(ByVal iIdx As Integer) As ICApiIronCAD.ZMathMatrix
        Dim ICm As ICMatrix4d = Nothing
        Dim zMat As ICApiIronCAD.ZMathMatrix = Nothing

        '*** Get Shape Anchor Position
        '***--------------------------
        Dim objInputShape As Object
        ' With no input shape, the function returns Nothing, and that value is passed straight to
        ' SetConnectorTransform.
        objInputShape = m_cIShapeList(0)

        If Not objInputShape Is Nothing Then
            ICm = New ICMatrix4d
            Dim dX, dY, dZ As Double

            '*** Get Shape Size
            '***---------------
            Dim sbHeight, sbWidth, sbDepth As Double
            ' Only width and height feed the lateral offsets here. The bottom points take their Z
            ' from the shape position plus a half size.
            GetSizeBox(objInputShape, sbWidth, sbHeight, sbDepth)

            '*** Get Shape Position
            '***-------------------
            Dim dShX, dShY, dShZ As Double
            Utils.GetShapePosition(objInputShape, dShX, dShY, dShZ)
            Utils.GetShapeAnchorPosition(objInputShape, dX, dY, dZ)

            '*** Used to get new Anchor Position
            '***--------------------------------
            Dim dNewX As Double = (sbWidth / 2) - dX
            ' These offsets move the origin from the anchor to the box centre. For example, width
            ' 100, height 200 and anchor (50, 100) give dNewX = 0 and dNewY = 0.
            Dim dNewY As Double = (sbHeight / 2) - dY

            Dim v4d As New ICVector4d
            Dim dAngle As Double
            ' Each case rotates 90 about a different axis and offsets half the box size to one
            ' side. Cases 1 and 3 use +X and −X; cases 2 and 4 use +Y and −Y. An index outside 1–4
            ' leaves the matrix as constructed, with no rotation or translation set.
            Select Case iIdx
                Case 1
                    v4d.SetPosition(0, 1, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    ' Continuing the example, case 1 gives X = 0 + 50 = 50, Y = 0 and Z = shape Z
                    ' + 50. Z is raised by the same half width used for the side offset.
                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX + (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY, ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)

                Case 2
                    v4d.SetPosition(-1, 0, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    ' The Y cases use half the height both for the side offset and for the Z lift.
                    ' With height 200, that is Y = dNewY + 100 and Z = shape Z + 100.
                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX, ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY + (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)

                Case 3
                    v4d.SetPosition(0, -1, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX - (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY, ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)

                Case 4
                    v4d.SetPosition(1, 0, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX, ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY - (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)
            End Select

            ' The 4x4 matrix is flattened with the first index varying slowest, so cell (b, c)
            ' lands at b*4 + c; for example, (1, 2) goes to slot 6.
            Dim dValues As Double() = New Double(16 - 1) {}
            Dim [iN] As Integer = 0
            For b As Integer = 0 To 3
                For c As Integer = 0 To 3
                    dValues([iN]) = ICm.Value(b, c)
                    [iN] += 1
                Next
            Next

            ' The host's math utility wraps the flat array as the connector matrix type expected
            ' by SetConnectorTransform.
            Dim mathSvc As ICApiIronCAD.IZMathUtility = m_cIZElement.Application
            Dim mat As ICApiIronCAD.ZMathMatrix = mathSvc.CreateMathMatrix(dValues)

            zMat = mat

        End If
        Return zMat
    End Function

    ''' <summary>
    ''' Mirrors getBottomLatMatrix except for Z, which is measured back from the far end of the box
    ''' at shape Z plus depth.
    ''' </summary>
    Private Function getTopLatMatrix(ByVal iIdx As Integer) As ICApiIronCAD.ZMathMatrix
        Dim ICm As ICMatrix4d = Nothing
        Dim zMat As ICApiIronCAD.ZMathMatrix = Nothing

        '*** Get Shape Anchor Position
        '***--------------------------
        Dim objInputShape As Object
        objInputShape = m_cIShapeList(0)

        If Not objInputShape Is Nothing Then
            ICm = New ICMatrix4d
            Dim dX, dY, dZ As Double

            '*** Get Shape Size
            '***---------------
            Dim sbHeight, sbWidth, sbDepth As Double
            GetSizeBox(objInputShape, sbWidth, sbHeight, sbDepth)

            '*** Get Shape Position
            '***-------------------
            Dim dShX, dShY, dShZ As Double
            Utils.GetShapePosition(objInputShape, dShX, dShY, dShZ)
            Utils.GetShapeAnchorPosition(objInputShape, dX, dY, dZ)

            '*** Used to get new Anchor Position
            '***--------------------------------
            Dim dNewX As Double = (sbWidth / 2) - dX
            Dim dNewY As Double = (sbHeight / 2) - dY

            Dim v4d As New ICVector4d
            Dim dAngle As Double
            Select Case iIdx
                Case 1
                    v4d.SetPosition(0, 1, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX + (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY, ICUnit.UNIT_MILLIMETERS)
                    ' For depth 1000 and width 100, Z = shape Z + 1000 − 50 = shape Z + 950. The
                    ' top point sits as far in from the far end as the bottom point sits from the
                    ' near end.
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + sbDepth - (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)
                Case 2
                    v4d.SetPosition(-1, 0, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX, ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY + (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + sbDepth - (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)

                Case 3
                    v4d.SetPosition(0, -1, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX - (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY, ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + sbDepth - (sbWidth / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)

                Case 4
                    v4d.SetPosition(1, 0, 0)
                    dAngle = 90
                    ICm.SetRotationAboutArbitraryAxis(v4d, dAngle, False)

                    Dim newX As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewX, ICUnit.UNIT_MILLIMETERS)
                    Dim newY As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dNewY - (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)
                    Dim newZ As Double = Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, dShZ + sbDepth - (sbHeight / 2), ICUnit.UNIT_MILLIMETERS)

                    ICm.SetTranslation(newX, newY, newZ, False)
            End Select

            ' The same flattening is used as for the bottom points, so cell (b, c) goes to slot
            ' b*4 + c.
            Dim dValues As Double() = New Double(16 - 1) {}
            Dim [iN] As Integer = 0
            For b As Integer = 0 To 3
                For c As Integer = 0 To 3
                    dValues([iN]) = ICm.Value(b, c)
                    [iN] += 1
                Next
            Next

            Dim mathSvc As ICApiIronCAD.IZMathUtility = m_cIZElement.Application
            Dim mat As ICApiIronCAD.ZMathMatrix = mathSvc.CreateMathMatrix(dValues)

            zMat = mat

        End If
        ' Returns Nothing when m_cIShapeList(0) is Nothing, in the same way as the bottom variant.
        Return zMat
    End Function

End Class
