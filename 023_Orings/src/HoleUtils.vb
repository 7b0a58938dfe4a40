Imports interop.ICApiIronCAD

Module HoleUtils

    '''<summary>
    '''Find the element that is to be drilled into
    '''</summary>
    '''<param name="cIZElemSeeger">Element that preceeded and led to the seeger element.</param>
    '''<returns>Element that was drilled or Nothing</returns>
    '''<remarks>
    '''Drill element it is determined by doing a ray trace through the center of the groove using the in the direction of the groove axis.
    '''Looks for the first element that is not the seals sister element or the seal itself
    '''</remarks>
    Public Function FindElementToDrill(ByVal objShapeSeeger As Object, ByVal cIZElemSeeger As IZElement) As IZElement

        Dim bInterfered As Boolean

        Dim cIZDoc As IZSceneDoc
        Dim cIZDocUtility As IZSceneDocUtility
        Dim cIZElemKeep As IZElement
        Dim cIZPart As IZPart
        Dim cIZSceneElem As IZSceneElement

        Dim icGrooveMatrix As ICAOCommon.ICMatrix4d
        Dim icGrooveAxis As ICAOCommon.ICVector4d

        Dim dx As Double
        Dim dy As Double
        Dim dz As Double

        Dim iZArrayResultsResults As IZArray
        Dim iZArrayInterference As IZArray
        Dim izMathVector As ZMathVector
        Dim izMathUtility As IZMathUtility
        Dim izMathMatrix As ZMathMatrix

        Dim iZRayTestResult As IZRayTestResult
        Dim iZRayTestContext As New ZRayTestContext
        Dim iZMathPoint As ZMathPoint

        Dim cIZElemDrill As IZElement
        Dim nResultCount As Long  ' index to an array of results from the ray test
        Dim nLoop As Long
        Dim results() As Double
        Dim angle1 As Double
        Dim rotateAxis As ICAOCommon.ICVector4d

        Dim cIZBaseApp As IZBaseApp

        iZRayTestResult = Nothing
        iZArrayInterference = Nothing

        ' These four slots only seed CreateMathPoint and CreateMathVector. The X, Y and Z values
        ' are set again straight after.
        ReDim results(3)
        cIZElemDrill = Nothing

        ' get the world location of the groove axis to use for ray test
        ' make a vector along the groove's X axis in global space for ray test
        ' run the ray test and find what elements are hit (other then the seal)

        cIZSceneElem = cIZElemSeeger
        izMathMatrix = cIZSceneElem.GetTransformToGlobal

        icGrooveMatrix = GetMatrix4dFromArray(izMathMatrix.Data, objShapeSeeger.page)

        ' The ray runs along the groove's local X axis, turned by the groove transform's axis and
        ' angle. The translation becomes the ray origin.
        icGrooveMatrix.GetVectorAxisAndAngle(rotateAxis, angle1)
        icGrooveMatrix.GetTranslation(dx, dy, dz)

        icGrooveAxis = New ICAOCommon.ICVector4d()
        icGrooveAxis.SetPosition(1.0, 0.0, 0.0)
        icGrooveAxis.RotateAboutArbitraryAxis(rotateAxis, angle1)

        'get the math utility
        On Error Resume Next
        ' Under On Error Resume Next a failed ZIronCADApp access leaves Nothing, so ZInovateApp is
        ' tried next.
        izMathUtility = objShapeSeeger.page.Application.ZIronCADApp

        If izMathUtility Is Nothing Then
            izMathUtility = objShapeSeeger.Page.Application.ZInovateApp
        End If

        If izMathUtility Is Nothing Then
            ' Both early returns happen before the seal is suppressed, so the model is left as it
            ' was.
            Return cIZElemDrill
        End If


        'load point location
        results(0) = dx
        results(1) = dy
        results(2) = dz

        iZMathPoint = izMathUtility.CreateMathPoint(results)
        ' The origin is converted from page units to millimetres. The direction is a unit vector
        ' and needs no conversion.
        iZMathPoint.X = ConvertFromPageUnitToUnit(objShapeSeeger.page, dx, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        iZMathPoint.Y = ConvertFromPageUnitToUnit(objShapeSeeger.page, dy, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)
        iZMathPoint.Z = ConvertFromPageUnitToUnit(objShapeSeeger.page, dz, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS)

        izMathVector = izMathUtility.CreateMathVector(results)
        izMathVector.X = icGrooveAxis.X
        izMathVector.Y = icGrooveAxis.Y
        izMathVector.Z = icGrooveAxis.Z

        'get the doc
        On Error Resume Next
        cIZBaseApp = objShapeSeeger.page.Application.ZIronCADApp

        If cIZBaseApp Is Nothing Then
            cIZBaseApp = objShapeSeeger.Page.Application.ZInovateApp
        End If

        If cIZBaseApp Is Nothing Then
            Return cIZElemDrill
        End If

        On Error GoTo 0

        cIZDoc = cIZBaseApp.ActiveDoc
        cIZDocUtility = cIZDoc

        ' Hide the objShapeSeeger so it won't interfere with the ray test
        objShapeSeeger.suppressed = True
        ' Suppress the seal and refresh the page so the ray cannot hit the seal's own geometry.
        objShapeSeeger.page.update()

        iZRayTestContext.MaxHitNumber = 500
        iZRayTestContext.RayDirection = izMathVector
        iZRayTestContext.RayPoint = iZMathPoint
        iZRayTestContext.RayRadius = 0.001 ' Very thin ray
        iZRayTestContext.RayTestRequestTypes = ZRayTestRequestTypes.ZRayTestRequest_StopOnFirstFeature + _
                                                  ZRayTestRequestTypes.ZRayTestRequest_IterateOverHits + _
                                                  ZRayTestRequestTypes.ZRayTestRequest_StopOnFirstInstance

        ' CheckInterference is reached through the IZPart interface of the seal element.
        cIZPart = cIZElemSeeger

        iZArrayResultsResults = cIZDocUtility.RayTest(iZRayTestContext)
        nResultCount = 0
        If (iZArrayResultsResults IsNot Nothing) Then
            'get the result count
            On Error Resume Next
            ' If Count fails, nResultCount stays 0 and the loop does not run.
            iZArrayResultsResults.Count(nResultCount)

            ' The seal is restored before interference is checked against it.
            objShapeSeeger.suppressed = False
            objShapeSeeger.page.update()


            'loop till we have one that we want
            For nLoop = 0 To nResultCount - 1
                iZArrayResultsResults.Get(nLoop, iZRayTestResult)

                If (Not iZRayTestResult Is Nothing) Then

                    cIZElemKeep = iZRayTestResult.HitElement

                    If cIZElemKeep IsNot Nothing Then
                        ' Hits on the seal's own element are skipped. The first other hit that
                        ' interferes with the seal is returned.
                        If cIZElemKeep.Id <> cIZElemSeeger.Id Then

                            cIZPart.CheckInterference(cIZElemKeep, bInterfered, iZArrayInterference)
                            If bInterfered = True Then
                                cIZElemDrill = cIZElemKeep
                                Return cIZElemDrill
                            End If
                        End If
                    End If
                End If
            Next
        End If

        objShapeSeeger.suppressed = False
        objShapeSeeger.page.update()

        ' Nothing here means that no hit interfered with the seal.
        Return cIZElemDrill

    End Function

    ''' <summary>
    ''' Recurses through blocks and assemblies and appends matching shapes to objHoleCollection,
    ''' which is never cleared. A shape matches when its parameter set is tagged IronPRO / HORing
    ''' and its text variable 2 equals lID.
    ''' </summary>
    Public Sub getCollectionOfHolesUsingID(ByVal pChildShapes As Object, ByVal lID As Long, ByVal objHoleCollection As Collection)

        Dim nLoopSearch As Integer
        Dim objInstanceParam As Object

        If (Not pChildShapes Is Nothing) Then
            ' Shape collections here are indexed from 1.
            For nLoopSearch = 1 To pChildShapes.Count

                If (pChildShapes.Item(nLoopSearch).InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape) Then

                    getCollectionOfHolesUsingID(pChildShapes.Item(nLoopSearch).ChildShapes, lID, objHoleCollection)

                ElseIf (pChildShapes.Item(nLoopSearch).InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape) Then

                    getCollectionOfHolesUsingID(pChildShapes.Item(nLoopSearch).ChildShapes, lID, objHoleCollection)

                ElseIf (pChildShapes.Item(nLoopSearch).InstanceShape.Type > 0) Then

                    If (pChildShapes.Item(nLoopSearch).InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0) Then

                        ' Only the first parameter set of a shape is examined.
                        objInstanceParam = pChildShapes.Item(nLoopSearch).InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)

                        If (objInstanceParam.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).value = "IronPRO" _
                        And objInstanceParam.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).value = "HORing") Then

                            ' The text value is compared with the Long ID through late-bound
                            ' conversion.
                            If (objInstanceParam.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 2).value = lID) Then
                                objHoleCollection.Add(pChildShapes.Item(nLoopSearch).InstanceShape)
                            End If

                        End If

                    End If
                End If

            Next
        End If

    End Sub


End Module
