' Reads, writes and collects the named numeric parameters held in the parameter components of
' shapes. The single-shape helpers always work on the first triParameters component of a shape.
' The Set helpers and EvaluateParameterExpression create that component when the shape has none.
' GetParamsInShape sends a shape to a part, assembly or internal-shape walker by its Type, and the
' walkers gather parameter components into a caller's ArrayList. CopyParamExpressions,
' PrintParamExpressions and AreThereParameters are built on that walk.
Imports DordaTra

Public Module ParamUtils

#Region "Parametric Lookup Modules"
    ''' <summary>
    ''' Evaluates an expression in the context of the shape's first parameter component by putting
    ''' it on a throwaway length parameter and reading the result back. If no component can be
    ''' obtained, dVal is never assigned and 0 is returned.
    ''' </summary>
    Public Function EvaluateParameterExpression(ByVal objShape As Object, ByVal strExpr As String) As Double
        Dim lParamId As Long
        Dim dVal As Double
        Dim objParamSC As Object

        ' A shape with no parameter component gets one here, and it stays on the shape after the
        ' function returns.
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count = 0 Then
            objParamSC = objShape.Components(EyeShapeComponentTypes.triParameters).Add()
        Else
            objParamSC = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
        End If

        If Not (objParamSC Is Nothing) Then
            ' The temporary parameter is named "_TEMP", so any names the expression refers to are
            ' resolved against the other parameters of this same component.
            lParamId = objParamSC.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, "_TEMP", 0)
            objParamSC.ParameterExpression(lParamId) = strExpr
            dVal = objParamSC.ParameterValue(lParamId)
            ' The helper parameter is deleted after its value is read, so the component keeps the
            ' parameters it had before the call.
            objParamSC.DeleteParameter(lParamId)
        End If
        EvaluateParameterExpression = dVal
    End Function
    ''' <summary>
    ''' Looks up a parameter by name and returns its id, or -1 when the shape has no parameter
    ''' component or no name matches. On a match, dValue and dExpression are written back through
    ''' ByRef. The first match in component order wins.
    ''' </summary>
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByRef dValue As Double = 0, Optional ByRef dExpression As String = "") As Long
        Dim objComponent As Object
        Dim idx As Integer, lParam As Long

        GetParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
            For idx = 1 To objComponent.NumberOfParameters
                lParam = objComponent.GetParameterAt(idx)
                ' The comparison lowercases both sides, so "Width" matches "width" here, unlike
                ' the exact comparisons in DoesParameterExist and the Set helpers.
                If objComponent.ParameterName(lParam).ToString.ToLower = strParName.ToLower Then
                    dExpression = objComponent.ParameterExpression(lParam)
                    dValue = objComponent.ParameterValue(lParam)
                    GetParamInShape = lParam
                    Exit Function
                End If
            Next idx
        End If
    End Function

    ''' <summary>
    ''' Returns True on the first parameter whose name equals strParName exactly, case included. A
    ''' shape without a parameter component gives False and is not changed.
    ''' </summary>
    Public Function DoesParameterExist(ByVal objShape As Object, ByVal strParName As String) As Boolean
        Dim objComponent As Object
        Dim idx As Integer, lParam As Long

        DoesParameterExist = False
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
            For idx = 1 To objComponent.NumberOfParameters
                lParam = objComponent.GetParameterAt(idx)
                ' This is a case-sensitive match, so a name that GetParamInShape finds may still
                ' give False here.
                If objComponent.ParameterName(lParam) = strParName Then
                    DoesParameterExist = True
                    Exit Function
                End If
            Next idx
        End If
    End Function

    ''' <summary>
    ''' Updates or creates an angle parameter by exact name and returns its id. The result is -1
    ''' only when no parameter component could be obtained. When both a value and a non-empty
    ''' expression are given, the expression is applied and the value is ignored for an existing
    ''' parameter.
    ''' </summary>
    Public Function SetAngularParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByVal dValue As Double = 0, Optional ByVal dExpression As String = "") As Long
        Dim objComponent As Object
        Dim idx As Integer, lParam As Long
        SetAngularParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count = 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Add()
        Else
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
        End If
        If Not (objComponent Is Nothing) Then
            For idx = 1 To objComponent.NumberOfParameters
                lParam = objComponent.GetParameterAt(idx)
                If objComponent.ParameterName(lParam) = strParName Then
                    ' An existing parameter keeps its type; only its expression or value changes,
                    ' so a name already used by a length parameter is updated in place, not turned
                    ' into an angle.
                    If Not dExpression = "" Then
                        objComponent.ParameterExpression(lParam) = dExpression
                    Else
                        objComponent.ParameterValue(lParam) = dValue
                    End If
                    SetAngularParamInShape = lParam
                    Exit Function
                End If
            Next idx

            ' A new parameter is created with dValue first. A non-empty expression then replaces
            ' it, so for dValue 5 with expression "" the parameter holds 5.
            lParam = objComponent.CreateNewParameter(EyeParameterTypes.triParameterTypeAngle, strParName, dValue)
            If Not dExpression = "" Then
                objComponent.ParameterExpression(lParam) = dExpression
            End If
            SetAngularParamInShape = lParam
        End If

    End Function

    ''' <summary>
    ''' Same find-or-create flow as SetAngularParamInShape, but a missing parameter is created with
    ''' the length type. The result is -1 only when no parameter component exists or can be added.
    ''' </summary>
    Public Function SetLengthParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByVal dValue As Double = 0, Optional ByVal dExpression As String = "") As Long
        Dim objComponent As Object
        Dim idx As Integer, lParam As Long
        SetLengthParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count = 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Add()
        Else
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
        End If
        If Not (objComponent Is Nothing) Then
            For idx = 1 To objComponent.NumberOfParameters
                lParam = objComponent.GetParameterAt(idx)
                If objComponent.ParameterName(lParam) = strParName Then
                    If Not dExpression = "" Then
                        objComponent.ParameterExpression(lParam) = dExpression
                    Else
                        objComponent.ParameterValue(lParam) = dValue
                    End If
                    SetLengthParamInShape = lParam
                    Exit Function
                End If
            Next idx

            lParam = objComponent.CreateNewParameter(EyeParameterTypes.triParameterTypeLength, strParName, dValue)
            If Not dExpression = "" Then
                objComponent.ParameterExpression(lParam) = dExpression
            End If
            SetLengthParamInShape = lParam
        End If

    End Function

    ''' <summary>
    ''' Same find-or-create flow for scalar parameters. dValue is an Integer here, so callers cannot
    ''' pass a fractional value through this argument, though an expression can still produce one.
    ''' </summary>
    Public Function SetScalarParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByVal dValue As Integer = 0, Optional ByVal dExpression As String = "") As Long
        Dim objComponent As Object
        Dim idx As Integer, lParam As Long
        SetScalarParamInShape = -1
        If objShape.Components(EyeShapeComponentTypes.triParameters).Count = 0 Then
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Add()
        Else
            objComponent = objShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
        End If
        If Not (objComponent Is Nothing) Then
            For idx = 1 To objComponent.NumberOfParameters
                lParam = objComponent.GetParameterAt(idx)
                If objComponent.ParameterName(lParam) = strParName Then
                    If Not dExpression = "" Then
                        objComponent.ParameterExpression(lParam) = dExpression
                    Else
                        objComponent.ParameterValue(lParam) = dValue
                    End If
                    SetScalarParamInShape = lParam
                    Exit Function
                End If
            Next idx

            lParam = objComponent.CreateNewParameter(EyeParameterTypes.triParameterTypeScalar, strParName, dValue)
            If Not dExpression = "" Then
                objComponent.ParameterExpression(lParam) = dExpression
            End If
            SetScalarParamInShape = lParam
        End If

    End Function

#End Region

#Region "Parametric Navigator"
    'Description: This function collects the parameter components of a shape object
    '             in an ArrayList object.
    '
    '    Function: GetParamsInShape
    '       Input: pShape:            Part or Assembly object
    '               cArrayParam:      ArrayList object where the parameters will be stored in.
    '               bTraverseShapes:  Flag Defining if searching should go through shape components
    '                                 of assembly and part shapes.
    '
    '      Output: Number of Parameters in shape retrieved and stored in the ArrayList object
    '--------------------------------------------------------------------------------------------------
    Public Function GetParamsInShape(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseShapes As Boolean) As Integer
        Dim iNum As Integer = 0
        ' A Nothing shape falls through, and the function returns its default of 0 without
        ' touching cArrayParam.
        If Not (pShape Is Nothing) Then
            ' GoTo different routines depending of the Shape Type
            If pShape.Type = EyeShapeTypes.triCompoundShape Then
                ' triCompoundShape is walked as a part, triGroupShape as an assembly, and every
                ' other type as an internal shape.
                GetParamsInShape = GetParamsInPart(pShape, cArrayParam, bTraverseShapes)
            ElseIf pShape.Type = EyeShapeTypes.triGroupShape Then
                GetParamsInShape = GetParamsInAssembly(pShape, cArrayParam, bTraverseShapes)
            Else
                GetParamsInShape = GetParamsInIntlShape(pShape, cArrayParam, bTraverseShapes)
            End If
            iNum = GetParamsInShape
        End If
    End Function

    '     Traverse through part to find internal shape and get the shape's parameters
    '-----------------------------------------------------------------------------------------
    Private Function GetParamsInPart(ByVal pShape As Object, ByVal cArrayParam As ArrayList, _
                                     ByVal bTraverseTreeShape As Boolean) As Integer
        ' The return counts parameters, not components, so it can differ from the number of
        ' entries added to cArrayParam.
        Dim iNumParams As Integer
        Dim i As Integer
        Dim cShapes As Object

        ' Get parameters in part solid objects
        If pShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            ' Only the first parameter component of the part is read, and it is added to the list
            ' only when it holds at least one parameter.
            Dim pSC As Object = pShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
            If pSC.NumberOfParameters > 0 Then
                iNumParams = pSC.NumberOfParameters
                cArrayParam.Add(pSC)
                printParamsName(pSC)
            End If
        End If
        ' Get shape from each tree shape component and GetParamsInIntlShape
        If bTraverseTreeShape Then
            If pShape.Components(EyeShapeComponentTypes.triHistory).Count > 0 Then
                ' With traversal on, each shape under the first triHistory component is read as an
                ' internal shape, and its count is added to the part's total.
                cShapes = pShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes
                For i = 1 To cShapes.Count
                    Dim pShape2 As Object = cShapes.Item(i)
                    iNumParams = iNumParams + GetParamsInIntlShape(pShape2, cArrayParam, bTraverseTreeShape)
                Next i
            End If
        End If
        GetParamsInPart = iNumParams
    End Function
    '     Traverse through internal shape and get the shape's parameters
    '-----------------------------------------------------------------------------------------
    Private Function GetParamsInIntlShape(ByVal objIntlShape As Object, ByVal cArrayParam As ArrayList, _
                                          ByVal bTraverseTreeShape As Boolean) As Integer
        ' The function's own return value serves as the running total for every component it finds
        ' below.
        GetParamsInIntlShape = 0
        'Must get the shape component internal shape for hole SCs
        Dim i As Integer
        Dim pSC As Object
        Dim cObject As Object
        Dim pOBJ As Object
        ' Get paramters in base SC (not subtractor extruded or revolved as holes)
        If objIntlShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            ' Unlike the part and assembly walkers, this adds the component to the list even when
            ' it holds zero parameters, so the list can gain entries that add nothing to the
            ' count.
            pSC = objIntlShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
            GetParamsInIntlShape = GetParamsInIntlShape + pSC.NumberOfParameters
            cArrayParam.Add(pSC)
            printParamsName(pSC)
        End If
        ' Get Hole parameters
        If bTraverseTreeShape Then
            ' first get into extruded holes
            If objIntlShape.Components(EyeShapeComponentTypes.triProfile).Count > 0 Then
                ' Every triProfile component is visited, and the parameters come from the shape
                ' returned by its Profile property, not from the component itself.
                For i = 1 To objIntlShape.Components(EyeShapeComponentTypes.triProfile).Count
                    pSC = objIntlShape.Components(EyeShapeComponentTypes.triProfile).Item(i)
                    pOBJ = pSC.Profile
                    If pOBJ.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pSC = pOBJ.Components(EyeShapeComponentTypes.triParameters).Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pSC.NumberOfParameters
                        cArrayParam.Add(pSC)
                        printParamsName(pSC)
                    End If
                Next i
            End If

            ' next get into revolved holes
            If objIntlShape.Components(EyeShapeComponentTypes.triPathSweep).Count > 0 Then
                ' triPathSweep components are handled the same way through their Profile shape,
                ' after all triProfile components, so list order is profiles first, then sweeps.
                For i = 1 To objIntlShape.Components(EyeShapeComponentTypes.triPathSweep).Count
                    pSC = objIntlShape.Components(EyeShapeComponentTypes.triPathSweep).Item(i)
                    pOBJ = pSC.Profile
                    If pOBJ.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pSC = pOBJ.Components(EyeShapeComponentTypes.triParameters).Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pSC.NumberOfParameters
                        cArrayParam.Add(pSC)
                        printParamsName(pSC)
                    End If
                Next i
            End If

            ' then get into the inner shapes
            If objIntlShape.Components(EyeShapeComponentTypes.triProfileGroup).Count > 0 Then
                ' Only the first triProfileGroup component is read, and within it only shapes of
                ' type triProfileShape are checked for parameters.
                cObject = objIntlShape.Components(EyeShapeComponentTypes.triProfileGroup).Item(1)
                For i = 1 To cObject.Shapes(EyeShapeTypes.triProfileShape).Count
                    pOBJ = cObject.Shapes(EyeShapeTypes.triProfileShape).Item(i)
                    If pOBJ.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
                        pSC = pOBJ.Components(EyeShapeComponentTypes.triParameters).Item(1)
                        GetParamsInIntlShape = GetParamsInIntlShape + pSC.NumberOfParameters
                        cArrayParam.Add(pSC)
                        printParamsName(pSC)
                    End If
                Next i
            End If
        End If

    End Function

    '     Traverse through Assembly to find shapes object and get the shape's parameters
    '-----------------------------------------------------------------------------------------
    Private Function GetParamsInAssembly(ByVal pShape As Object, ByVal cArrayParam As ArrayList, _
                                         ByVal bTraverseTreeShape As Boolean) As Integer

        ' Recurses into child assemblies and sends other children to GetParamsInPart. Shapes whose
        ' link collection was already seen in this call are skipped.
        Dim i As Integer
        Dim cShapes As Object
        Dim shape As Object
        Dim iNumParams As Integer
        ' The link table starts with slots 0 to 5 and is grown by isShapeLinked. It belongs to
        ' this call only, so a nested GetParamsInAssembly starts with an empty table of its own.
        Dim cObjectLinks(5) As Object

        Dim pSC As Object
        ' Get paramters in base SC
        If pShape.Components(EyeShapeComponentTypes.triParameters).Count > 0 Then
            pSC = pShape.Components(EyeShapeComponentTypes.triParameters).Item(1)
            If pSC.NumberOfParameters > 0 Then
                iNumParams = pSC.NumberOfParameters
                cArrayParam.Add(pSC)
                printParamsName(pSC)
            End If
        End If
        ' Get shape from each tree shape component and get its parameters
        If bTraverseTreeShape Then
            ' Children come from the Shapes of the first triGroup component only, and they are
            ' read only when traversal is requested.
            If pShape.Components(EyeShapeComponentTypes.triGroup).Count > 0 Then
                cShapes = pShape.Components(EyeShapeComponentTypes.triGroup).Item(1).Shapes
                For i = 1 To cShapes.Count
                    shape = cShapes.Item(i)

                    ' Verify shape has not been linked before
                    If isShapeLinked(shape, cObjectLinks) = False Then
                        ' A child of type 1 is walked as an assembly, and any other child is
                        ' passed to GetParamsInPart.
                        If shape.Type = EyeShapeTypes.triGroupShape Then
                            iNumParams = iNumParams + GetParamsInAssembly(shape, cArrayParam, bTraverseTreeShape)
                        Else
                            iNumParams = iNumParams + GetParamsInPart(shape, cArrayParam, bTraverseTreeShape)
                        End If
                    End If
                Next i
            End If
        End If

        GetParamsInAssembly = iNumParams
    End Function

    '     Check if shape is already linked
    '-----------------------------------------------------------------------------------------
    Private Function isShapeLinked(ByVal objShape As Object, ByRef objLinks() As Object) As Boolean
        ' Returns True when the shape's name and system name appear in a link collection already
        ' recorded in objLinks. Otherwise it records the shape's own link collection in the first
        ' empty slot and returns False. Shapes with no links return False and are never recorded,
        ' so they are always walked.
        Dim lSearchCnt As Long = 0
        Dim lCnt As Long
        Dim objCurLink As Object

        ' Links(True) gives the link collection this check uses. A Nothing or empty collection
        ' skips both the search and the recording.
        objCurLink = objShape.Links(True)
        If Not (objCurLink Is Nothing) Then
            If objCurLink.Count > 0 Then
                ' The recorded collections fill slots 0, 1, 2 and so on, so the first Nothing slot
                ' ends the search. For the first linked child, slot 0 is Nothing, the loop is
                ' skipped, and its collection goes into slot 0.
                Do While Not (objLinks(lSearchCnt) Is Nothing)
                    For lCnt = 1 To objLinks(lSearchCnt).Count
                        ' A match needs both Name and SystemName to be equal, so two shapes that
                        ' share only a name are treated as distinct.
                        If objLinks(lSearchCnt).Item(lCnt).Name = objShape.Name And objLinks(lSearchCnt).Item(lCnt).SystemName = objShape.SystemName Then
                            isShapeLinked = True
                            Exit Function
                        End If
                    Next lCnt
                    lSearchCnt += 1
                    ' The array grows before the next slot is read. With slots 0 to 5, after
                    ' scanning slot 4 the counter is 5, which is at least UBound 5, so the array
                    ' becomes 0 to 10 with the contents kept.
                    If lSearchCnt >= UBound(objLinks) Then
                        ReDim Preserve objLinks(lSearchCnt + 5)
                    End If
                Loop
                ' Because objLinks is ByRef, the recorded collection and any growth are seen by
                ' the caller's table for the next child.
                objLinks(lSearchCnt) = objCurLink
            End If
        End If

    End Function

    Private Sub printParamsName(ByVal pParamSC As Object)
    End Sub

    ''' <summary>
    ''' Collects parameter components from both shapes with full traversal and pairs them by list
    ''' position. Each non-empty source expression is then written to the destination under the same
    ''' parameter id. This relies on both walks producing components in matching order, with at
    ''' least as many destination entries as source entries.
    ''' </summary>
    Public Sub CopyParamExpressions(ByVal objSource As Object, ByVal objDest As Object)
        Dim cSourceParams As ArrayList
        Dim cDestParams As ArrayList
        Dim i As Integer, lSource As Long, j As Integer
        Dim strExpression As String
        Dim strParamName As String

        cSourceParams = New ArrayList
        cDestParams = New ArrayList
        GetParamsInShape(objSource, cSourceParams, True)
        GetParamsInShape(objDest, cDestParams, True)

        ' objSource and objDest are reused for the paired components; the caller's shape
        ' references are not affected because they are passed ByVal.
        For j = 0 To cSourceParams.Count - 1
            objSource = cSourceParams.Item(j)
            objDest = cDestParams.Item(j)

            For i = 1 To objSource.NumberOfParameters
                lSource = objSource.GetParameterAt(i)
                strParamName = objSource.ParameterName(lSource)
                strExpression = objSource.ParameterExpression(lSource)
                If Not strExpression = "" Then
                    ' The source id is used directly on the destination component, so the two
                    ' components must number their parameters the same way. Empty source
                    ' expressions leave the destination value as it is.
                    objDest.ParameterExpression(lSource) = strExpression
                End If
            Next i
        Next j
    End Sub

    ''' <summary>
    ''' Walks the shape with full traversal and writes each non-empty parameter expression to the
    ''' debug output, in the order the walkers added the components.
    ''' </summary>
    Public Sub PrintParamExpressions(ByVal objSource As Object)
        Dim cSourceParams As ArrayList
        Dim cDestParams As ArrayList
        Dim i As Integer, lParam As Long, j As Integer
        Dim strExpression As String
        Dim strParamName As String

        cSourceParams = New ArrayList
        cDestParams = New ArrayList
        GetParamsInShape(objSource, cSourceParams, True)

        For j = 0 To cSourceParams.Count - 1
            objSource = cSourceParams.Item(j)

            For i = 1 To objSource.NumberOfParameters
                lParam = objSource.GetParameterAt(i)
                strParamName = objSource.ParameterName(lParam)
                strExpression = objSource.ParameterExpression(lParam)
                If Not strExpression = "" Then
                    ' Only the expression text is printed, so output lines cannot be tied back to
                    ' parameter names.
                    Debug.Print(strExpression)
                End If
            Next i
        Next j
    End Sub

    '--------------------------------------------------------------------------------------------------
    '    Function: AreThereParameters
    '       Input: pShape:   Part or Assembly object
    '      Output: True when the shape holds parameters
    '--------------------------------------------------------------------------------------------------
    Public Function AreThereParameters(ByVal pShape As Object) As Boolean
        ' Traversal is off, so only the shape's own first parameter component counts. A throwaway
        ' list receives it, and a total above zero means True.
        Return GetParamsInShape(pShape, New ArrayList, False) > 0
    End Function
#End Region
End Module
