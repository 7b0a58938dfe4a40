' Cuts an existing library tube in two at the point where something is dropped onto it in an
' IronCAD scene. OnDragDropCutTube takes the application and page from the drag/drop hook and
' resolves the scene API object. It continues only if VerifyLicense passes. CutTubeAtDrop then
' loads the tube's D and L parameters into shared fields, computes the axis end points and unit
' direction, and finds the cut point with CalcIntersection. It then sizes two copies to the two
' pieces, moves the second copy to the cut point and removes the original. The fields must be
' filled in that order, because GetFinalPoints reads m_dblLen and CalcIntersection reads the
' points, direction and diameter.
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD
Imports interop.IronCADApp
Imports DordaTra
Imports System.Math
Imports ICADLibrary.Utilities
Imports ICAOCommon

''' <summary>
''' The GUID and ProgId identify this class to COM; callers registered against them stop finding it
''' if either is changed.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<Guid("D8261DC3-E4C4-40A3-A8F4-355A4B4AA856")>
<ProgId("IPROLibrary.IPROLibraryCutTube")> _
Public Class IPROLibraryCutTube

    ''' <summary>
    ''' Late-bound application taken from the drag/drop hook; the scene API object is looked up on
    ''' it.
    ''' </summary>
    Private m_objICApp As Object 'DordaTra.Application
    ''' <summary>
    ''' Page of the drop; used to turn scene elements into shapes, for unit conversion and for the
    ''' final refresh.
    ''' </summary>
    Private m_objPage As Object

    ''' <summary>
    ''' Scene API root, filled by OnDragDropCutTube before anything else runs; it is also cast to
    ''' IZMathUtility and used for the active document and the licence check.
    ''' </summary>
    Private m_cIZBase As IZBaseApp

    ''' <summary>
    ''' Shape of the tube being cut; cleared once the original has been removed.
    ''' </summary>
    Private m_objTShapeSelTube As Object 'tube hit by the drop


    ''' <summary>
    ''' Element form of the same tube, needed for CreateCopies and Remove.
    ''' </summary>
    Private m_cIZSelTubeElm As IZElement

    ''' <summary>
    ''' Tube diameter from parameter "D"; CalcIntersection uses half of it as the radius.
    ''' </summary>
    Private m_dblDiam As Double = 0
    ''' <summary>
    ''' Tube length from parameter "L"; GetFinalPoints places the end point at local Z = L.
    ''' </summary>
    Private m_dblLen As Double = 0

    ''' <summary>
    ''' Axis end points in the frame returned by Utils.GetMtrxOfShape.
    ''' </summary>
    Private m_cPtStart As ICAOCommon.ICVector4d
    Private m_cPtEnd As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Unit vector from start to end, so moving along it covers plain distances.
    ''' </summary>
    Private m_cPtDir As ICAOCommon.ICVector4d

    

    ''' <summary>
    ''' Entry point for the drop. The hook is late-bound, so its members (application, page,
    ''' HitElement, GetFastenerParent) are resolved at run time.
    ''' </summary>
    Public Sub OnDragDropCutTube(ByVal pDragDropHook As Object)
        m_objICApp = pDragDropHook.application
        m_objPage = pDragDropHook.page

        ' An exception here is swallowed and leaves m_cIZBase as Nothing, so the next block can
        ' try the other property.
        Try
            m_cIZBase = m_objICApp.ZIronCADApp
        Catch ex As Exception

        End Try
        ' Fallback used only when the first lookup gave nothing.
        Try
            If m_cIZBase Is Nothing Then
                m_cIZBase = m_objICApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try


        ' When the licence check fails the drop does nothing more.
        If VerifyLicense() Then CutTubeAtDrop(pDragDropHook)
    End Sub

    ''' <summary>
    ''' The cut behind the licence check: the library tube hit by the drop is replaced by two copies
    ''' that meet at the picked point.
    ''' </summary>
    Private Sub CutTubeAtDrop(ByVal pDragDropHook As Object)
            ' Reset so that an element from an earlier drop is never reused.
            m_cIZSelTubeElm = Nothing
            ' A drop that hits no element leaves the scene unchanged.
            If Not pDragDropHook.HitElement Is Nothing Then
                'If the drag/drop point was on the face of an existing tube, this one must be cut
                Dim dblTrans(15) As Double
                ' dblTrans holds 16 values, laid out row by row, that GetMatrix4dFromArray turns
                ' into a 4x4 matrix.
                Dim mtxTrans As New ICAOCommon.ICMatrix4d
                ' If the hook cannot supply the fastener transform, the exception is ignored and
                ' dblTrans keeps its default values.
                Try
                    Dim objFastenerParent As Object = pDragDropHook.GetFastenerParent(dblTrans)
                Catch ex As Exception
                End Try
                ' The translation part is converted from millimetres to page units; the rotation
                ' part is copied unchanged.
                mtxTrans = GetMatrix4dFromArray(dblTrans, pDragDropHook.Page)
                Dim dX, dY, dZ As Double
                ' The pick point is given in the hit element's coordinates and is brought into the
                ' tube's frame by mtxTrans.
                dX = pDragDropHook.HitElement.PickPointX
                dY = pDragDropHook.HitElement.PickPointY
                dZ = pDragDropHook.HitElement.PickPointZ

                Dim cPtInt As New ICAOCommon.ICVector4d
                cPtInt.SetPosition(dX, dY, dZ)
                ' MultiplyByPoint returns the transformed point, so the result has to be assigned
                ' back.
                cPtInt = mtxTrans.MultiplyByPoint(cPtInt)


                'get the main tube information
                m_objTShapeSelTube = pDragDropHook.HitElement.part(True)

                ' Element view of the same tube, used for copying and deleting.
                m_cIZSelTubeElm = Utils.XFormTShapeToIZElement(m_cIZBase.ActiveDoc, m_objTShapeSelTube)
                ' Only shapes that IsValidTube accepts as library pipes are cut; any other hit
                ' element is left alone.
                If IsValidTube(m_objTShapeSelTube.instanceshape) Then
                    Dim strMtlName As String = ""
                    Dim strDimName As String = ""
                    Dim strDimLen As String = ""
                    Dim strPropDesc As String = ""
                    Dim strPropPN As String = ""
                    Dim strLen As String = ""
                    Dim strDiam As String = ""


                    ' Both parameters must be read before GetFinalPoints, which uses m_dblLen to
                    ' place the end point.
                    ParamUtils.GetParamInShape(m_objTShapeSelTube.instanceshape, "D", m_dblDiam, "")
                    ParamUtils.GetParamInShape(m_objTShapeSelTube.instanceshape, "L", m_dblLen, "")

                    ' Fresh vectors for each drop; GetFinalPoints replaces them through its ByRef
                    ' arguments.
                    m_cPtStart = New ICAOCommon.ICVector4d
                    m_cPtEnd = New ICAOCommon.ICVector4d
                    m_cPtDir = New ICAOCommon.ICVector4d
                    GetFinalPoints(m_objTShapeSelTube.instanceshape, m_cPtStart, m_cPtEnd)
                    ' Coordinates are passed per axis, start then end. The result is normalized so
                    ' that CalcIntersection can step along it by a length.
                    m_cPtDir.SetPositionFromPoints(m_cPtStart.X, m_cPtEnd.X, m_cPtStart.Y, m_cPtEnd.Y, m_cPtStart.Z, m_cPtEnd.Z)
                    m_cPtDir.Normalize()

                    'calculate intersection of drawn tube with existing tube
                    Dim cPtIntersection As ICAOCommon.ICVector4d
                    ' The result is Nothing when the pick point lies exactly on the start point.
                    cPtIntersection = CalcIntersection(cPtInt)


                    'Make two copies of the main tube
                    Dim cMtx As New ZMathMatrix
                    ' Cast to IZSceneElement to reach CreateCopies.
                    Dim cSceneEle As IZSceneElement = m_cIZSelTubeElm
                    ' Copy 0 becomes the start-side piece and copy 1 the end-side piece.
                    Dim aCopies As Array = cSceneEle.CreateCopies(2, cMtx)

                    Dim objTShapeTube1 As Object = Utils.XformIZElementToTShape(m_objPage, aCopies(0))
                    ' The length of the first piece is the distance from the start to the cut
                    ' point, e.g. L = 1000 and a cut 400 from the start gives 400.
                    Dim dist1 As Double = Utils.CalcPointDistance(m_cPtStart, cPtIntersection)


                    'set the length of the copy
                    Dim objSizebox As Object = objTShapeTube1.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
                    ' The size box height is the tube length along its axis; update() rebuilds the
                    ' shape with the new value.
                    objSizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = dist1
                    objTShapeTube1.instanceshape.update()


                    Dim objTShapeTube2 As Object = Utils.XformIZElementToTShape(m_objPage, aCopies(1))
                    ' The remaining length to the end, 600 in the example above, so the two pieces
                    ' add up to the original length.
                    Dim dist2 As Double = Utils.CalcPointDistance(m_cPtEnd, cPtIntersection)

                    'set the length of the copy
                    objSizebox = objTShapeTube2.instanceshape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)
                    ' Same resizing as the first copy, with the end-side length.
                    objSizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = dist2
                    objTShapeTube2.instanceshape.update()


                    ' Only the second piece is moved. With its origin at the cut point and length
                    ' dist2 along its copied axis, it spans 400..1000 in the example, while the
                    ' first piece keeps the original origin and spans 0..400.
                    Utils.SetShapePosition(objTShapeTube2.instanceshape, cPtIntersection.X, cPtIntersection.Y, cPtIntersection.Z)


                    'delete the existing tube
                    m_cIZSelTubeElm.Remove()
                    ' References to the deleted tube are cleared so that no later call touches a
                    ' removed element.
                    m_objTShapeSelTube = Nothing
                    m_cIZSelTubeElm = Nothing
                    ' Refreshes the page so the removal and the new pieces are shown.
                    m_objPage.update()

                End If


            End If


    End Sub
    ''' <summary>
    ''' Re-attaches elements whose X position expression refers to a frame of the old tube's system.
    ''' Each matching element is moved onto cIZMasterElm with SetConnector.setConnectorPosition at
    ''' zero offsets. Each element has its own Try, so a failure on one element does not stop the
    ''' loop.
    ''' </summary>
    Private Sub SetShapeAttachExpression(ByVal cElms() As IZElement, ByVal objTShapeOld As Object, ByVal objTShapeNew As Object, _
                                         ByVal cIZMasterElm As IZElement)

        Dim strSysName As String
        strSysName = objTShapeNew.instanceshape.systemname

        ' Names ordered from the tube's own system outward through its parents.
        Dim strTubeSysNames() As String = GetSystemPathName(objTShapeOld)

        For intI As Integer = 0 To cElms.Length - 1
            Try
                Dim cIZElm As IZElement = cElms(intI)
                Dim objShape As Object
                objShape = Utils.XformIZElementToTShape(m_objPage, cIZElm)
                If Not (objShape Is Nothing) Then
                    Dim strPX As String = ""
                    Dim strPY As String = ""
                    Dim strPZ As String = ""
                    Dim strRX As String = ""
                    Dim strRY As String = ""
                    Dim strRZ As String = ""
                    Dim strRAngle As String = ""
                    If GetShapePositionExpression(objShape.instanceshape, strPX, strPY, strPZ, strRX, strRY, strRZ, strRAngle) Then
                        'Look for the "Frame" in the main tube system located in the elements system's attachment expression

                        If strPX.StartsWith("FRAME") Then

                            ' Builds candidate paths from the longest to the shortest. For names
                            ' [tube, p1, p2], intJ = 0 gives "Parent\p2\p1\tube", intJ = 1 gives
                            ' "Parent\p1\tube" and intJ = 2 gives "Parent\tube".
                            For intJ As Integer = 0 To strTubeSysNames.Length - 1
                                Dim strTubeSysName As String = ""
                                For intK As Integer = strTubeSysNames.Length - 1 - intJ To 0 Step -1
                                    strTubeSysName = strTubeSysName & "\" & strTubeSysNames(intK)
                                Next
                                strTubeSysName = "Parent" & strTubeSysName

                                ' The first candidate found in the expression triggers the
                                ' re-attachment, and the remaining shorter paths are skipped.
                                If strPX.Contains(strTubeSysName) Then
                                    SetConnector.setConnectorPosition(cIZMasterElm, cIZElm, 0, 0)
                                    Exit For
                                End If
                            Next
                        End If


                    End If
                End If
            Catch ex As Exception

            End Try
        Next

    End Sub
    ''' <summary>
    ''' Returns the shape's own system name followed by the system names of its ancestors, from
    ''' innermost to outermost.
    ''' </summary>
    Private Function GetSystemPathName(ByVal objTShape As Object) As String()
        Dim ast(0) As String
        ast(0) = objTShape.instanceshape.systemname
        Dim objParent As Object
        objParent = objTShape.parent
        Do
            Try
                ' Parents whose SystemID is 0 are passed over but still walked through.
                If objParent.instanceshape.SystemID <> 0 Then
                    ' Array.Resize keeps the existing entries and adds one empty slot at the end.
                    System.Array.Resize(ast, ast.Length + 1)
                    ast(ast.Length - 1) = objParent.instanceshape.systemname
                End If
                objParent = objParent.parent
            Catch ex As Exception
                ' Reading a missing parent or property ends the walk, and the names collected so
                ' far are returned.
                Exit Do
            End Try
        Loop While objParent.name <> ""
        Return ast

    End Function
    ''' <summary>
    ''' Treats the distance from the start point to the picked surface point as the hypotenuse over
    ''' the tube radius. The axial distance to the cut is then sqrt(d² − r²). For example, D = 40
    ''' and a pick 100 from the start give sqrt(10000 − 400) ≈ 97.98.
    ''' </summary>
    Private Function CalcIntersection(ByVal cPtSel As ICAOCommon.ICVector4d) As ICAOCommon.ICVector4d
        'Calculates the intersection of the ojbect being dragged and the selected element
        Dim cPtInt As ICAOCommon.ICVector4d = Nothing
        ' A distance of 0 skips the calculation and returns Nothing.
        Dim dblDist As Double = Utils.CalcPointDistance(m_cPtStart, cPtSel)
        If dblDist > 0 Then
            'calculate the intersection of the line going through the tube with the tube cylinder ends
            Dim dblAddOn As Double = Sqrt(Max(0.0, dblDist * dblDist - m_dblDiam / 2 * m_dblDiam / 2))

            Dim cPtIntersection As New ICAOCommon.ICVector4d
            cPtIntersection.Copy(m_cPtStart)
            ' m_cPtDir is a unit vector, so the point moves exactly dblAddOn along the axis.
            cPtIntersection.MoveAlongVector(m_cPtDir, dblAddOn)

            cPtInt = cPtIntersection
        Else

        End If

        Return cPtInt
    End Function
    ''' <summary>
    ''' A shape counts as a tube when its first variable component has the name "IPROLibrary" at
    ''' index 1 and "Pipes\Pipes.ini" at index 2. A shape with no variable component returns False.
    ''' </summary>
    Private Function IsValidTube(ByVal objShape As Object) As Boolean
        ' check to see if it has the right characteristic values to qualify as a tube
        Dim bRet As Boolean = False
        Dim val As Object
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            val = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If val.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPROLibrary" Then
                If val.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = "Pipes\Pipes.ini" Then
                    bRet = True
                End If
            End If
        End If

        Return bRet

    End Function
    ''' <summary>
    ''' The tube axis runs along local Z from the origin to (0,0,L). Both ends are mapped through
    ''' the shape's matrix, and the caller's vectors are replaced by the results.
    ''' </summary>
    Private Sub GetFinalPoints(ByVal objShapeTube As Object, ByRef cVecStart As ICAOCommon.ICVector4d, ByRef cVecEnd As ICAOCommon.ICVector4d)
        '@ calculates Start and End points of the tube in Main Assy. coordinate system
        Dim cMtx As ICAOCommon.ICMatrix4d = Utils.GetMtrxOfShape(objShapeTube)

        cVecStart.SetPosition(0, 0, 0)
        cVecEnd.SetPosition(0, 0, m_dblLen)
        cVecStart = cMtx.MultiplyByPoint(cVecStart)
        cVecEnd = cMtx.MultiplyByPoint(cVecEnd)

    End Sub
    ''' <summary>
    ''' Same calculation as GetFinalPoints, but through the global matrix of the shape.
    ''' </summary>
    Private Sub GetGlobalFinalPoints(ByVal objShapeTube As Object, ByRef cVecStart As ICAOCommon.ICVector4d, ByRef cVecEnd As ICAOCommon.ICVector4d)
        '@ calculates Start and End points of the tube in global coordinate system
        Dim cMtx As ICAOCommon.ICMatrix4d = Utils.GetGlobalMtrxOfShape(objShapeTube)

        cVecStart.SetPosition(0, 0, 0)
        cVecEnd.SetPosition(0, 0, m_dblLen)
        cVecStart = cMtx.MultiplyByPoint(cVecStart)
        cVecEnd = cMtx.MultiplyByPoint(cVecEnd)

    End Sub
    ''' <summary>
    ''' Two paths: the add-in build asks the licence object for the add-in licence type, and the
    ''' other build checks a .lic file in the application folder. SilentMode is switched off before
    ''' either check.
    ''' </summary>
    Private Function VerifyLicense() As Boolean

        'verify XT license
        Dim objLic As New IPROMain.IPROLic
        Dim lRet As Long = 0
        Dim lPassword As Long = 0
        Dim bRet As Boolean = False
        If objLic.IsIronCADAddinVersion Then
            'for IronCAD version just verify if IPROXT is enabled
            objLic.SilentMode = False

            ' Only Full and Trial pass; any other result leaves bRet False, since there is no Case
            ' Else.
            Select Case objLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bRet = True
                Case IPROMain.IPROLic.LicenseAddinType.Trial
                    bRet = True
            End Select
        Else
            objLic.SilentMode = False
            ' The returned value minus the password from the ByRef argument must equal a fixed
            ' constant exactly; any other value fails.
            lRet = objLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", lPassword)
            If lRet - lPassword <> 15061985 Then
                bRet = False
            Else
                bRet = True
            End If
        End If
        objLic = Nothing
        Return bRet

    End Function

    ''' <summary>
    ''' The ray starts at cPtInt and points away from either the element's start (iDir = 0) or its
    ''' end. The result is Nothing when no other element qualifies.
    ''' </summary>
    Private Function GetElementsConnected(ByVal cIZElmMain As IZElement, ByVal cPtInt As interop.ICApiIronCAD.IZMathPoint, ByVal dSearchRadius As Double, _
                                          ByVal dLen As Double, ByVal iDir As Integer) As IZElement()

        'DESCRIPTION
        'This procedure gets the elements hit by a ray cast from a point of the main element
        'ARGUMENTS
        'IN cIZElmMain          'Element the ray belongs to
        '   cPtInt              'Origin of the ray
        '   dSearchRadius       ' Search radius for the ray
        '   dLen                ' Length of the main element
        '   iDir                ' 0 to direct the ray away from the start point, otherwise away from the end point
        '   {out]               'array of elements hit by the ray
        Dim cIZDoc As IZSceneElement = cIZElmMain
        Dim adJoinedElements() As IZElement


        'use new CNC search method to find all intersection points with all elements
        Dim cZVectorDirection As interop.ICApiIronCAD.IZMathVector
        ' Dim values are the X and Y Axis.
        Dim adValues(2) As Double
        ' m_cIZBase also implements the math utility interface used to create points and vectors.
        Dim cZmathUtility As interop.ICApiIronCAD.IZMathUtility = m_cIZBase
        Dim cZMToGlobal As interop.ICApiIronCAD.IZMathMatrix
        cZMToGlobal = cIZDoc.GetTransformToGlobal
        Dim dX, dy, dz As Double
        ' The start point is the translation of the element's global transform, i.e. its local
        ' origin in global coordinates.
        cZMToGlobal.GetTranslation(dX, dy, dz)
        adValues(0) = dX
        adValues(1) = dy
        adValues(2) = dz
        Dim cPtStart As interop.ICApiIronCAD.IZMathPoint
        cPtStart = cZmathUtility.CreateMathPoint(adValues)
        adValues(0) = 0
        adValues(1) = 0
        adValues(2) = dLen
        Dim cPtEnd As interop.ICApiIronCAD.IZMathPoint
        cPtEnd = cZmathUtility.CreateMathPoint(adValues)
        ' TransformBy changes the points in place, so the cPtInt object passed by the caller is
        ' left in global coordinates afterwards.
        cPtEnd.TransformBy(cZMToGlobal)
        cPtInt.TransformBy(cZMToGlobal)

        If iDir = 0 Then
            'use the start point
            adValues(0) = cPtInt.X - cPtStart.X
            adValues(1) = cPtInt.Y - cPtStart.Y
            adValues(2) = cPtInt.Z - cPtStart.Z
        Else
            'use the end point
            adValues(0) = cPtInt.X - cPtEnd.X
            adValues(1) = cPtInt.Y - cPtEnd.Y
            adValues(2) = cPtInt.Z - cPtEnd.Z
        End If
        ' Length of the direction vector. Vectors of 0.00001 or shorter are left unnormalized.
        Dim dD As Double = System.Math.Pow(System.Math.Pow(adValues(0), 2) + System.Math.Pow(adValues(1), 2) + System.Math.Pow(adValues(2), 2), 0.5)
        If dD > 0.00001 Then
            adValues(0) = adValues(0) * (1 / dD)
            adValues(1) = adValues(1) * (1 / dD)
            adValues(2) = adValues(2) * (1 / dD)
        End If

        cZVectorDirection = cZmathUtility.CreateMathVector(adValues)
        Dim cCnCt As New ZRayTestContext
        'This Search method retrieves both points in a ray test
        Dim cZRayTestResult As interop.ICApiIronCAD.IZRayTestResult
        Dim cZRayTestEntityResult As interop.ICApiIronCAD.IZRayTestEntityResult
        Dim cArray As interop.ICApiIronCAD.IZArray
        Dim pElmRet As interop.ICApiIronCAD.IZElement
        Dim lCount As Long
        cZRayTestResult = Nothing
        Dim cIZDocUtil As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBase.ActiveDoc
        'The search engine retrieves the points from ALL components of assembly (ie Blocker pads, devices, etc.)

        cCnCt.MaxHitNumber = 100
        cCnCt.RayDirection = cZVectorDirection
        cCnCt.RayPoint = cPtInt
        cCnCt.RayRadius = dSearchRadius
        cCnCt.RayTestRequestTypes = 22

        ' RayTest returns an IZArray whose size comes back through the ByRef argument of Count.
        cArray = cIZDocUtil.RayTest(cCnCt)
        If Not cArray Is Nothing Then
            cArray.Count(lCount)
            For intI As Integer = 0 To lCount - 1
                cArray.Get(intI, cZRayTestResult)
                If Not cZRayTestResult Is Nothing Then
                    cZRayTestEntityResult = cZRayTestResult
                    ' Debug.Print only produces output in debug builds.
                    Debug.Print(cZRayTestResult.NormalDirection.X & "  " & cZRayTestResult.NormalDirection.Y & "   " & cZRayTestResult.NormalDirection.Z)
                    Debug.Print(cZRayTestResult.HitElement.Name)
                    ' Hits on the main element itself are skipped.
                    If cIZElmMain.Id <> cZRayTestResult.HitElement.Id Then
                        'check for direction of the ray

                        Dim cPtInt1 As ICAOCommon.ICVector4d
                        Dim cPtPos1 As ICAOCommon.ICVector4d

                        ' The hit point is converted to global coordinates so it can be compared
                        ' with the global ray origin.
                        Dim cRes As interop.ICApiIronCAD.IZMathPoint = GetGlobalCoordinates(cZRayTestResult)

                        'Check if it is on the same position

                        Dim dHitDist As Double = System.Math.Pow(System.Math.Pow(cRes.X - cPtInt.X, 2) + System.Math.Pow(cRes.Y - cPtInt.Y, 2) + System.Math.Pow(cRes.Z - cPtInt.Z, 2), 0.5)

                        ' Vector from the hit back to the ray origin, scaled by 1/dD. It is
                        ' normalized at 410, so the scale does not matter. When the hit lies on
                        ' the origin, adValues keep their previous contents.
                        If dHitDist > 0.00001 Then
                            adValues(0) = (cPtInt.X - cRes.X) * (1 / dD)
                            adValues(1) = (cPtInt.Y - cRes.Y) * (1 / dD)
                            adValues(2) = (cPtInt.Z - cRes.Z) * (1 / dD)
                        End If
                        Dim cVectorDirection1 As interop.ICApiIronCAD.IZMathVector = cZmathUtility.CreateMathVector(adValues)

                        cPtInt1 = New ICAOCommon.ICVector4d
                        cPtPos1 = New ICAOCommon.ICVector4d

                        cPtInt1.SetPosition(cZVectorDirection.X, cZVectorDirection.Y, cZVectorDirection.Z)
                        cPtPos1.SetPosition(cVectorDirection1.X, cVectorDirection1.Y, cVectorDirection1.Z)
                        cPtPos1.Normalize()
                        Dim blnInOppositeDir As Boolean = False

                        ' Together with the check at 419, blnInOppositeDir ends up True exactly
                        ' when the two directions are colinear in the same direction.
                        If cPtInt1.GetColinearStatus(cPtPos1) = ICAOCommon.ICVector4d.ICColinearStatus.icColinearSameDirection Then
                            Dim dAngle As Double = cPtInt1.AngleBetween(cPtPos1)
                            If dAngle < 90 Then
                                blnInOppositeDir = True
                            End If
                        End If
                        If cPtInt1.GetColinearStatus(cPtPos1) = ICAOCommon.ICVector4d.ICColinearStatus.icColinearSameDirection Then
                            blnInOppositeDir = True
                        End If
                        If blnInOppositeDir Then
                            ' The first kept hit creates the array. Later hits are appended only
                            ' when no entry already has the same Id; bEleNotFound is True when a
                            ' match is found.
                            If adJoinedElements Is Nothing Then
                                System.Array.Resize(Of IZElement)(adJoinedElements, 1)
                                adJoinedElements(0) = cZRayTestResult.HitElement
                            Else
                                Dim bEleNotFound As Boolean = False
                                Dim cIZEle As IZElement
                                For i As Integer = 0 To adJoinedElements.Length - 1
                                    cIZEle = adJoinedElements(i)
                                    If cIZEle.Id = cZRayTestResult.HitElement.Id Then
                                        bEleNotFound = True
                                        Exit For
                                    End If
                                Next
                                If Not bEleNotFound Then
                                    Array.Resize(adJoinedElements, adJoinedElements.Length + 1)
                                    adJoinedElements(adJoinedElements.Length - 1) = cZRayTestResult.HitElement

                                End If
                            End If
                        End If

                    End If
                End If
            Next
        End If
        Return adJoinedElements

    End Function
    ''' <summary>
    ''' Treats HitPoint as local to the hit element and maps it to global coordinates with that
    ''' element's transform.
    ''' </summary>
    Private Function GetGlobalCoordinates(ByVal cZrayResult As interop.ICApiIronCAD.IZRayTestResult) As interop.ICApiIronCAD.IZMathPoint
        Dim cElmHit As interop.ICApiIronCAD.IZSceneElement = cZrayResult.HitElement

        Dim adValues(2) As Double
        Dim cZMathUtility As interop.ICApiIronCAD.IZMathUtility = m_cIZBase
        Dim cZMToGlobal As interop.ICApiIronCAD.IZMathMatrix
        cZMToGlobal = cElmHit.GetTransformToGlobal
        adValues(0) = cZrayResult.HitPoint.X
        adValues(1) = cZrayResult.HitPoint.Y
        adValues(2) = cZrayResult.HitPoint.Z
        Dim cPtHit As interop.ICApiIronCAD.IZMathPoint = cZMathUtility.CreateMathPoint(adValues)
        cPtHit.TransformBy(cZMToGlobal)
        Return cPtHit


    End Function
    ''' <summary>
    ''' Reads the expressions of the shape's first position component. Returns True when any
    ''' translation or rotation-axis expression is non-empty; strRAngle is returned but does not
    ''' count toward the result.
    ''' </summary>
    Private Function GetShapePositionExpression(ByVal shape As Object, ByRef strX As String, ByRef strY As String, ByRef strZ As String, _
                                                ByRef strRX As String, ByRef strRY As String, ByRef strRZ As String, ByRef strRAngle As String) As Boolean
        Dim blnExp As Boolean

        Dim objPositionAnchorComponent As Object

        objPositionAnchorComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        strX = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).expression
        strY = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).expression
        strZ = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).expression

        strRX = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Expression
        strRY = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Expression
        strRZ = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Expression
        strRAngle = objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Expression
        If strX <> "" Or strY <> "" Or strZ <> "" Or strRX <> "" Or strRY <> "" Or strRZ <> "" Then
            blnExp = True

        End If
        Return blnExp
    End Function
    ''' <summary>
    ''' Only non-empty strings are written, so passing "" leaves that expression as it is; this
    ''' method cannot clear an expression.
    ''' </summary>
    Private Sub SetShapePositionExpression(ByVal shape As Object, ByVal strX As String, ByVal strY As String, ByVal strZ As String, _
                                                ByVal strRX As String, ByVal strRY As String, ByVal strRZ As String, ByVal strRAngle As String)

        Dim objPositionAnchorComponent As Object
        objPositionAnchorComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        If strX <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).expression = strX
        End If
        If strY <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).expression = strY
        End If
        If strZ <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).expression = strZ
        End If
        If strRX <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Expression = strRX
        End If
        If strRY <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Expression = strRY
        End If
        If strRZ <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Expression = strRZ
        End If
        If strRAngle <> "" Then
            objPositionAnchorComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Expression = strRAngle
        End If
    End Sub
    ''' <summary>
    ''' Copies 16 values row by row into a 4x4 matrix whose last row holds the translation. mtx must
    ''' have at least 16 elements.
    ''' </summary>
    Private Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim dblMmtx(3, 3) As Double
        Dim unit As New ICAOCommon.UnitUtils
        Dim ICmtx As New ICAOCommon.ICMatrix4d
        ' The page tells UnitUtils what "page units" means for the conversion below.
        unit.Page = objPage

        dblMmtx(0, 0) = mtx(0)
        dblMmtx(0, 1) = mtx(1)
        dblMmtx(0, 2) = mtx(2)
        dblMmtx(0, 3) = mtx(3)

        dblMmtx(1, 0) = mtx(4)
        dblMmtx(1, 1) = mtx(5)
        dblMmtx(1, 2) = mtx(6)
        dblMmtx(1, 3) = mtx(7)

        dblMmtx(2, 0) = mtx(8)
        dblMmtx(2, 1) = mtx(9)
        dblMmtx(2, 2) = mtx(10)
        dblMmtx(2, 3) = mtx(11)

        ' Only the translation row is converted, from millimetres to page units; the rotation
        ' terms have no unit and are copied as they are.
        dblMmtx(3, 0) = unit.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMmtx(3, 1) = unit.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        dblMmtx(3, 2) = unit.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        ' The last element is copied without conversion.
        dblMmtx(3, 3) = mtx(15)

        ICmtx.SetMatrix(dblMmtx)
        Return ICmtx
    End Function
End Class
