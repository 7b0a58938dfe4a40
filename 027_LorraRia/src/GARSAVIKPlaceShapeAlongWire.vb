Public Class GARSAVIKPlaceShapeAlongWire

    Dim m_iWireIndex As Integer
    Dim m_iWiresCount As Integer
    Dim m_cIZArrayWires As interop.ICApiIronCAD.IZArray
    Dim m_cIZWireElement As interop.ICApiIronCAD.IZElement              ' The wire along which we're going to place the element

    Dim m_cIZElmToPlace As interop.ICApiIronCAD.IZElement
    Dim m_cIZElmsPlaced As Array

    Dim m_cIZAssembly As interop.ICApiIronCAD.IZAssembly
    Dim m_objApp As Object
    Dim m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    Dim m_objPage As Object

    Public Function StartShapeAlongWireCmd(ByVal objICApp As Object, ByVal objSelectedItems As Object) As Boolean

        Dim bRes As Boolean
        Dim objElement As Object
        Dim cIZSelElement As interop.ICApiIronCAD.IZElement
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim i As Integer
        Dim cWireBody As interop.ICApiIronCAD.IZBody
        Dim cWire As interop.ICApiIronCAD.IZWire
        Dim frmShapeAlongWire As dlgShapeAlongWire
        Dim hWindow As Integer
        Dim interopHwnd As Win32HWNDWrapper

        bRes = False
        m_objApp = objICApp
        m_objPage = m_objApp.activepage

        Try
            ' Late-bound lookup of the base application, falling back to ZInovateApp. If both
            ' fail, m_cIZBaseApp stays Nothing and no dialog is shown.
            m_cIZBaseApp = m_objApp.ZIronCADApp
        Catch ex As Exception
            Try
                m_cIZBaseApp = m_objApp.ZInovateApp
            Catch ex1 As Exception
            End Try
        End Try

        'Get the Active doc
        If (Not m_cIZBaseApp Is Nothing) Then
            cIZSceneDoc = m_cIZBaseApp.ActiveDoc

            'Check how many items selected
            For i = 1 To objSelectedItems.count
                objElement = objSelectedItems.Item(i)

                cIZSelElement = XFormTShapeToIZElement(objElement)

                'Evaluate if selection is a wire
                If cIZSelElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then
                    Me.m_cIZWireElement = cIZSelElement
                Else
                    m_cIZElmToPlace = cIZSelElement
                End If

            Next i

            ' m_cIZWireElement and m_cIZElmToPlace are fields and are not cleared here, so this
            ' check only fails when no wire or no element to place has ever been selected.
            If m_cIZWireElement Is Nothing OrElse m_cIZElmToPlace Is Nothing Then
                MessageBox.Show(My.Resources.SN_NOVALIDSELECTION_ALONGWIRE, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            'Extract the wire body from the wire element selected by the user
            'We have to do this because in a IZWire interface the GetLength function gives error
            cWire = m_cIZWireElement
            cWireBody = cWire.GetBody(True)

            'Obtain an array with all the wires in the actual page
            m_cIZArrayWires = cWireBody.GetEdges()

            'Calculate how many wires compounds the selected wire and store its parameter
            m_iWiresCount = -1
            ' Count writes the number of edges through its argument.
            m_cIZArrayWires.Count(m_iWiresCount)

            'TEST:
            AnalizeWires()

            frmShapeAlongWire = New dlgShapeAlongWire()

            'Get Handle of current window to set az modal parent to form
            hWindow = m_objApp.hwnd
            interopHwnd = New Win32HWNDWrapper(hWindow)

            'Show the NON modal form
            frmShapeAlongWire.PlaceShapeTool = Me
            frmShapeAlongWire.Show(interopHwnd)

        End If

        ' bRes is never set to True, so every path returns False, including Exit Function.
        Return bRes

    End Function

    Public Sub PlaceElementAlongWire(ByVal iNumber As Integer, _
                                     ByVal dDist As Double, _
                                     ByVal bEqualDistribution As Boolean, _
                                     ByVal bAlongTangent As Boolean, _
                                     ByVal dAngleAroundX As Double, _
                                     ByVal dAngleAroundZ As Double)

        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cIZWire As interop.ICApiIronCAD.IZWire
        Dim cUnits As IPROUnits
        Dim dWireLen As Double
        Dim dLenBetweenElm As Double
        Dim cIZElmAssm As Array
        Dim cIZElmCopy As interop.ICApiIronCAD.IZElement
        Dim cIZSelAx As interop.ICApiIronCAD.IZSceneElement
        Dim cIZSceneElmWire As interop.ICApiIronCAD.IZSceneElement
        Dim cIZMathMatrixWP As interop.ICApiIronCAD.IZMathMatrix
        Dim cIZMathMatrixWPCopy As interop.ICApiIronCAD.ZMathMatrix
        Dim cIZPart As interop.ICApiIronCAD.IZPart
        Dim cIZPoint As interop.ICApiIronCAD.IZMathPoint
        Dim cIZPosTang As interop.ICApiIronCAD.IZMathVector

        cIZSceneDoc = m_cIZBaseApp.ActiveDoc
        cIZPoint = Nothing
        cIZPosTang = Nothing
        Dim cIZPosFirstD As interop.ICApiIronCAD.IZMathVector = Nothing
        cIZPart = Nothing

        ' If an array of placed elements with previous copies exist, get removed
        If Not m_cIZElmsPlaced Is Nothing Then
            ' Copies from an earlier run are removed before the new ones are placed, but the
            ' assembly is kept and reused.
            If m_cIZElmsPlaced.Length > 0 Then
                RemovePlacedElements(False)
            End If
        End If

        ' Create an instance of the units class to move with inches or mm independent 
        cUnits = New IPROUnits(m_cIZWireElement)
        cIZWire = m_cIZWireElement
        cIZSceneElmWire = m_cIZWireElement
        cIZMathMatrixWP = cIZSceneElmWire.GetTransformToGlobal()
        cIZMathMatrixWPCopy = New interop.ICApiIronCAD.ZMathMatrix()

        ' Create an arr of dElementsToPlaced with a copy of each link and position it in the corresponding locations:
        ' If it is NOT an intelishape element (hyperbody) create an assm, copy the element in it and link the assm.
        ' If it is an intelishape element copy the element and link it.
        If Not IsElementAnIntelliShape() Then

            ' If the assm doesn't exist create it.
            If m_cIZAssembly Is Nothing Then
                ' Created once and reused on later runs until it is removed.
                m_cIZAssembly = cIZSceneDoc.CreateAssembly()
            End If

            cIZSceneElmWire = m_cIZElmToPlace
            ' For a part or assembly, one copy is made and added to the assembly, and the
            ' links are made from that copy. The copy itself is then removed, so the assembly
            ' keeps only the links.
            cIZElmAssm = cIZSceneElmWire.CreateCopies(1, cIZMathMatrixWPCopy)
            m_cIZAssembly.AddChild(cIZElmAssm(0))
            cIZSelAx = cIZElmAssm(0)
            m_cIZElmsPlaced = cIZSelAx.CreateLinks(iNumber, cIZMathMatrixWPCopy)
            cIZElmCopy = cIZElmAssm(0)
            cIZElmCopy.Remove()
        Else
            cIZSceneElmWire = m_cIZElmToPlace
            ' An IntelliShape is linked directly from the original; ConfirmPlacement later
            ' removes that original.
            m_cIZElmsPlaced = cIZSceneElmWire.CreateLinks(iNumber, cIZMathMatrixWPCopy)
        End If

        'Calculate the constant value of lenght added after place each element
        If bEqualDistribution Then
            cIZWire.GetLength(dWireLen)
            ' On an open wire, copies sit at both ends, so n copies leave n - 1 gaps. On a
            ' closed wire the last copy would land on the first, so the length is split into n
            ' gaps. For a length of 100 and 5 copies, that is a spacing of 25 (0 to 100) open,
            ' or 20 (0 to 80) closed.
            dLenBetweenElm = dWireLen / (iNumber - 1)
            If IsWireClosed() = True Then
                dLenBetweenElm = dWireLen / iNumber
            End If
            dDist = 0
        Else
            ' Spacing is entered in page units but the wire is measured in system length
            ' units, so it is converted before stepping along the wire.
            dLenBetweenElm = cUnits.ConvertUnits(Nothing, dDist, _
                                           IPROUnits.ICUnit.UNIT_PAGEUNITS, _
                                           IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)

            dDist = 0
        End If

        ' Express the position where the elements should be placed.

        For iIndex As Integer = 0 To iNumber - 1

            EvaluateCurveWire(dDist, cIZPoint, cIZPosTang, cIZPosFirstD)
            dDist = dDist + dLenBetweenElm

            Dim cIZSceneElmCurPlaced As interop.ICApiIronCAD.IZSceneElement = m_cIZElmsPlaced(iIndex)
            Dim cIZTShape As Object = XformIZElementToTShape(m_objPage, cIZSceneElmCurPlaced)
            Dim oInstShape As Object = cIZTShape.instanceshape

            Dim cIZMathUtility As interop.ICApiIronCAD.IZMathUtility = Me.m_cIZBaseApp

            Dim dArrCoords(2) As Double
            dArrCoords(0) = cIZPoint.X * 1000
            dArrCoords(1) = cIZPoint.Y * 1000
            dArrCoords(2) = cIZPoint.Z * 1000

            Dim cPointTV As interop.ICApiIronCAD.IZMathVector = cIZMathUtility.CreateMathVector(dArrCoords)
            ' The evaluated point is in the wire's local space (metres, made mm above), so the
            ' translation is combined with the wire's transform to the scene's top, where the copies go.
            cIZMathMatrixWPCopy = cIZMathUtility.CreateTranslationMathMatrix(cPointTV)
            cIZMathMatrixWPCopy.MultiplyBy(cIZMathMatrixWP)

            Dim dX As Double, dY As Double, dZ As Double

            'Move the curve wire. Only linear translation
            cIZMathMatrixWPCopy.GetTranslation(dX, dY, dZ)

            dX = cUnits.ConvertUnits(Nothing, dX, _
                                     IPROUnits.ICUnit.UNIT_MILLIMETERS, _
                                     IPROUnits.ICUnit.UNIT_PAGEUNITS)

            dY = cUnits.ConvertUnits(Nothing, dY, _
                                     IPROUnits.ICUnit.UNIT_MILLIMETERS, _
                                     IPROUnits.ICUnit.UNIT_PAGEUNITS)

            dZ = cUnits.ConvertUnits(Nothing, dZ, _
                                     IPROUnits.ICUnit.UNIT_MILLIMETERS, _
                                     IPROUnits.ICUnit.UNIT_PAGEUNITS)

            ' Move the element
            Utils.SetShapePosition(oInstShape, dX, dY, dZ)

            If bAlongTangent Then
                'Rotate to the tangent vector
                Dim cZPoint As interop.ICApiIronCAD.IZMathPoint
                Dim vecX As Double()
                Dim vecAxis As interop.ICApiIronCAD.IZMathVector

                ReDim vecX(2)
                ' The point is created while the array is still all zeros, before the X
                ' component is set for the axis vector.
                cZPoint = cIZMathUtility.CreateMathPoint(vecX)
                vecX(0) = 1
                vecAxis = cIZMathUtility.CreateMathVector(vecX)
                ' Maps the origin and the +X axis onto the curve point (in mm) and its first
                ' derivative, so the copy's X axis follows the wire direction.
                cIZMathMatrixWPCopy = cIZMathUtility.CreateMathMatrixTransformPointVectorTo(cZPoint, vecAxis, cIZMathUtility.CreateMathPoint(dArrCoords), cIZPosTang)

                cIZMathMatrixWPCopy.MultiplyBy(cIZMathMatrixWP)
                cIZSceneElmCurPlaced.SetPositionTransform(cIZMathMatrixWPCopy)
            End If

            ' Quuite the asm patn if needed
            If IsElementAnIntelliShape() Then
                Dim elmActualElementCopy As interop.ICApiIronCAD.IZElement
                Dim elmPartCopy As interop.ICApiIronCAD.IZSceneElement
                Dim parent4x4Transform As interop.ICApiIronCAD.IZMathMatrix

                elmActualElementCopy = m_cIZElmsPlaced(iIndex)
                elmActualElementCopy = elmActualElementCopy.GetOwnerPart
                cIZPart = elmActualElementCopy

                elmPartCopy = elmActualElementCopy
                parent4x4Transform = elmPartCopy.GetTransformToParent
                parent4x4Transform.Invert()
                ' An IntelliShape link sits inside a part. Multiplying by the inverse of the
                ' part's transform to its parent expresses the position relative to that part.
                cIZMathMatrixWPCopy.MultiplyBy(parent4x4Transform)

                cIZSceneElmCurPlaced.SetPositionTransform(cIZMathMatrixWPCopy)
                elmActualElementCopy.SetDirtyFlag(interop.ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)
            End If


            ' Extra rotations apply only when copies follow the tangent. They are given in
            ' degrees and converted to radians, and X is rotated before Z.
            If bAlongTangent And dAngleAroundX <> 0 Then
                oInstShape.rotate(DordaTra.EyePositionAndAnchorComponentVariables.triRotX, dAngleAroundX * (Math.PI / 180))
            End If

            If bAlongTangent And dAngleAroundZ <> 0 Then
                oInstShape.rotate(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ, dAngleAroundZ * (Math.PI / 180))
            End If

        Next iIndex

        ' Only the owner part of the last placed copy is kept, so one regenerate and update
        ' runs after all copies are placed.
        If Not cIZPart Is Nothing Then
            cIZPart.Regenerate()
            cIZPart.Update()
        End If
        cIZSceneDoc.Redraw()

    End Sub

    Public Sub ConfirmPlacement(ByVal bAssembly As Boolean, ByVal bLinked As Boolean)

        ' Unlinking happens before the assembly is disassembled, so the copies are already
        ' independent when they leave it.
        If bLinked = False Then
            UnlinkPlacedElements()
        End If

        If bAssembly = False Then
            If Not m_cIZAssembly Is Nothing Then
                m_cIZAssembly.Disassemble()
            End If
        End If

        ' Only an IntelliShape original was used as the direct link source, so only then is
        ' the original removed. For a part, the temporary copy was already removed during
        ' placement.
        If IsElementAnIntelliShape() Then
            m_cIZElmToPlace.Remove()
        End If

    End Sub

    Public Sub UnlinkPlacedElements()

        Dim cIZSceneElmLinked As interop.ICApiIronCAD.IZSceneElement

        Try
            ' Any exception, including m_cIZElmsPlaced being Nothing, is swallowed. The array
            ' is then left as it was, and the copies after a failing one stay linked.
            For index As Integer = 0 To m_cIZElmsPlaced.Length - 1
                cIZSceneElmLinked = m_cIZElmsPlaced(index)
                cIZSceneElmLinked.Unlink()
            Next index
            m_cIZElmsPlaced = Nothing
        Catch ex As Exception
        End Try

    End Sub

    Public Sub RemovePlacedElements(ByVal bDeleteAssembly As Boolean)

        Dim cIZElmAssm As interop.ICApiIronCAD.IZElement
        Dim cIZElmToRemove As interop.ICApiIronCAD.IZElement

        Try

            ' Removing the assembly takes the copies inside it. IntelliShape copies are not in
            ' the assembly, so they are still removed one by one.
            If bDeleteAssembly = True Then
                If Not m_cIZAssembly Is Nothing Then
                    cIZElmAssm = m_cIZAssembly
                    cIZElmAssm.Remove()
                End If
            End If

            If bDeleteAssembly = False Or IsElementAnIntelliShape() Then
                For index As Integer = 0 To m_cIZElmsPlaced.Length - 1
                    cIZElmToRemove = m_cIZElmsPlaced(index)
                    cIZElmToRemove.Remove()
                Next index
            End If

            ' Only reached when no exception was raised; otherwise the array keeps the old
            ' references.
            m_cIZElmsPlaced = Nothing
        Catch ex As Exception
        End Try

    End Sub

    Public Function IsElementAnIntelliShape() As Boolean

        Dim bIsIntelliShape As Boolean
        bIsIntelliShape = False

        ' Any type other than assembly, facet part, part or sheet metal part is treated as an
        ' IntelliShape. m_cIZElmToPlace must be set before this is called.
        If (m_cIZElmToPlace.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY And _
            m_cIZElmToPlace.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART And _
            m_cIZElmToPlace.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART And _
            m_cIZElmToPlace.Type <> interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then

            bIsIntelliShape = True

        End If

        Return bIsIntelliShape

    End Function

    Private Function IsWireClosed() As Boolean

        Dim bIsClosed As Boolean
        Dim edge1 As interop.ICApiIronCAD.IZEdgeCurve = Nothing

        'Get the first and the last curve of the selected wire to determine if it´s closed or not
        m_cIZArrayWires.Get(m_iWiresCount - 1, edge1)

        Dim dIntervalStart As Double = 0
        Dim dIntervalEnd As Double = 0
        edge1.GetParameterRange(dIntervalStart, dIntervalEnd)

        ' Declare all the varaibles needed
        Dim cIZPoint As interop.ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZPoint2 As interop.ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZPosTang As interop.ICApiIronCAD.IZMathVector = Nothing
        Dim cIZPosFirstD As interop.ICApiIronCAD.IZMathVector = Nothing

        'Calculate the 1st and 2nd derivate vector of the curve in the given distance param
        edge1.Evaluate(dIntervalStart, cIZPoint, cIZPosTang, cIZPosFirstD)

        m_cIZArrayWires.Get(0, edge1)
        edge1.GetParameterRange(dIntervalStart, dIntervalEnd)
        edge1.Evaluate(dIntervalEnd, cIZPoint2, cIZPosTang, cIZPosFirstD)

        'If the start point of the first curve is the same as the end point of the last 
        'curve then the wire should be a closed one 
        If Math.Abs(cIZPoint.X * 1000 - cIZPoint2.X * 1000) < 0.001 Then
            If Math.Abs(cIZPoint.Y * 1000 - cIZPoint2.Y * 1000) < 0.001 Then
                If Math.Abs(cIZPoint.Z * 1000 - cIZPoint2.Z * 1000) < 0.001 Then
                    bIsClosed = True
                End If
            End If
        End If

        Return bIsClosed

    End Function

    Private Function CalcWirePlaneMatrix() As interop.ICApiIronCAD.IZMathMatrix

        Dim dNormalX, dNormalY, dNormalZ As Double
        Dim dDistBetweenEvaluations As Double
        Dim dWireLen As Double
        Dim cIZWire As interop.ICApiIronCAD.IZWire
        Dim cIZMathUtility As interop.ICApiIronCAD.IZMathUtility
        Dim cIZPoint1, cIZPoint2, cIZPoint3 As interop.ICApiIronCAD.IZMathPoint
        Dim vecX As interop.ICApiIronCAD.IZMathVector
        Dim cIZPosFirstD As interop.ICApiIronCAD.IZMathVector
        Dim cIZPosSecD As interop.ICApiIronCAD.IZMathVector

        cIZWire = Me.m_cIZWireElement

        ' Get the XYZ coordinates of 3 points from the WIRE : P1, P2, P3
        ' where P2 and P3 MUST be separated from P1
        ' P2 and P3 must not compromised against P1...
        cIZWire.GetLength(dWireLen)

        ' Samples three points: 0, L/2 and L on an open wire, or 0, L/3 and 2L/3 on a closed
        ' wire, where L would coincide with 0.
        dDistBetweenEvaluations = dWireLen / 2
        If IsWireClosed() = True Then
            dDistBetweenEvaluations = dWireLen / 3
        End If
        Dim dDist As Double = 0
        cIZPoint1 = Nothing
        cIZPoint2 = Nothing
        cIZPoint3 = Nothing
        cIZPosFirstD = Nothing
        cIZPosSecD = Nothing
        EvaluateCurveWire(dDist, cIZPoint1, cIZPosFirstD, cIZPosSecD)
        dDist = dDist + dDistBetweenEvaluations
        EvaluateCurveWire(dDist, cIZPoint2, cIZPosFirstD, cIZPosSecD)
        dDist = dDist + dDistBetweenEvaluations
        EvaluateCurveWire(dDist, cIZPoint3, cIZPosFirstD, cIZPosSecD)

        ' Cross product of (P1 - P2) and (P1 - P3). For P1 (0,0,0), P2 (1,0,0) and P3 (0,1,0)
        ' this gives (0,0,1). Collinear points give a zero vector.
        dNormalX = (cIZPoint1.Y - cIZPoint2.Y) * (cIZPoint1.Z - cIZPoint3.Z) - (cIZPoint1.Z - cIZPoint2.Z) * (cIZPoint1.Y - cIZPoint3.Y)
        dNormalY = (cIZPoint1.Z - cIZPoint2.Z) * (cIZPoint1.X - cIZPoint3.X) - (cIZPoint1.X - cIZPoint2.X) * (cIZPoint1.Z - cIZPoint3.Z)
        dNormalZ = (cIZPoint1.X - cIZPoint2.X) * (cIZPoint1.Y - cIZPoint3.Y) - (cIZPoint1.Y - cIZPoint2.Y) * (cIZPoint1.X - cIZPoint3.X)

        cIZMathUtility = Me.m_cIZBaseApp

        ' Create an translation MathMatrix to define the new working plane matrix
        ' Get the origin point and a vector pointing up.

        Dim dArrCoords(2) As Double
        Dim cZPoint As interop.ICApiIronCAD.IZMathPoint
        Dim cIZDirNormal As interop.ICApiIronCAD.IZMathVector

        cZPoint = cIZMathUtility.CreateMathPoint(dArrCoords)
        ' The vector built here is +Z, despite its name, and the matrix turns it onto the
        ' computed normal around the origin.
        dArrCoords(2) = 1
        vecX = cIZMathUtility.CreateMathVector(dArrCoords)

        'Set the x, y & z components of the normal computed using the 3 points
        dArrCoords(0) = dNormalX
        dArrCoords(1) = dNormalY
        dArrCoords(2) = dNormalZ

        cIZDirNormal = cIZMathUtility.CreateMathVector(dArrCoords)

        ' Get a IZMathMatrix that transforms the up vector to the normal
        Return cIZMathUtility.CreateMathMatrixTransformPointVectorTo(cZPoint, vecX, cZPoint, cIZDirNormal)

    End Function

    Private Function EvaluateCurveWire(ByVal dDistToEvaluate As Double, ByRef cIZPoint As interop.ICApiIronCAD.IZMathPoint, _
                                       ByRef cIZFirstDerivative As interop.ICApiIronCAD.IZMathVector, ByRef cIZSecondDerivative As interop.ICApiIronCAD.IZMathVector) As Boolean

        Dim iWireIndex As Integer
        Dim bReturn As Boolean
        Dim cIZEdgeCurve As interop.ICApiIronCAD.IZEdgeCurve
        Dim dDistanceBtwPoints As Double
        Dim dParametricStart As Double
        Dim dParametricEnd As Double
        Dim dDist As Double
        Dim dPrevParamStart As Double
        Dim dPrevParamEnd As Double
        Dim dPrevLength As Double

        bReturn = False

        Try

            cIZEdgeCurve = Nothing
            dParametricStart = 0
            dParametricEnd = 0
            dDistanceBtwPoints = 0
            dDist = 0

            'Determine the wire index to get in which one the wire start point & initial parameter are located
            For iIndex As Integer = m_iWiresCount - 1 To 0 Step -1

                m_cIZArrayWires.Get(iIndex, cIZEdgeCurve)
                cIZEdgeCurve.GetParameterRange(dParametricStart, dParametricEnd)
                cIZEdgeCurve.GetLength(dParametricStart, dParametricEnd, dDistanceBtwPoints)

                dDist = dDist + dDistanceBtwPoints
                If dDist > dDistToEvaluate Then
                    iWireIndex = iIndex
                    Exit For
                End If
            Next iIndex

            If Not cIZEdgeCurve Is Nothing Then

                ' Subtracts the lengths of the edges walked before the found one, turning the
                ' distance along the whole wire into a distance from the start of that edge.
                For iPrevIndex As Integer = m_iWiresCount - 1 To iWireIndex + 1 Step -1

                    Dim cIZEdgeCurvePrev As interop.ICApiIronCAD.IZEdgeCurve = Nothing

                    m_cIZArrayWires.Get(iPrevIndex, cIZEdgeCurvePrev)
                    cIZEdgeCurvePrev.GetParameterRange(dPrevParamStart, dPrevParamEnd)
                    cIZEdgeCurvePrev.GetLength(dPrevParamStart, dPrevParamEnd, dPrevLength)

                    dDistToEvaluate = dDistToEvaluate - dPrevLength

                Next

                ' Each edge's parameter is taken to grow in step with arc length, so a local
                ' distance is scaled linearly into the edge's parameter range. For example, an
                ' edge with range 0 to 2 and length 4, evaluated at local distance 1, gives
                ' parameter 0.5.
                Dim dLinRelationship As Double = (dParametricEnd - dParametricStart) / dDistanceBtwPoints
                Dim dParametric As Double = (dDistToEvaluate * dLinRelationship) + dParametricStart

                cIZEdgeCurve.Evaluate(dParametric, cIZPoint, cIZFirstDerivative, cIZSecondDerivative)

                bReturn = True

            End If

        Catch ex As Exception
            bReturn = False
        End Try

        Return bReturn
    End Function

    Private Sub AnalizeWires()

        Dim cIZWire As interop.ICApiIronCAD.IZWire
        Dim cIZEdgeCurve As interop.ICApiIronCAD.IZEdgeCurve
        Dim cIZPoint As interop.ICApiIronCAD.IZMathPoint
        Dim cIZFirstD As interop.ICApiIronCAD.IZMathVector
        Dim cIZSecondD As interop.ICApiIronCAD.IZMathVector
        Dim dParamStart As Double
        Dim dParamEnd As Double
        Dim dLengthRange As Double
        Dim dWireLen As Double

        dWireLen = 0

        cIZWire = m_cIZWireElement
        cIZWire.GetLength(dWireLen)
        ' Output only: lengths and coordinates are scaled by 1000 and written with
        ' Debug.Print, and no state is changed.
        dWireLen = dWireLen * 1000

        For iIndex As Integer = m_iWiresCount - 1 To 0 Step -1

            cIZEdgeCurve = Nothing
            m_cIZArrayWires.Get(iIndex, cIZEdgeCurve)

            dParamStart = 0
            dParamEnd = 0
            dLengthRange = 0
            cIZEdgeCurve.GetParameterRange(dParamStart, dParamEnd)
            cIZEdgeCurve.GetLength(dParamStart, dParamEnd, dLengthRange)

            dLengthRange = dLengthRange * 1000

            cIZPoint = Nothing
            cIZFirstD = Nothing
            cIZSecondD = Nothing
            cIZEdgeCurve.Evaluate(dParamStart, cIZPoint, cIZFirstD, cIZSecondD)

            Debug.Print("Len : " & dLengthRange & "   ParStart:  " & dParamStart & "   ParEnd:   " & dParamEnd)
            Debug.Print("StartX:  " & cIZPoint.X * 1000 & "    StartY:  " & cIZPoint.Y * 1000 & "    StartZ:  " & cIZPoint.Z * 1000)
            cIZEdgeCurve.Evaluate(dParamEnd, cIZPoint, cIZFirstD, cIZSecondD)
            Debug.Print("EndX:  " & cIZPoint.X * 1000 & "    EndY:  " & cIZPoint.Y * 1000 & "    EndZ:  " & cIZPoint.Z * 1000)
            Debug.Print("-")
            Debug.Print("DFirstX:  " & cIZFirstD.X & "    DFirstY:  " & cIZFirstD.Y & "    DFirstZ:  " & cIZFirstD.Z)
            Debug.Print("DFSecX:  " & cIZSecondD.X & "    DDFSecY:  " & cIZSecondD.Y & "    DDFSecZ:  " & cIZSecondD.Z)
            Debug.Print("")
            Debug.Print("")

        Next iIndex

    End Sub

    Private Function AngleBetween(ByVal cVec1 As interop.ICApiIronCAD.IZMathVector, ByVal cVec2 As interop.ICApiIronCAD.IZMathVector) As Double

        ' Returns the angle in ° between cVec1 and cVec2
        ' returns 0 if either vector is a zero-length vector
        If IsZeroWithinTolerance(cVec1.Length) = False And IsZeroWithinTolerance(cVec2.Length) = False Then
            Dim dCosAng As Double

            ' Rounding to 5 decimals keeps tiny floating-point drift from pushing the cosine
            ' past 1 or -1. For (1,0,0) and (0,1,0) the cosine is 0, giving 90.
            dCosAng = Math.Round(cVec2.Dot(cVec1) / (cVec2.Length * cVec1.Length), 5)
            If dCosAng > 1 Or dCosAng < -1 Then
                Return 0
            Else
                Return Math.Acos(dCosAng) * (180.0 / Math.PI)

            End If

        Else
            Return (0)
        End If

    End Function

    Private Function IsZeroWithinTolerance(ByRef Value As Double) As Boolean

        ' Values with an absolute size below 0.00001 count as zero.
        Return (Math.Abs(Value) < (0.00001))

    End Function

End Class
