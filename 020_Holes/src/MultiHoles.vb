' Drills matching holes into the parts that a ray cast from an existing hole crosses.
' generateMultiHoles finds the hole's global position and a reversed, rotated normal, and runs a
' ray test on the scene document. It then orders the hits so each part's two hits sit side by side
' and walks them in pairs, cutting either a through hole or a blind hole sized to the depth still
' left. addThroughHoleToPart and addBlindHoleToPart build a HoleSimple, place it at the hit point,
' turn it with getHoleRotation and set its move behaviour. The remaining helpers find tree shapes
' by id, convert units and measure distances in global page coordinates.
Imports interop.ICApiIronCAD

Module MultiHoles


    ''' <summary>
    ''' Returns False only when the hole's tree shape is not found or neither application object
    ''' yields the needed interface; otherwise True, even when the ray hits nothing. cParentMatrix
    ''' places the hole's part in its parent, iNumOfPart caps how many parts may be crossed, dDepth
    ''' is compared in the dialog unit chosen by iUOM, and the remaining parameters are passed
    ''' through to hole creation.
    ''' </summary>
    Public Function generateMultiHoles(ByVal cParentMatrix As ICAOCommon.ICMatrix4d,
                                         ByVal objHole As Object, ByVal iNumOfPart As Integer, ByVal dDiam As Double, ByVal dDepth As Double, ByVal bIsThroug As Boolean, ByVal strGas As String, ByVal bIsThread As Boolean, ByVal dPitchToll As Double, ByVal iTollID As Integer, ByVal iAngleBottom As Integer, ByVal strCallout As String, ByVal iUOM As Integer, ByVal iThreadPerInch As Integer) As Boolean

        Dim lNumFound As Long

        Dim objMathUtil As IZMathUtility
        Dim objRayPoint As ZMathPoint
        Dim objRayVector As ZMathVector
        Dim objTRC As ZRayTestContext
        Dim objRTR As IZRayTestResult
        Dim MD As Object
        Dim vecDir As ICAOCommon.ICVector4d
        Dim vecLoc As ICAOCommon.ICVector4d
        Dim j As Integer
        Dim lShapeId As Long, lTmpId As Long, lTmpShapeId As Long
        Dim bIdAlreadyUsed As Boolean
        Dim colThrough As Collection
        Dim shHolePart As Object
        Dim zOtherResult As IZRayTestResult
        Dim currentRayResult As IZRayTestResult
        Dim dNextDistance As Double
        Dim lhitID() As Long

        objTRC = New ZRayTestContext
        currentRayResult = Nothing
        vecDir = New ICAOCommon.ICVector4d
        vecLoc = New ICAOCommon.ICVector4d
        Dim vDimension(3) As Double

        Dim parentPart As Object
        Dim oMydoc As Object

        Dim parentTS As Object
        oMydoc = objHole.application.activepage
        ' parentPart is the tree shape holding objHole; its parent's instance shape (parentTS) is
        ' the part that already owns the hole, whose element id is later skipped.
        parentPart = Utils.XFormShapeToTreeShape(objHole.application.activePage.shape.ChildShapes, objHole)
        If (parentPart Is Nothing) Then Return False

        parentTS = parentPart.parent.instanceshape

        Dim dx As Double, dy As Double, dz As Double
        Dim dax As Double, day As Double, daz As Double, dangle As Double


        ' The axis and angle of cParentMatrix are read here for the first rotation of the normal
        ' further down.
        cParentMatrix.GetAxisAndAngle(dax, day, daz, dangle)
        Dim globalPointMatrix As ICAOCommon.ICMatrix4d
        globalPointMatrix = GetPositionMtrx(objHole)
        ' The hole's position matrix combined with the parent matrix (the hole's part into its
        ' parent) and the positions of the parents above, up to the scene, gives the ray start in
        ' global coordinates; upMatrix, those parents' positions, turns the ray direction the same
        ' way. dx, dy, dz are reused as pointStart for the depth distances.
        globalPointMatrix.MultiplySelfByMatrix(cParentMatrix)
        Dim upMatrix As New ICAOCommon.ICMatrix4d
        Dim obUp As Object = parentPart.parent.parent
        ' Climbs from the grandparent of the hole's tree shape, folding each level's position
        ' transform into upMatrix, and stops at the first instance shape whose SystemID is 0.
        Do While obUp.instanceshape.SystemID <> 0
            upMatrix.MultiplySelfByMatrix(GetPositionMtrx(obUp.instanceshape))
            obUp = obUp.parent
        Loop
        globalPointMatrix.MultiplySelfByMatrix(upMatrix)
        globalPointMatrix.GetTranslation(dx, dy, dz)

        ' On Error Resume Next lets a failing property read on either application object pass
        ' silently; when both fail, objMathUtil stays Nothing and the function returns False.
        On Error Resume Next
        objMathUtil = oMydoc.application.ZIronCADApp
        If objMathUtil Is Nothing Then
            objMathUtil = oMydoc.application.ZInovateApp
        End If
        If objMathUtil Is Nothing Then Return False
        On Error GoTo 0
        ' vDimension only seeds the point; X, Y and Z are then replaced with the page-unit
        ' position converted to millimetres, the unit in which hit points are read back later.
        vDimension(0) = dx : vDimension(1) = dy : vDimension(2) = dz
        objRayPoint = objMathUtil.CreateMathPoint(vDimension)
        objRayPoint.X = Utils.ConvertFromPageUnitToUnit(objHole.page, dx, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        objRayPoint.Y = Utils.ConvertFromPageUnitToUnit(objHole.page, dy, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        objRayPoint.Z = Utils.ConvertFromPageUnitToUnit(objHole.page, dz, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

        Dim dNx As Double, dNy As Double, dNz As Double
        ' The local hole normal is used twice: once to create the math vector, whose components
        ' are overwritten below, and once as vecDir, which receives the two rotations.
        objHole.GetNormal(dNx, dNy, dNz)
        vDimension(0) = dNx : vDimension(1) = dNy : vDimension(2) = dNz
        objRayVector = objMathUtil.CreateMathVector(vDimension)

        vecDir.SetPosition(dNx, dNy, dNz)

        vecLoc.SetPosition(dax, day, daz)
        vecDir.RotateAboutArbitraryAxis(vecLoc, dangle)
        ' The second rotation uses the axis and angle of upMatrix, the accumulated positions of
        ' the parents above, in the same order as the position matrix was built.
        upMatrix.GetAxisAndAngle(dax, day, daz, dangle)
        vecLoc.SetPosition(dax, day, daz)
        vecDir.RotateAboutArbitraryAxis(vecLoc, dangle)
        ' The ray runs opposite to the hole normal after that normal has been rotated by the
        ' parent matrix's axis and angle, then by those of the parents above.
        objRayVector.X = vecDir.X * -1
        objRayVector.Y = vecDir.Y * -1
        objRayVector.Z = vecDir.Z * -1

        On Error Resume Next
        Dim zIronApp2 As IZBaseApp
        ' Same fallback between the two application objects as above, this time to reach the
        ' active scene document.
        zIronApp2 = oMydoc.application.ZIronCADApp
        If zIronApp2 Is Nothing Then
            zIronApp2 = oMydoc.application.ZInovateApp
        End If
        If zIronApp2 Is Nothing Then Return False
        On Error GoTo 0
        Dim zDoc As IZSceneDoc
        Dim zUtil As IZSceneDocUtility
        zDoc = zIronApp2.ActiveDoc
        ' The same document object is used through IZSceneDocUtility, which provides RayTest.
        zUtil = zDoc

        objTRC.RayDirection = objRayVector
        objTRC.RayPoint = objRayPoint
        objTRC.RayRadius = 0.001
        objTRC.RayTestRequestTypes = 22
        ' The cap counts hits: each crossed part yields an entry and an exit hit for the pairing
        ' below, two a part.
        objTRC.MaxHitNumber = iNumOfPart * 2

        Dim arrayOfRayResult As IZArray
        arrayOfRayResult = zUtil.RayTest(objTRC)
        ' When RayTest returns Nothing, no holes are made and the function still returns True.
        If Not arrayOfRayResult Is Nothing Then
            arrayOfRayResult.Count(lNumFound)
            Dim pointStart As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
            Dim pointHit As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
            zOtherResult = Nothing
            Dim startElement As IZElement
            ' startID is the element id of the hole's own part; its hits are skipped so that part
            ' gets no extra hole.
            startElement = Utils.XformShapeToIZElement(parentTS)
            Dim startID As Long = startElement.Id
            ' lhitID has lNumFound + 1 zeroed slots, so any 1-based position in colThrough (at
            ' most lNumFound) fits as an index when a through hole is recorded.
            ReDim lhitID(lNumFound)

            ' pointStart stays in page units, like the points from getGlobalHitPoint; distances
            ' between them are converted to the dialog unit only afterwards.
            pointStart.X = dx
            pointStart.Y = dy
            pointStart.Z = dz

            colThrough = New Collection

            ' Only prints each hit to the debug output; it changes no state that the later loops
            ' read.
            For lShapeId = 0 To lNumFound - 1
                arrayOfRayResult.Get(lShapeId, currentRayResult)
                If Not currentRayResult Is Nothing Then
                    Debug.Print("X :" & currentRayResult.HitPoint.X * 1000 & "   Y:" & currentRayResult.HitPoint.Y * 1000 & "   Z:" & currentRayResult.HitPoint.Z * 1000 & "    " & currentRayResult.HitElement.Name)
                End If
            Next

            ' Groups hits by element: the first hit on an element not yet in colThrough is
            ' appended together with every later hit on the same element. Hits A1, B1, A2, B2
            ' become A1, A2, B1, B2, so odd positions hold an entry and the next position its
            ' exit. The Step 2 walk below relies on each element giving exactly two hits.
            For j = 0 To lNumFound - 1
                arrayOfRayResult.Get(j, currentRayResult)
                lTmpShapeId = currentRayResult.HitElement.Id
                bIdAlreadyUsed = False
                ' colThrough is a 1-based Collection, scanned linearly for the element id.
                For lTmpId = 1 To colThrough.Count
                    objRTR = colThrough(lTmpId)
                    If (objRTR.HitElement.Id = lTmpShapeId) Then
                        bIdAlreadyUsed = True
                        Exit For
                    End If
                Next

                If (Not bIdAlreadyUsed) Then
                    Debug.Print(currentRayResult.HitElement.Name & vbTab & currentRayResult.HitPoint.X * 1000 & vbTab & currentRayResult.HitPoint.Y * 1000 & vbTab & currentRayResult.HitPoint.Z * 1000 & vbTab & vbTab & currentRayResult.NormalDirection.X & vbTab & currentRayResult.NormalDirection.Y & vbTab & currentRayResult.NormalDirection.Z)
                    colThrough.Add(currentRayResult)
                    For lShapeId = j + 1 To lNumFound - 1
                        arrayOfRayResult.Get(lShapeId, currentRayResult)
                        If (currentRayResult.HitElement.Id = lTmpShapeId) Then
                            Debug.Print(currentRayResult.HitElement.Name & vbTab & currentRayResult.HitPoint.X * 1000 & vbTab & currentRayResult.HitPoint.Y * 1000 & vbTab & currentRayResult.HitPoint.Z * 1000 & vbTab & vbTab & currentRayResult.NormalDirection.X & vbTab & currentRayResult.NormalDirection.Y & vbTab & currentRayResult.NormalDirection.Z)
                            colThrough.Add(currentRayResult)
                        End If
                    Next
                End If
            Next
            ' Visits the entry hit of each pair. For a through hole every new part gets one hole
            ' along the hit normal. For a blind hole MD is the entry distance from the ray start;
            ' a part is cut only when entered before dDepth. Example with dDepth 30: part entered
            ' at 10 and left at 25 gets a 15-deep hole with bottom angle 0, and the walk goes on;
            ' the next part entered at 25 and left at 40 gets 30 − 25 = 5 with iAngleBottom, and
            ' the walk stops.
            For lShapeId = 1 To colThrough.Count Step 2
                currentRayResult = colThrough(lShapeId)
                If Not currentRayResult Is Nothing Then

                    If Not (currentRayResult.HitElement.Id = startID) Then
                        bIdAlreadyUsed = False
                        ' Skips parts already recorded in lhitID; only the through branch records
                        ' ids.
                        For lTmpId = 0 To lhitID.Length - 1
                            If lhitID(lTmpId) = currentRayResult.HitElement.Id Then
                                bIdAlreadyUsed = True
                                Exit For
                            End If
                        Next
                        If (Not bIdAlreadyUsed) Then
                            ' The ray result's element id is matched against the TSID of tree
                            ' shapes on the page, and parentTS is reassigned to that part's
                            ' instance shape.
                            shHolePart = GetTreeShapeUsingID(oMydoc, currentRayResult.HitElement.Id)
                            parentTS = shHolePart.InstanceShape
                            If (bIsThroug) Then
                                addThroughHoleToPart(parentTS, objHole, currentRayResult.HitPoint, currentRayResult.NormalDirection, dDiam, strGas, bIsThread, dPitchToll, iTollID, iAngleBottom, strCallout, iUOM, iThreadPerInch)
                                lhitID(lShapeId) = currentRayResult.HitElement.Id
                            Else
                                Dim dCx As Double, dCy As Double, dCz As Double
                                getGlobalHitPoint(oMydoc, currentRayResult, dCx, dCy, dCz)
                                pointHit.X = dCx
                                pointHit.Y = dCy
                                pointHit.Z = dCz
                                MD = Utils.ConvertFromPageUnitToUnit(objHole.page, GetPointDistance(pointStart, pointHit), DialogUnit(iUOM))
                                If (MD < dDepth) Then
                                    ' The exit hit must exist at the next position; when the entry
                                    ' is the last entry in colThrough, no hole is cut in that
                                    ' part.
                                    If (lShapeId < colThrough.Count) Then
                                        zOtherResult = colThrough(lShapeId + 1)
                                        getGlobalHitPoint(oMydoc, zOtherResult, dCx, dCy, dCz)
                                        pointHit.X = dCx
                                        pointHit.Y = dCy
                                        pointHit.Z = dCz
                                        dNextDistance = Utils.ConvertFromPageUnitToUnit(objHole.page, GetPointDistance(pointStart, pointHit), DialogUnit(iUOM))
                                        If (dNextDistance > dDepth) Then
                                            addBlindHoleToPart(parentTS, objHole, currentRayResult.HitPoint, currentRayResult.NormalDirection, dDiam, dDepth - MD, strGas, bIsThread, dPitchToll, iTollID, iAngleBottom, strCallout, iUOM, iThreadPerInch)
                                            Exit For
                                        Else
                                            addBlindHoleToPart(parentTS, objHole, currentRayResult.HitPoint, currentRayResult.NormalDirection, dDiam, dNextDistance - MD, strGas, bIsThread, dPitchToll, iTollID, 0, strCallout, iUOM, iThreadPerInch)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' colThrough is cleared once all pairs have been processed.
            colThrough.Clear()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds a blind HoleSimple of length dlen (used for both Depth and ThreadDepth) in objPart,
    ''' positions it at the hit point converted from millimetres to page units, turns it so its axis
    ''' follows cIZDir, then sets its move behaviour. Position is applied before rotation.
    ''' </summary>
    Private Sub addBlindHoleToPart(ByVal objPart As Object, ByVal objHole As Object, ByVal cIZPoint As ZMathPoint, ByVal cIZDir As ZMathVector, ByVal dDiam As Double, ByVal dlen As Double, ByVal strGas As String, ByVal bIsThread As Boolean, ByVal dPitchToll As Double, ByVal iTollID As Integer, ByVal iAngleBottom As Integer, ByVal strCallout As String, ByVal iUOM As Integer, ByVal iThreadPerInch As Integer)
        Dim hole As New HoleSimple
        Dim newHole As Object, dRX As Double, dRY As Double, dRZ As Double, dAngle As Double
        Dim dx As Double, dy As Double, dz As Double
        Dim unUtilPart As ICAOCommon.UnitUtils
        ' A non-empty strGas selects the GAS type and becomes the code; otherwise the code is the
        ' diameter text with a comma turned into a dot, so 6,5 in a comma-decimal culture gives
        ' "6.5".
        If (strGas <> "") Then
            hole.isTypeGAS = True
            hole.GASValue = strGas
            hole.Code = strGas
        Else
            hole.Code = dDiam.ToString.Replace(",", ".").Trim
        End If

        ' iUOM 0 means metric; any other value marks the hole imperial, matching DialogUnit.
        If (iUOM = 0) Then
            hole.IsImperial = False
        Else
            hole.IsImperial = True
        End If
        hole.ThreadPerInch = iThreadPerInch
        hole.isThrough = False
        hole.Depth = dlen
        hole.ThreadDepth = dlen
        hole.BottomAngle = iAngleBottom

        ' dPitchToll has two meanings: the thread pitch when threaded, otherwise the diameter
        ' tolerance paired with iTollID. A callout is set only for threads with non-empty
        ' strCallout.
        If bIsThread Then
            hole.isThread = True
            hole.ThreadPitch = dPitchToll
            If (strCallout <> "") Then
                hole.isCallout = True
                hole.Callout = strCallout
            Else
                hole.Callout = ""
            End If
        Else
            hole.HToll = dPitchToll
            hole.TollID = iTollID
        End If
        hole.Diameter = dDiam
        ' The hole is created first and only then moved and turned, so CreateInPart sees the shape
        ' with the default placement.
        newHole = hole.CreateInPart(objPart)
        unUtilPart = New ICAOCommon.UnitUtils
        ' Ray hit points are in millimetres while shape positions take page units, hence the
        ' conversion on each axis.
        dx = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dy = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dz = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

        Utils.SetShapePosition(newHole, dx, dy, dz)
        getHoleRotation(objPart.page, cIZPoint, cIZDir, dRX, dRY, dRZ, dAngle)
        Utils.SetShapeRotation(newHole, dRX, dRY, dRZ, dAngle)

        SetHoleMoveBehavior(newHole)

    End Sub

    ''' <summary>
    ''' Same construction as addBlindHoleToPart but marked through, with a depth equal to the part's
    ''' size along the hit normal; after placing, it updates the hole, the first shape of the part's
    ''' history component and the page before setting the move behaviour.
    ''' </summary>
    Private Sub addThroughHoleToPart(ByVal objPart As Object, ByVal objHole As Object, ByVal cIZPoint As ZMathPoint, ByVal cIZDir As ZMathVector, ByVal dDiam As Double, ByVal strGas As String, ByVal bIsThread As Boolean, ByVal dPitchToll As Double, ByVal iTollID As Integer, ByVal iAngleBottom As Integer, ByVal strCallout As String, ByVal iuom As Integer, ByVal ithreadperinch As Integer)
        Dim hole As New HoleSimple
        Dim objNewHole As Object, drx As Double, dry As Double, drz As Double, daxisangle As Double
        Dim dx As Double, dy As Double, dz As Double
        Dim unUtilPart As ICAOCommon.UnitUtils
        '---create the hole specifing all parameters
        If (strGas <> "") Then
            hole.isTypeGAS = True
            hole.GASValue = strGas
            hole.Code = strGas
        Else
            hole.Code = dDiam.ToString.Replace(",", ".").Trim
        End If
        If (iuom = 0) Then
            hole.IsImperial = False
        Else
            hole.IsImperial = True
        End If
        hole.ThreadPerInch = ithreadperinch
        hole.isThrough = True
        ' getValueOfThrough returns a part size in page units, which is converted to the dialog
        ' unit selected by iuom, the unit the hole's other sizes use.
        hole.Depth = Utils.ConvertFromPageUnitToUnit(objPart.Page, getValueOfThrough(objPart, cIZDir.X, cIZDir.Y, cIZDir.Z), DialogUnit(iuom))
        hole.ThreadDepth = hole.Depth
        If bIsThread Then
            hole.isThread = True
            hole.ThreadPitch = dPitchToll
            If (strCallout <> "") Then
                hole.isCallout = True
                hole.Callout = strCallout
            Else
                hole.Callout = ""
            End If
        Else
            hole.HToll = dPitchToll
            hole.TollID = iTollID
        End If
        hole.Diameter = dDiam
        objNewHole = hole.CreateInPart(objPart)
        unUtilPart = New ICAOCommon.UnitUtils
        dx = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dy = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dz = unUtilPart.ConvertUnits(objPart.Page, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

        Utils.SetShapePosition(objNewHole, dx, dy, dz)
        getHoleRotation(objPart.Page, cIZPoint, cIZDir, drx, dry, drz, daxisangle)
        Utils.SetShapeRotation(objNewHole, drx, dry, drz, daxisangle)
        objNewHole.update()
        ' Refreshes the first shape of the part's history component after the new hole is
        ' positioned, then the whole page.
        objPart.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1).Update()
        objPart.Page.Update()
        SetHoleMoveBehavior(objNewHole)
    End Sub

    ''' <summary>
    ''' Finds the rotation that carries the local Z direction at the origin onto cIZDir at the hit
    ''' point, and returns it as an axis and angle. Only the rotation is read back, so the
    ''' translation in cZMatrix is not used by callers.
    ''' </summary>
    Private Sub getHoleRotation(ByVal objPage As Object, ByVal cIZPoint As ZMathPoint, ByVal cIZDir As ZMathVector, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)
        Dim cZMatrix As ICAOCommon.ICMatrix4d
        Dim vecPoint1 As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim vecPoint2 As ICAOCommon.ICVector4d
        Dim vecOrigine As ICAOCommon.ICVector4d = New ICAOCommon.ICVector4d
        Dim vecDir As ICAOCommon.ICVector4d

        vecDir = New ICAOCommon.ICVector4d
        vecPoint2 = New ICAOCommon.ICVector4d
        Dim unUtilPart As ICAOCommon.UnitUtils
        Dim dx As Double, dy As Double, dz As Double
        unUtilPart = New ICAOCommon.UnitUtils
        ' The hit point arrives in millimetres and is converted to page units, the same units used
        ' when placing the hole.
        dx = unUtilPart.ConvertUnits(objPage, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dy = unUtilPart.ConvertUnits(objPage, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dz = unUtilPart.ConvertUnits(objPage, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        vecPoint1.SetPosition(0, 0, 1)
        vecOrigine.SetPosition(0, 0, 0)
        vecDir.SetPosition(cIZDir.X, cIZDir.Y, cIZDir.Z)
        vecPoint2.SetPosition(dx, dy, dz)

        cZMatrix = New ICAOCommon.ICMatrix4d
        cZMatrix.SetRotationFromPtAndVecToPtAndVec(vecOrigine, vecPoint1, vecPoint2, vecDir)
        cZMatrix.GetAxisAndAngle(drx, dry, drz, dRangle)

    End Sub

    ''' <summary>
    ''' Starts from the shape's PositionTransform and is meant to fold in the parents'
    ''' sizebox-to-parent transforms.
    ''' </summary>
    Private Function GetGlobalMtrxOfShape(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        Dim ocShape As New ICAOCommon.ICShape
        Dim osUtil As New ICAOCommon.SceneUtils
        Dim objParent As Object
        ocShape.Shape = shape

        Dim matrixGlobal As ICAOCommon.ICMatrix4d = ocShape.PositionTransform

        objParent = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)

        If objParent Is Nothing Then
            Dim tempTM As ICAOCommon.ICMatrix4d
            Dim ob As Object
            ob = objParent
            Do
                ocShape.Shape = ob.parent.instanceshape
                tempTM = ocShape.SizeboxToParentTransform
                matrixGlobal.MultiplySelfByMatrix(tempTM)
            Loop While ob.instanceshape.SystemID <> 0
        End If
        Return matrixGlobal

    End Function
    ''' <summary>
    ''' Wraps the shape in an ICShape only to read its anchor transform.
    ''' </summary>
    Private Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        Dim ocShape As New ICAOCommon.ICShape
        ocShape.Shape = shape
        Return ocShape.AnchorTransform
    End Function

    ''' <summary>
    ''' Wraps the shape in an ICShape to read its position transform; generateMultiHoles uses it for
    ''' the hole and for each parent level above it.
    ''' </summary>
    Private Function GetPositionMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        Dim ocShape As New ICAOCommon.ICShape
        ocShape.Shape = shape
        Return ocShape.PositionTransform
    End Function

    ''' <summary>
    ''' Multiplies the shape's position transform by the sizebox-to-parent transform of each level
    ''' while climbing the tree until an instance shape has SystemID 0, then returns the
    ''' translation. When no tree shape is found the outputs are left untouched; errors during the
    ''' climb are swallowed and the partial matrix is used.
    ''' </summary>
    Private Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim ocShape As New ICAOCommon.ICShape
        Dim osUtil As New ICAOCommon.SceneUtils
        Dim objParent As Object
        objParent = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)
        If objParent IsNot Nothing Then
            Dim tempTM As ICAOCommon.ICMatrix4d
            Dim ob As Object
            ob = objParent
            ocShape.Shape = shape
            Dim matrixGlobal As ICAOCommon.ICMatrix4d = ocShape.PositionTransform
            Try
                Do
                    ' When the start already sits at the top level, ocShape still points at the
                    ' shape itself, so its own sizebox transform is applied once before the loop
                    ' ends.
                    If (ob.instanceshape.SystemID <> 0) Then
                        ob = ob.parent
                        ocShape.Shape = ob.instanceshape
                    End If

                    tempTM = ocShape.SizeboxToParentTransform
                    matrixGlobal.MultiplySelfByMatrix(tempTM)
                Loop While (ob.instanceshape.SystemID <> 0)
            Catch ex As Exception

            End Try
            matrixGlobal.GetTranslation(dx, dy, dz)
            ocShape = Nothing
            osUtil = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same climb as GetShapeGlobalPosition, but it starts from the anchor transform, returns axis
    ''' and angle, and lets errors propagate.
    ''' </summary>
    Private Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)
        Dim ocShape As New ICAOCommon.ICShape
        Dim osUtil As New ICAOCommon.SceneUtils
        Dim objParent As Object
        objParent = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)
        If objParent IsNot Nothing Then
            Dim tempTM As ICAOCommon.ICMatrix4d
            Dim ob As Object
            ocShape.Shape = shape
            Dim matrixGlobal As ICAOCommon.ICMatrix4d = ocShape.AnchorTransform
            ob = objParent
            Do
                If (ob.instanceshape.SystemID <> 0) Then
                    ob = ob.parent
                    ocShape.Shape = ob.instanceshape
                End If

                tempTM = ocShape.SizeboxToParentTransform
                matrixGlobal.MultiplySelfByMatrix(tempTM)
            Loop While (ob.instanceshape.SystemID <> 0)
            matrixGlobal.GetAxisAndAngle(drx, dry, drz, dRangle)
            ocShape = Nothing
            osUtil = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Searches the active page's tree for the shape whose TSID equals lId.
    ''' </summary>
    Private Function GetTreeShapeUsingID(ByVal objPage As Object, ByVal lId As Long) As Object
        Return findTShapeInScene(objPage.shape.ChildShapes, lId)

    End Function
    ''' <summary>
    ''' Depth-first search by TSID that descends only into group shapes and stops at the first
    ''' match. It returns Nothing when pChildShapes is Nothing or no shape matches. Item indexes are
    ''' 1-based.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lId As Long) As Object
        Dim result As Object
        result = Nothing
        If (Not pChildShapes Is Nothing) Then
            Dim index As Long

            For index = 1 To pChildShapes.Count
                If pChildShapes.Item(index).TSID = lId Then
                    result = pChildShapes.Item(index)
                    Exit For
                ElseIf result IsNot Nothing Then
                    Exit For
                ElseIf pChildShapes.Item(index).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    result = findTShapeInScene(pChildShapes.Item(index).ChildShapes, lId)
                End If
                If result IsNot Nothing Then Exit For

            Next index
        End If
        Return result
    End Function

    ''' <summary>
    ''' Euclidean distance in the inputs' own units; (0,0,0) to (3,4,0) gives 5.
    ''' </summary>
    Private Function GetPointDistance(ByVal cPointOne As ICAOCommon.ICVector4d, ByVal cPointTwo As ICAOCommon.ICVector4d) As Double
        Dim dblDeltaX As Double
        Dim dblDeltaY As Double
        Dim dblDeltaZ As Double
        dblDeltaX = (cPointOne.X - cPointTwo.X)
        dblDeltaY = (cPointOne.Y - cPointTwo.Y)
        dblDeltaZ = (cPointOne.Z - cPointTwo.Z)
        GetPointDistance = System.Math.Sqrt((System.Math.Pow(dblDeltaX, 2) + System.Math.Pow(dblDeltaY, 2) + System.Math.Pow(dblDeltaZ, 2)))
    End Function

    ''' <summary>The dialog's unit of sizes: millimetres for iUOM 0, inches for any other value.</summary>
    Private Function DialogUnit(ByVal iUOM As Integer) As ICAOCommon.UnitUtils.ICUnit
        Return If(iUOM = 0, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_INCHES)
    End Function

    ''' <summary>
    ''' Chooses the part size along a direction. A component above 0.999 in magnitude selects that
    ''' axis's size outright. Otherwise the result is the largest size among axes whose component
    ''' exceeds 0.1. Example: direction (0.7, 0.7, 0.14) with sizes 10, 20, 5 takes 10, then 20, and
    ''' keeps 20 because 5 &lt; 20. It returns 0 only when no component exceeds 0.1.
    ''' </summary>
    Private Function getValueOfThrough(ByVal objPart As Object, ByVal dblX As Double, ByVal dblY As Double, ByVal dblz As Double) As Double
        Dim dSX As Double, dSY As Double, dSZ As Double
        Utils.GetSizeDim(objPart, dSX, dSY, dSZ)

        Dim dblReturn As Double = 0.0
        If System.Math.Abs(dblX) > 0.999 Then
            dblReturn = dSX
        ElseIf System.Math.Abs(dblY) > 0.999 Then
            dblReturn = dSY
        ElseIf System.Math.Abs(dblz) > 0.999 Then
            dblReturn = dSZ
        Else
            If ((System.Math.Abs(dblX) > 0.1) And (dSX >= dblReturn)) Then
                dblReturn = dSX
            End If
            If ((System.Math.Abs(dblY) > 0.1) And (dSY >= dblReturn)) Then
                dblReturn = dSY
            End If
            If ((System.Math.Abs(dblz) > 0.1) And (dSZ >= dblReturn)) Then
                dblReturn = dSZ
            End If
        End If
        Return dblReturn

    End Function

    ''' <summary>
    ''' Reuses the shape's first UI behaviour component or adds one when none exists, then sets its
    ''' move-control variable.
    ''' </summary>
    Private Sub SetHoleMoveBehavior(ByVal objShape As Object)
        Dim fmrule As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            fmrule = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Add
        Else
            fmrule = objShape.Components(DordaTra.EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        fmrule.Variable(DordaTra.EyeBehaviorComponentVariables.triMoveControl).Value = 4
        ' The two shifts cancel, leaving the hole where SetShapePosition placed it.
        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)

    End Sub

    ''' <summary>
    ''' Turns a ray hit into global page-unit coordinates. The hit point is converted from
    ''' millimetres to page units and combined with the rotation of the hit part's sizebox-to-parent
    ''' transform. That transform is applied, and the loop then applies each parent level's
    ''' transform until it reaches SystemID 0, returning the translation. Errors during the climb
    ''' are swallowed.
    ''' </summary>
    Private Sub getGlobalHitPoint(ByVal objPage As Object, ByVal cZrayResult As IZRayTestResult, ByRef dGx As Double, ByRef dGy As Double, ByRef dGz As Double)
        Dim tmpTS As Object, objPart As Object
        Dim leveler As Object
        Dim ladingMT As ICAOCommon.ICMatrix4d, leverTM As ICAOCommon.ICMatrix4d
        Dim hitTM As ICAOCommon.ICMatrix4d, parentTM As ICAOCommon.ICMatrix4d
        Dim unUtil As ICAOCommon.UnitUtils
        Dim dLx As Double, dLy As Double, dLz As Double
        Dim dRx As Double, dRy As Double, dRz As Double
        Dim dAngle As Double
        Dim vAxis As ICAOCommon.ICVector4d
        Dim sceneUtil As ICAOCommon.SceneUtils
        Dim cItrf As ICAOCommon.ICTransform
        Dim ocShape2 As ICAOCommon.ICShape

        ' The part is found by matching the hit element's id against tree-shape TSIDs, the same
        ' lookup generateMultiHoles uses.
        tmpTS = GetTreeShapeUsingID(objPage, cZrayResult.HitElement.Id)
        objPart = tmpTS.instanceshape

        unUtil = New ICAOCommon.UnitUtils
        dLx = unUtil.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dLy = unUtil.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dLz = unUtil.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)

        cItrf = New ICAOCommon.ICTransform
        cItrf.SetPosition(dLx, dLy, dLz)


        Dim sourceFM As ICAOCommon.ICShape
        sourceFM = New ICAOCommon.ICShape
        sourceFM.Shape = objPart
        leverTM = sourceFM.SizeboxToParentTransform
        ' Multiplying a new matrix by leverTM just copies that transform's rotation out so its
        ' axis and angle can seed hitTM.
        ladingMT = New ICAOCommon.ICMatrix4d
        ladingMT.MultiplySelfByMatrix(leverTM)
        ladingMT.GetAxisAndAngle(dRx, dRy, dRz, dAngle)

        sceneUtil = New ICAOCommon.SceneUtils
        vAxis = New ICAOCommon.ICVector4d
        hitTM = New ICAOCommon.ICMatrix4d
        vAxis.X = dRx : vAxis.Y = dRy : vAxis.Z = dRz

        ' The rotation is set first and the translation to the hit point second, so hitTM holds
        ' both before the parent transforms are applied.
        hitTM.SetRotationAboutArbitraryAxis(vAxis, dAngle, True)
        hitTM.SetTranslation(dLx, dLy, dLz, False)
        ocShape2 = New ICAOCommon.ICShape
        ocShape2.Shape = objPart
        parentTM = ocShape2.SizeboxToParentTransform
        hitTM.MultiplySelfByMatrix(parentTM)

        ' find the highest parent in the current part    
        leveler = tmpTS
        Try
            Do
                If leveler.instanceshape.SystemID <> 0 Then
                    leveler = leveler.parent ' Jump to the parent...
                    ocShape2.Shape = leveler.instanceshape  'Re-set the object for the Parent 
                End If
                parentTM = ocShape2.SizeboxToParentTransform
                hitTM.MultiplySelfByMatrix(parentTM)
            Loop While leveler.instanceshape.SystemID <> 0
        Catch Ex As Exception
        End Try

        ' The result is in page units, matching pointStart in generateMultiHoles, so the two can
        ' be subtracted directly.
        hitTM.GetTranslation(dGx, dGy, dGz)
    End Sub
End Module
