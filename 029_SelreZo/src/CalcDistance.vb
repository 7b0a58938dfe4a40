' Measures distances along rays cast through the active IronCAD scene document. calcDistance
' starts a wide ray at a part's world position, pointing along its normal, and returns the
' shortest qualifying distance to another element. calcPointDistance starts a thin ray at a given
' point and returns the longest distance to hits on one element whose surface normal matches a
' given direction. Both convert their start point to millimetres for RayTest, then bring each hit
' back to page units through getGlobalHitPoint. That routine finds the hit shape in the page tree
' with GetTreeShapeUsingID and walks its parent transforms, the same walk that
' GetShapeGlobalPosition and GetShapeGlobalRotation use for the part itself.
Imports GARSAVIKMain
Imports DordaTra
Imports interop.ICApiIronCAD
Imports ICAOCommon
Module CalcDistance

    ''' <summary>
    ''' Returns -1 when no application object can be reached or RayTest returns Nothing, 0 when no
    ''' hit passes the filters below, and otherwise the smallest hit distance in page units. objPart
    ''' is late bound and must expose Page, GetNormal, components and the application chain used
    ''' here.
    ''' </summary>
    Public Function calcDistance(ByVal objPart As Object) As Double

        Dim oRayTestContext As New interop.ICApiIronCAD.ZRayTestContext
        Dim oResult As interop.ICApiIronCAD.IZRayTestResult = Nothing
        Dim oMathUtil As interop.ICApiIronCAD.IZMathUtility = Nothing
        Dim oDirection As New ICAOCommon.ICVector4d

        ' The function-name assignment sets the default result, so the early Exit Function below
        ' leaves it at -1.
        calcDistance = -1

        Dim oParentPart As interop.ICApiIronCAD.IZElement
        ' The part's scene element is kept so that hits on the part itself can be told apart by Id
        ' in the hit loop.
        oParentPart = XformShapeToIZElement(objPart)

        Dim toblocksticban As Object
        Dim toblocksticfikserthull As Object


        Dim dxglobal As Double
        Dim dyglobal As Double
        Dim dzglobal As Double


        Dim dRGX As Double
        Dim dRGY As Double
        Dim dRGZ As Double

        Dim dRAngle As Double

        Dim doc As interop.ICApiIronCAD.IZSceneDocUtility
        Dim oMtxLocalToGlobal As ICAOCommon.ICMatrix4d
        Dim oMtxToGlobal As ICAOCommon.ICMatrix4d
        Dim oMtxHitGlobal As ICAOCommon.ICMatrix4d

        Dim oRayTestEntityResult As interop.ICApiIronCAD.IZRayTestEntityResult

        Dim point As interop.ICApiIronCAD.ZMathPoint
        Dim vector As interop.ICApiIronCAD.ZMathVector
        Dim vect(3) As Double

        Dim dGlobalVectorX As Double
        Dim dGlobalVectorY As Double
        Dim dGlobalVectorZ As Double


        ' This position is in page units and serves twice: as the ray origin and as the reference
        ' point for the hit direction test.
        GetShapeGlobalPosition(objPart, dxglobal, dyglobal, dzglobal)
        GetShapeGlobalRotation(objPart, dRGX, dRGY, dRGZ, dRAngle)

        Dim oCurrentZApp As IZBaseApp
        oCurrentZApp = Nothing

        Try
            ' The IronCAD application is tried first. If reading that property throws, the Inovate
            ' application is tried instead, and an exception from that fallback is not caught
            ' here.
            oCurrentZApp = objPart.Page.Application.ZIronCADApp

        Catch exp As Exception
            If oCurrentZApp Is Nothing Then
                oCurrentZApp = objPart.Page.Application.ZInovateApp
            End If
        End Try

        If oCurrentZApp Is Nothing Then
            Exit Function
        End If

        ' The application object is reused as the math utility, so it must also implement
        ' IZMathUtility for this assignment to succeed.
        oMathUtil = oCurrentZApp
        doc = oCurrentZApp.ActiveDoc

        'Global Point VECTOR/ level
        Dim pointVector As ICAOCommon.ICVector4d
        Dim pointDirect As New ICAOCommon.ICVector4d


        vect(0) = dxglobal
        vect(1) = dyglobal
        vect(2) = dzglobal

        point = oMathUtil.CreateMathPoint(vect)

        ' Overwrites the page-unit values passed to CreateMathPoint, because the ray test takes
        ' its point in millimetres.
        point.X = ConvertFromPageUnitToUnit(objPart.page, dxglobal, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        point.Y = ConvertFromPageUnitToUnit(objPart.page, dyglobal, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        point.Z = ConvertFromPageUnitToUnit(objPart.page, dzglobal, UnitUtils.ICUnit.UNIT_MILLIMETERS)


        'Global NORMAL
        objPart.GetNormal(dGlobalVectorX, dGlobalVectorY, dGlobalVectorZ)

        ' The normal is used as returned, without being normalised here, both for the ray
        ' direction and for pointDirect, which is the reference vector for the angle filter.
        vect(0) = dGlobalVectorX
        vect(1) = dGlobalVectorY
        vect(2) = dGlobalVectorZ
        vector = oMathUtil.CreateMathVector(vect)

        pointDirect.SetPosition(dGlobalVectorX, dGlobalVectorY, dGlobalVectorZ)

        vector.X = pointDirect.X
        vector.Y = pointDirect.Y
        vector.Z = pointDirect.Z

        Dim dvalz As Object
        Dim tdvalz As Object

        Dim mo1 As Double 'length
        Dim mo2 As Double 'width
        Dim mo3 As Double 'height

        ' Length and width are read from the sizebox of the first shape in the part's first
        ' history component, and these collections are indexed from 1. Height is not read.
        dvalz = objPart.components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(1)
        tdvalz = dvalz.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        mo1 = tdvalz.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value
        mo2 = tdvalz.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value


        Dim l As Double 'lenght
        Dim w As Double 'with
        Dim h As Double 'height


        ' Half of the larger dimension becomes the ray radius, so the ray covers the part's
        ' footprint. For example, length 80 and width 50 give l = 40. When the two are equal, the
        ' width branch gives the same value.
        If mo1 > mo2 Then
            l = (mo1) / 2
        Else : l = (mo2) / 2

        End If

        ' The number of hits collected from this wide ray is capped at 500.
        oRayTestContext.MaxHitNumber = 500


        oRayTestContext.RayDirection = vector
        oRayTestContext.RayPoint = point
        ' The ray radius is half the larger of length and width, in millimetres. For example, length
        ' 200 and width 120 give a radius equal to 100 page units.
        oRayTestContext.RayRadius = ConvertFromPageUnitToUnit(objPart.page, l, UnitUtils.ICUnit.UNIT_MILLIMETERS)



        oRayTestContext.RayTestRequestTypes = interop.ICApiIronCAD.ZRayTestRequestTypes.ZRayTestRequest_IterateOverHits

        ' Results are processed only when RayTest returns an array; otherwise the -1 default
        ' stands.
        Dim results As interop.ICApiIronCAD.IZArray = doc.RayTest(oRayTestContext)

        If results IsNot Nothing Then

            Dim It As Long

            Dim NbIt As Long

            ' Count and Get both fill ByRef arguments, and the hit indices run from 0 to NbIt - 1.
            results.Count(NbIt)

            Dim iiTest As Integer

            Dim dGLX As Double
            Dim dGLy As Double
            Dim dGLZ As Double


            Dim dEGX As Double
            Dim dEGY As Double
            Dim dEGZ As Double

            Dim dDistance As Double

            ' dDistanceBefore starts at 0 and doubles as the nothing-found-yet marker. The first
            ' positive distance is taken as it is, and later ones replace it only when smaller.
            Dim dDistanceBefore As Double

            For It = 0 To NbIt - 1
                results.Get(CInt(It), oResult)
                If oResult IsNot Nothing Then
                    oRayTestEntityResult = oResult
                    Debug.Print(oResult.NormalDirection.X & "  " & oResult.NormalDirection.Y & "   " & oResult.NormalDirection.Z)
                    Debug.Print(oResult.HitElement.Name)

                    ' Hits on the part's own element are skipped by comparing element Ids.
                    If oParentPart.Id <> oResult.HitElement.Id Then


                        ' The hit point is returned in page units of the active page, the same
                        ' units as dxglobal, dyglobal and dzglobal.
                        getGlobalHitPoint(objPart.application.activePage, oResult, dGLX, dGLy, dGLZ)

                        pointVector = New ICAOCommon.ICVector4d
                        ' The direction between the part position and the hit point is built and
                        ' normalised. A hit exactly at the part position gives a zero vector,
                        ' which the next check skips because no angle can be taken from it.
                        pointVector.SetPositionFromPoints(dxglobal, dGLX, dyglobal, dGLy, dzglobal, dGLZ)
                        pointVector.Normalize()

                        If pointVector.X <> 0 Or pointVector.Y <> 0 Or pointVector.Z <> 0 Then

                            Dim dAngle As Double
                            ' The angle is measured against pointDirect, the part normal, rather
                            ' than against the ray's math vector object.
                            dAngle = pointVector.AngleBetween(pointDirect)

                            Debug.Print("Angle  " & dAngle)

                            ' Keeps only hits lying under 45 from the part normal that the
                            ' colinear check does not report as opposite to it.
                            If dAngle < 45 And pointVector.GetColinearStatus(pointDirect) <> ICVector4d.ICColinearStatus.icColinearOppositeDirection Then

                                Dim oConvertUnits As New ICAOCommon.UnitUtils

                                Dim x As Double
                                ' The ray point was stored in millimetres and is brought to page
                                ' units here, because getGlobalHitPoint returns page units and both
                                ' ends of the distance must share one unit.
                                x = oConvertUnits.ConvertUnits(objPart.application.activePage, point.X, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
                                Dim y As Double
                                y = oConvertUnits.ConvertUnits(objPart.application.activePage, point.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
                                Dim z As Double
                                z = oConvertUnits.ConvertUnits(objPart.application.activePage, point.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)

                                ' This is the straight-line distance from the ray start to the hit
                                ' point, both in page units. A start at (0,0,0) and a hit at
                                ' (3,4,0) give 5.
                                dDistance = Math.Sqrt((x - dGLX) ^ 2 + (y - dGLy) ^ 2 + (z - dGLZ) ^ 2)

                                ' Distances that round to 0.000 are ignored, so a hit at the start
                                ' point cannot become the minimum.
                                If Math.Round(dDistance, 3) > 0 Then
                                    If dDistanceBefore = 0 Then
                                        dDistanceBefore = dDistance
                                    Else
                                        If dDistance < dDistanceBefore Then
                                            dDistanceBefore = dDistance
                                        End If
                                    End If

                                End If


                            End If

                        End If


                    End If
                End If
            Next
            ' The result stays 0 when no hit passed every filter.
            calcDistance = dDistanceBefore
        End If


    End Function

    ''' <summary>
    ''' cPosition is the ray start in page units and cDirection is the ray direction. Each hit's
    ''' surface normal is compared with cLocalDir, and only hits on the element whose Id equals
    ''' iIDPart count. Returns -1 when no application is found or RayTest returns Nothing, 0 when no
    ''' hit qualifies, and otherwise the largest distance in page units.
    ''' </summary>
    Public Function calcPointDistance(ByVal objPage As Object, ByVal iIDPart As Integer, ByVal cLocalDir As ICAOCommon.ICVector4d, ByVal cDirection As ICAOCommon.ICVector4d, ByVal cPosition As ICAOCommon.ICVector4d) As Double

        Dim oRayTestContext As New interop.ICApiIronCAD.ZRayTestContext
        Dim oResult As interop.ICApiIronCAD.IZRayTestResult = Nothing
        Dim oMathUtil As interop.ICApiIronCAD.IZMathUtility = Nothing
        Dim oDirection As New ICAOCommon.ICVector4d


        calcPointDistance = -1

        Dim toblocksticban As Object
        Dim toblocksticfikserthull As Object


        Dim dxglobal As Double
        Dim dyglobal As Double
        Dim dzglobal As Double


        Dim dRGX As Double
        Dim dRGY As Double
        Dim dRGZ As Double

        Dim dRAngle As Double

        Dim doc As interop.ICApiIronCAD.IZSceneDocUtility
        Dim oMtxLocalToGlobal As ICAOCommon.ICMatrix4d
        Dim oMtxToGlobal As ICAOCommon.ICMatrix4d
        Dim oMtxHitGlobal As ICAOCommon.ICMatrix4d

        Dim oRayTestEntityResult As interop.ICApiIronCAD.IZRayTestEntityResult

        Dim point As interop.ICApiIronCAD.ZMathPoint
        Dim vector As interop.ICApiIronCAD.ZMathVector
        Dim vect(3) As Double

        Dim oCurrentZApp As IZBaseApp
        oCurrentZApp = Nothing

        Try
            oCurrentZApp = objPage.Application.ZIronCADApp

        Catch exp As Exception
            If oCurrentZApp Is Nothing Then
                oCurrentZApp = objPage.Application.ZInovateApp
            End If
        End Try

        If oCurrentZApp Is Nothing Then
            Exit Function
        End If

        oMathUtil = oCurrentZApp
        doc = oCurrentZApp.ActiveDoc


        vect(0) = cPosition.X
        vect(1) = cPosition.Y
        vect(2) = cPosition.Z

        point = oMathUtil.CreateMathPoint(vect)

        ' As in calcDistance, the page-unit values passed to CreateMathPoint are replaced here
        ' with millimetre values for the ray test.
        point.X = ConvertFromPageUnitToUnit(objPage, cPosition.X, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        point.Y = ConvertFromPageUnitToUnit(objPage, cPosition.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        point.Z = ConvertFromPageUnitToUnit(objPage, cPosition.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS)


        'Global NORMAL

        vect(0) = cDirection.X
        vect(1) = cDirection.Y
        vect(2) = cDirection.Z
        ' The direction is passed to the ray as given, without first going through an ICVector4d
        ' as calcDistance does.
        vector = oMathUtil.CreateMathVector(vect)


        oRayTestContext.MaxHitNumber = 100

        oRayTestContext.RayDirection = vector
        oRayTestContext.RayPoint = point
        ' The near-zero radius makes this a thin line test, unlike the wide probe sized from the
        ' part in calcDistance.
        oRayTestContext.RayRadius = 0.0000001
        oRayTestContext.RayTestRequestTypes = interop.ICApiIronCAD.ZRayTestRequestTypes.ZRayTestRequest_IterateOverHits

        Dim results As interop.ICApiIronCAD.IZArray = doc.RayTest(oRayTestContext)

        If results IsNot Nothing Then

            Dim It As Long

            Dim NbIt As Long

            results.Count(NbIt)

            Dim iiTest As Integer

            Dim dGLX As Double
            Dim dGLy As Double
            Dim dGLZ As Double


            Dim dEGX As Double
            Dim dEGY As Double
            Dim dEGZ As Double

            Dim dDistance As Double

            Dim dDistanceBefore As Double

            For It = 0 To NbIt - 1
                results.Get(CInt(It), oResult)
                If oResult IsNot Nothing Then
                    oRayTestEntityResult = oResult

                    'NB direction
                    Dim cnDirect As New ICVector4d
                    ' The surface normal at the hit is copied into an ICVector4d so it can be
                    ' compared with cLocalDir.
                    cnDirect.SetPosition(oResult.NormalDirection.X, oResult.NormalDirection.Y, oResult.NormalDirection.Z)

                    Debug.Print(oResult.NormalDirection.X & "  " & oResult.NormalDirection.Y & "   " & oResult.NormalDirection.Z)

                    ' A hit counts only if it lies on the requested element and its normal points
                    ' the same way as cLocalDir. Opposite or non-colinear normals are dropped.
                    If oResult.HitElement.Id = iIDPart Then
                        If cnDirect.GetColinearStatus(cLocalDir) = ICVector4d.ICColinearStatus.icColinearSameDirection Then
                            getGlobalHitPoint(objPage.application.activePage, oResult, dGLX, dGLy, dGLZ)


                            Dim oConvertUnits As New ICAOCommon.UnitUtils

                            Dim x As Double
                            ' The conversion back to page units uses the page passed in, while
                            ' getGlobalHitPoint above is given the application's active page.
                            x = oConvertUnits.ConvertUnits(objPage, point.X, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
                            Dim y As Double
                            y = oConvertUnits.ConvertUnits(objPage, point.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
                            Dim z As Double
                            z = oConvertUnits.ConvertUnits(objPage, point.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)

                            dDistance = Math.Sqrt((x - dGLX) ^ 2 + (y - dGLy) ^ 2 + (z - dGLZ) ^ 2)

                            If Math.Round(dDistance, 3) > 0 Then
                                If dDistanceBefore = 0 Then
                                    dDistanceBefore = dDistance

                                Else
                                    ' The farthest hit is kept. With qualifying distances 2.5 and
                                    ' 7.0 the result is 7.0, whereas calcDistance would return
                                    ' 2.5.
                                    If dDistance > dDistanceBefore Then
                                        dDistanceBefore = dDistance
                                    End If
                                End If

                            End If

                        End If
                    End If
                End If

            Next
            calcPointDistance = dDistanceBefore

        End If
    End Function


    ''' <summary>
    ''' The world position in page units is built by starting from the shape's position transform
    ''' and multiplying in SizeboxToParentTransform while climbing parents until one with SystemID 0
    ''' is reached. That root's transform is the last one multiplied in. For a shape whose own
    ''' SystemID is already 0, the loop runs once and multiplies in that shape's own sizebox
    ''' transform.
    ''' </summary>
    Public Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim oSCUtils As ICAOCommon.SceneUtils
        Dim oShape As New ICAOCommon.ICShape
        oSCUtils = New ICAOCommon.SceneUtils

        ' Start with the shape's transformation.
        oShape.Shape = shape
        Dim pos_matrix As ICAOCommon.ICMatrix4d = oShape.PositionTransform
        Dim parent As Object = shape

        ' Combine each parent's transformation.
        Do
            ' The check matters on the first pass: a shape that already has SystemID 0 is not
            ' replaced by a parent.
            If parent.SystemID <> 0 Then
                parent = oSCUtils.GetShapeParent(parent)
                oShape.Shape = parent
            End If

            ' Combine this one's transformation.
            pos_matrix.MultiplySelfByMatrix(oShape.SizeboxToParentTransform)
        Loop While parent.SystemID <> 0

        ' Get the translation that moves us to the world coordinates.
        pos_matrix.GetTranslation(dx, dy, dz)
    End Sub

    ''' <summary>
    ''' Uses the same parent walk as GetShapeGlobalPosition, but starts from the anchor transform.
    ''' It returns the combined rotation as an axis (drx, dry, drz) and an angle instead of a
    ''' translation.
    ''' </summary>
    Private Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)
        Dim oSCUtils As ICAOCommon.SceneUtils
        Dim oShape As New ICAOCommon.ICShape
        oSCUtils = New ICAOCommon.SceneUtils

        ' Start with the shape's transformation.
        oShape.Shape = shape
        Dim rot_matrix As ICAOCommon.ICMatrix4d = oShape.AnchorTransform
        Dim parent As Object = shape

        ' Combine each parent's transformation.
        Do
            If parent.SystemID <> 0 Then
                parent = oSCUtils.GetShapeParent(parent)
                oShape.Shape = parent
            End If

            ' Combine this one's transformation.
            rot_matrix.MultiplySelfByMatrix(oShape.SizeboxToParentTransform)
        Loop While parent.SystemID <> 0

        ' Get the rotation axis and angle in world coordinates.
        rot_matrix.GetAxisAndAngle(drx, dry, drz, dRangle)


        oShape = Nothing
        oSCUtils = Nothing
    End Sub

    ''' <summary>
    ''' Turns a ray hit into world page units. The hit point is placed under the hit shape's
    ''' sizebox rotation, then the sizebox and each parent transform are applied.
    ''' </summary>
    Private Sub getGlobalHitPoint(ByVal objPage As Object, ByVal cZrayResult As interop.ICApiIronCAD.IZRayTestResult, ByRef dGx As Double, ByRef dGy As Double, ByRef dGz As Double)

        Dim selectedShape As Object
        Dim objSbx As Object

        ' The hit element's Id is matched against tree-shape TSID values, and Nothing comes back
        ' when no shape matches.
        selectedShape = GetTreeShapeUsingID(objPage, cZrayResult.HitElement.Id)
        ' All the transforms below are taken from the instance shape of the matched tree shape.
        objSbx = selectedShape.instanceshape


        Dim dSpx As Double
        Dim dSpy As Double
        Dim dSPz As Double

        Dim dpAngle As Double
        Dim dprx As Double
        Dim dpry As Double
        Dim dprz As Double


        Dim oConvertUnits As New ICAOCommon.UnitUtils
        ' Ray-test coordinates are in millimetres and are converted to page units before any
        ' transform is built.
        dSpx = oConvertUnits.ConvertUnits(objPage, cZrayResult.HitPoint.X, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dSpy = oConvertUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Y, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dSPz = oConvertUnits.ConvertUnits(objPage, cZrayResult.HitPoint.Z, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_PAGEUNITS)


        Dim oMTranslation As New ICAOCommon.ICTransform
        oMTranslation.SetPosition(dSpx, dSpy, dSPz)

        Dim oShape As New ICAOCommon.ICShape

        Dim oMtxTr As ICAOCommon.ICMatrix4d
        Dim oMtxSbx As ICAOCommon.ICMatrix4d

        Dim oMtxSbxToGlobal As ICAOCommon.ICMatrix4d

        oShape.Shape = objSbx
        oMtxSbx = oShape.SizeboxToParentTransform
        oMtxSbxToGlobal = New ICAOCommon.ICMatrix4d
        ' The sizebox transform is multiplied into a new matrix, from which only the rotation axis
        ' and angle are then read.
        oMtxSbxToGlobal.MultiplySelfByMatrix(oMtxSbx)

        oMtxSbxToGlobal.GetAxisAndAngle(dprx, dpry, dprz, dpAngle)
        Dim oSCUtils As New ICAOCommon.SceneUtils

        Dim oVtr As New ICAOCommon.ICVector4d
        Dim oMtxGlobal As New ICAOCommon.ICMatrix4d

        oVtr.X = dprx
        oVtr.Y = dpry
        oVtr.Z = dprz

        ' A rotation about the sizebox axis, with the hit point as its translation, forms the
        ' starting matrix for the parent walk.
        oMtxGlobal.SetRotationAboutArbitraryAxis(oVtr, dpAngle, True)
        oMtxGlobal.SetTranslation(dSpx, dSpy, dSPz, False)

        oShape = New ICAOCommon.ICShape
        oShape.Shape = objSbx
        oMtxTr = oShape.SizeboxToParentTransform
        ' The instance's SizeboxToParentTransform is multiplied in once here. The loop below then
        ' adds each parent's transform up to and including the first one with SystemID 0.
        oMtxGlobal.MultiplySelfByMatrix(oMtxTr)

        Dim parent As Object = objSbx
        Do
            If parent.SystemID <> 0 Then
                parent = oSCUtils.GetShapeParent(parent)

                oShape.Shape = parent
            End If
            oMtxTr = oShape.SizeboxToParentTransform
            oMtxGlobal.MultiplySelfByMatrix(oMtxTr)
        Loop While parent.SystemID <> 0

        ' Only the translation of the combined matrix is returned, giving the hit's world position
        ' in page units.
        oMtxGlobal.GetTranslation(dGx, dGy, dGz)

    End Sub

    Private Function GetTreeShapeUsingID(ByVal objPage As Object, ByVal lId As Long) As Object
        ' The search starts from the children of the page's root shape, so the root itself is
        ' never matched.
        Return findTShapeInScene(objPage.shape.ChildShapes, lId)
    End Function

    ''' <summary>
    ''' Depth-first search over a 1-based, late-bound collection: each child is checked by TSID
    ''' before its subtree, and only group shapes are descended into. The first match ends the
    ''' search. Nothing is returned for a Nothing collection or when no child matches.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lId As Long) As Object

        Dim i As Long
        Dim pInscene As Object = Nothing

        If Not pChildShapes Is Nothing Then
            For i = 1 To pChildShapes.Count
                Select Case (pChildShapes.Item(i).TSID = lId)

                    Case (True)
                        'return scene
                        Return pChildShapes.Item(i)

                    Case Else

                        If Not (pInscene Is Nothing) Then
                            Return pInscene
                        End If

                        'Look in the sub-scene
                        If (pChildShapes.Item(i).InstanceShape.Type = EyeShapeTypes.triGroupShape) Then
                            ' Recurses into the group's own children, and a match found there is
                            ' returned at once through every level.
                            pInscene = findTShapeInScene(pChildShapes.Item(i).ChildShapes, lId)
                            If Not pInscene Is Nothing Then
                                Return pInscene
                            End If
                        End If
                End Select
            Next
        End If
        Return pInscene
    End Function

End Module
