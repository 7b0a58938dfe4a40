' Positions a steel part's anchor from the sizes of two profile shapes, finds the active extrude
' shape and its longest size-box height, and pushes the active-shape choice and length to every
' matching steel part in the parent assembly or the whole scene. Matching parts are found by
' recursively walking IZElement children; each gets one "_"-named extrude shape unsuppressed and
' the others suppressed. Connector transforms are saved as text in the "IPROSteelC_Attachments"
' attribute set of m_cIZElement by StoreAttachmentAttr and rebuilt as connectors by
' CreateAttachPointsReadingAttr. The methods share m_cIShapeList, m_objShapePart, m_cIZElement and
' m_strActiveIShapeName.
Imports DordaTra
Imports interop

Partial Public Class SelreZo

    Private Sub SetAnchorPosition(ByVal objMasterShape As Object, ByVal objSlaveShape As Object,
    ByVal cPlacement As Placement)
        ' Only placements attached at the start or end move the anchor; all others leave
        ' m_objShapePart unchanged.
        If cPlacement.AttachedToStart Or cPlacement.AttachedToEnd Then
            Dim ObjMasterIShape As Object
            Dim ObjSlaveIShape As Object
            Dim dMasterWith, dMasterHeight As Double
            Dim dSlaveWith, dSlaveHeight As Double
            Dim dStartTape, dEndTape As Double

            Debug.Print("Punto su Profilato esistente " & CStr(cPlacement.OverDropAttachPointIndex))
            Debug.Print("Punto su Profilato inserito  " & CStr(cPlacement.LandingAttachPointIndex))
            Debug.Print("")

            ' The master is always the first entry of m_cIShapeList.
            ObjMasterIShape = m_cIShapeList(0) 'le forme sono sisteme con _3 prima _2 prima _1.....
            ObjSlaveIShape = (GetIShapeSteel())(objMasterShape)

            ' If either shape cannot be resolved, no anchor coordinate is written.
            If ObjSlaveIShape Is Nothing Or ObjMasterIShape Is Nothing Then
                Exit Sub
            End If

            ' The width and height of each shape are read through GetSizeBox and drive every
            ' offset below.
            GetSizeBox(ObjMasterIShape, dMasterWith, dMasterHeight, dStartTape)
            GetSizeBox(ObjSlaveIShape, dSlaveWith, dSlaveHeight, dEndTape)

            'POSIZIONAMENTI FACCIA-FACCIA
            If cPlacement.LandingAttachPointIndex = 0 Then
                ' Face-to-face: the anchor shifts by half the size difference so both profiles
                ' stay centred. Example: slave width 100 and master width 60 give X = 20 for case
                ' 2 and X = -20 for case 4. Cases 6 to 9 repeat 4, 5, 2 and 3 with the same signs.
                Select Case cPlacement.OverDropAttachPointIndex
                    Case 2         'SX
                        Utils.SetShapeAnchorPositionX(m_objShapePart, (dSlaveWith - dMasterWith) / 2)
                    Case 3            'SUP
                        Utils.SetShapeAnchorPositionY(m_objShapePart, (dSlaveHeight - dMasterHeight) / 2)
                    Case 4         'DX
                        Utils.SetShapeAnchorPositionX(m_objShapePart, -(dSlaveWith - dMasterWith) / 2)
                    Case 5            'INF
                        Utils.SetShapeAnchorPositionY(m_objShapePart, -(dSlaveHeight - dMasterHeight) / 2)
                    Case 6            'AVANTI
                        Utils.SetShapeAnchorPositionX(m_objShapePart, -(dSlaveWith - dMasterWith) / 2)
                    Case 7
                        Utils.SetShapeAnchorPositionY(m_objShapePart, -(dSlaveHeight - dMasterHeight) / 2)
                    Case 8
                        Utils.SetShapeAnchorPositionX(m_objShapePart, (dSlaveWith - dMasterWith) / 2)
                    Case 9
                        Utils.SetShapeAnchorPositionY(m_objShapePart, (dSlaveHeight - dMasterHeight) / 2)
                End Select
            End If

            'POSIZIONAMENTI SU ESTREMITA TESTA-FACCIA SINISTRA
            If cPlacement.OverDropAttachPointIndex = 0 Then
                ' Head-to-face: the anchor moves along Z by half the slave width (cases 2 and 4)
                ' or half its height (cases 3 and 5). Example: slave height 80 gives Z = 40.
                Select Case cPlacement.LandingAttachPointIndex
                    Case 2
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveWith / 2)
                    Case 3
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveHeight / 2)
                    Case 4
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveWith / 2)
                    Case 5
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveHeight / 2)
                End Select
            End If

            'POSIZIONAMENTI SU ESTREMITA TESTA-FACCIA DESTRA
            If cPlacement.OverDropAttachPointIndex = 1 Then
                ' Same Z offsets as the branch above, for attach point 1 instead of 0.
                Select Case cPlacement.LandingAttachPointIndex
                    Case 2
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveWith / 2)
                    Case 3
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveHeight / 2)
                    Case 4
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveWith / 2)
                    Case 5
                        Utils.SetShapeAnchorPositionZ(m_objShapePart, dSlaveHeight / 2)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the largest size-box height among unsuppressed extrude shapes, or 0 when there are
    ''' none. Because the maximum starts at 0, negative heights also give 0. Example: heights 1200
    ''' and 800 give 1200.
    ''' </summary>
    Public Function getSizeboxLenghtOfComponent() As Double
        Dim obj_Steel_Iron As Object
        Dim obj_Comp As Object
        Dim dValue, dMaxValue As Double
        Dim intIndex As Integer

        getSizeboxLenghtOfComponent = 0

        dMaxValue = 0
        For intIndex = 0 To m_cIShapeList.Count - 1 'le forme sono sisteme con _3 prima _2 prima _1.....
            obj_Steel_Iron = m_cIShapeList(intIndex)
            If obj_Steel_Iron.suppressed = False And obj_Steel_Iron.type = (EyeShapeTypes.triExtrudeShape) Then
                ' Only the first size-box component of each shape is read.
                obj_Comp = obj_Steel_Iron.Components(EyeShapeComponentTypes.triSizeBox).Item(1)         'la forma ha una forma di riferimento e un componente col risultato
                dValue = obj_Comp.Variable(EyeSizeboxComponentVariables.triHeight).Value
                If dValue > dMaxValue Then
                    dMaxValue = dValue
                End If
            End If
        Next
        getSizeboxLenghtOfComponent = dMaxValue

    End Function

    ''' <summary>
    ''' Returns the name of the first unsuppressed extrude shape whose name begins with "_", in list
    ''' order, or "" when none qualifies.
    ''' </summary>
    Public Function getActiveIShapeName() As String
        Dim obj_Steel_Iron As Object
        Dim intIndex As Integer

        getActiveIShapeName = ""

        For intIndex = 0 To m_cIShapeList.Count - 1 'le forme sono sisteme con _3 prima _2 prima _1.....
            obj_Steel_Iron = m_cIShapeList(intIndex)
            If obj_Steel_Iron.suppressed = False And obj_Steel_Iron.type = (EyeShapeTypes.triExtrudeShape) Then
                If obj_Steel_Iron.name.StartsWith("_") Then
                    getActiveIShapeName = obj_Steel_Iron.name
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Passes True only when the parent of m_cIZElement is an assembly; ElaborateConfig walks the
    ''' parent's children either way if its type is assembly or unknown.
    ''' </summary>
    Public Sub ApplyConfigToAssembly()

        Dim cIZParent As ICApiIronCAD.IZElement

        cIZParent = m_cIZElement.GetParent()

        If cIZParent.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            ElaborateConfig(cIZParent, True)
        Else
            ElaborateConfig(cIZParent, False)
        End If
    End Sub
    ''' <summary>
    ''' Visits every top-level element of the active document, so all matching steel parts in the
    ''' scene take the current configuration.
    ''' </summary>
    Public Sub ApplyConfigToScene()

        Dim cIZSceneDoc As ICApiIronCAD.IZSceneDoc
        Dim cIZElement As ICApiIronCAD.IZElement

        cIZSceneDoc = m_cIZElement.Application.ActiveDoc
        cIZElement = cIZSceneDoc.GetFirstChild()
        While Not cIZElement Is Nothing
            ElaborateConfig(cIZElement, True)
            ' The loop relies on GetNextChild returning Nothing after the last child.
            cIZElement = cIZSceneDoc.GetNextChild()
        End While

    End Sub
    ''' <summary>
    ''' Reads numeric variable 5 of the first variable component. When that component is missing or
    ''' the value is 0, it falls back to getPreviousLenInCustomData, so 0 is treated as "no length
    ''' stored".
    ''' </summary>
    Private Function getPreviousLength(ByVal objShapePart As Object, ByVal cIZElement As ICApiIronCAD.IZElement) As Double

        Dim dDistanceX As Double
        Dim objSubSteel As Object

        getPreviousLength = 0


        If objShapePart.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            objSubSteel = objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)
            dDistanceX = objSubSteel.Variable(EyeVariableComponentVariables.triNumber, 5).Value
        End If

        If dDistanceX = 0 Then
            dDistanceX = getPreviousLenInCustomData(cIZElement)
        End If

        getPreviousLength = dDistanceX

    End Function
    ''' <summary>
    ''' For a steel part that matches the current group and profile model, the history shape named
    ''' m_strActiveIShapeName is unsuppressed and resized, and every other "_"-named extrude shape
    ''' is suppressed. Extrude shapes without a leading "_" keep their suppression state. Assemblies
    ''' and unknown elements are handled by recursing into their children.
    ''' </summary>
    Private Sub ElaborateConfig(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal bElaborateAssemblies As Boolean)
        Dim objSteel As Object
        Dim objShapeTransf As Object
        Dim dDistance As Double
        Dim objNextShape As Object, strShapeName As String
        Dim cIZChild As ICApiIronCAD.IZElement
        Dim objNextComponent As Object
        Dim nCompCount As Integer
        Dim nCompIndex As Integer

        If cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then
            ' The part is transformed into a shape on the page of m_objShapePart before the steel
            ' checks run.
            objShapeTransf = Utils.XformIZElementToTShape(m_objShapePart.page, cIZElement)
            objSteel = objShapeTransf.instanceshape
            Debug.Print(objSteel.name)
            If Utils.isAnIronPROSteel(objSteel) Then
                If VerifyCustomSteel(objSteel) Then
                    objNextShape = Nothing

                    ' The length is read once per part and applied only to the active shape.
                    dDistance = getPreviousLength(objSteel, cIZElement)

                    ' History shapes are indexed from 1 to Count.
                    nCompCount = objSteel.components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.count
                    For nCompIndex = 1 To nCompCount
                        ' An exception on one history shape is swallowed, so the loop moves on to
                        ' the next shape without stopping the part.
                        Try
                            objNextShape = objSteel.components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.item(nCompIndex)
                            If objNextShape.type = EyeShapeTypes.triExtrudeShape Then
                                strShapeName = objNextShape.name.ToString
                                If strShapeName.StartsWith("_") Then
                                    If strShapeName = m_strActiveIShapeName Then
                                        'campare da qui
                                        objNextShape.suppressed = False
                                        ' A length of 0 or less leaves the active shape's current
                                        ' size-box height unchanged.
                                        If dDistance > 0 Then
                                            objNextComponent = objNextShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
                                            objNextComponent.Variable(EyeSizeboxComponentVariables.triHeight).Value = dDistance
                                            objNextShape.update()
                                        End If

                                    Else
                                        objNextShape.suppressed = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' The part is updated after all its history shapes are set, so suppression and
                    ' size changes take effect together.
                    objSteel.update()
                End If
            End If
        ElseIf cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Then
            cIZChild = cIZElement.GetFirstChild()
            While Not cIZChild Is Nothing
                ElaborateConfig(cIZChild, bElaborateAssemblies)
                cIZChild = cIZElement.GetNextChild()
            End While
        End If

        ' The page is updated at the end of every call, including each recursive call for a child
        ' element.
        m_objShapePart.page.update()

    End Sub

    ''' <summary>
    ''' True only when the first variable component holds m_strGroupName in name variable 11 and
    ''' m_strProfileModelName in name variable 10. A shape with no variable component is rejected.
    ''' </summary>
    Private Function VerifyCustomSteel(ByVal objShape As Object) As Boolean

        Dim objComponent As Object

        VerifyCustomSteel = False

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then       'Secondo me si dovrebbe modificare con cIZElement.GetFirstChild e iterare tutti gli Shape
            objComponent = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If m_strGroupName = objComponent.Variable(EyeVariableComponentVariables.triName, 11).Value Then
                If m_strProfileModelName = objComponent.Variable(EyeVariableComponentVariables.triName, 10).Value Then
                    VerifyCustomSteel = True
                End If
            End If
        End If

    End Function
    Private Function AreAttachmentAttrStored() As Boolean
        Dim cIZAttrSet As ICApiIronCAD.IZAttributeSet = Nothing

        AreAttachmentAttrStored = False
        Try
            ' Any exception from GetAttributeSet is swallowed, leaving the set as Nothing and the
            ' result False.
            cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROSteelC_Attachments")
        Catch ex As Exception
        End Try

        If Not cIZAttrSet Is Nothing Then
            AreAttachmentAttrStored = True
        Else

        End If

    End Function

    ''' <summary>
    ''' Errors are swallowed, so calling this when no set is stored has no visible effect.
    ''' </summary>
    Private Sub RemoveAttachmentAttrStored()
        Dim cIZAttrSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            m_cIZElement.AttributeMgr.RemoveAttributeSet("IPROSteelC_Attachments")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the attachment attribute set from scratch, then saves one attribute per connector
    ''' named "Point_&lt;index&gt;" from 0. Its value is every matrix entry followed by ";".
    ''' </summary>
    Private Sub StoreAttachmentAttr(ByVal cIZConnMgr As ICApiIronCAD.IZConnectorMgr)
        Dim cIZAttrSet As ICApiIronCAD.IZAttributeSet = Nothing
        Dim lIndex As Integer
        Dim nConCount As Integer
        Dim nConIndex As Integer, nIndex As Integer
        Dim cIZMathMatrix As ICApiIronCAD.IZMathMatrix
        Dim strPoint As String

        Try
            cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROSteelC_Attachments")
        Catch ex As Exception
        End Try

        ' The set is created when it is missing, so the writes below have a target.
        If cIZAttrSet Is Nothing Then
            cIZAttrSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROSteelC_Attachments")
        End If

        If Not cIZAttrSet Is Nothing Then 'purge dell'AttributeSet da eventuali Attr. riguardanti gli attacchi eseguiti precedentemente
            lIndex = cIZAttrSet.Count
            ' Deletion runs from the last index down, so earlier indices stay valid while items
            ' are removed.
            While lIndex >= 1
                Debug.Print(cIZAttrSet.Item(lIndex).AttributeName)
                cIZAttrSet.Delete(cIZAttrSet.Item(lIndex).AttributeName)
                lIndex -= 1
            End While
        End If

        For nConIndex = 0 To cIZConnMgr.GetConnectorsCount() - 1

            cIZMathMatrix = cIZConnMgr.GetConnectorTransformByIndex(nConIndex)
            strPoint = ""

            For nIndex = 0 To cIZMathMatrix.Data.length() - 1
                ' Commas become dots so that Val, which accepts only "." as the decimal separator,
                ' reads the numbers back correctly in CreateAttachPointsReadingAttr. Example:
                ' "0,5" is stored as "0.5;".
                strPoint = strPoint & (cIZMathMatrix.Data(nIndex).ToString.Replace(",", ".")) & ";"
            Next

            cIZAttrSet.Add("Point_" & CStr(nConIndex), strPoint, True)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds axis connectors from the strings saved by StoreAttachmentAttr. Each attribute is
    ''' parsed into a 16-value matrix; the empty text after the trailing ";" is never read.
    ''' </summary>
    Private Sub CreateAttachPointsReadingAttr(ByVal cIZConnMgr As ICApiIronCAD.IZConnectorMgr)
        Dim cIZAttrSet As ICApiIronCAD.IZAttributeSet = Nothing
        Dim cIZAttr As ICApiIronCAD.IZAttribute
        Dim nValues As Double()
        Dim nIndex As Integer
        Dim strStr As String
        Dim strVars As String()
        Dim nAttrIndex As Integer

        Dim cIZUtility As ICApiIronCAD.IZMathUtility
        Dim cIZMathMatrix As ICApiIronCAD.ZMathMatrix
        Dim nAttrCount As Integer

        Try
            cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROSteelC_Attachments")
        Catch ex As Exception
        End Try

        If Not cIZAttrSet Is Nothing Then
            For nAttrIndex = 1 To cIZAttrSet.Count
                Debug.Print(cIZAttrSet.Item(nAttrIndex).AttributeName)
                cIZAttr = cIZAttrSet(nAttrIndex)
                ' Sixteen entries (indices 0 to 15) are filled by the loop below.
                ReDim nValues(15)
                strStr = cIZAttr.AttributeValue
                strVars = strStr.Split(";")
                For nIndex = 0 To 15
                    nValues(nIndex) = Val(strVars(nIndex))
                Next
                Try
                    cIZUtility = m_cIZElement.Application
                    cIZMathMatrix = cIZUtility.CreateMathMatrix(nValues)
                    ' A start connector "B<n>" is made only when there is no start taper, and an
                    ' end connector "T<n>" only when there is no end taper. When both angles are
                    ' 0, both connectors get the same matrix. The number n counts attributes from
                    ' 1.
                    If m_dStartTaperAngle = 0 Then
                        cIZConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (B" & nAttrIndex & ")", cIZMathMatrix)
                    End If
                    If m_dEndTaperAngle = 0 Then
                        cIZConnMgr.CreateConnector(ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, "IPROSteels_N (T" & nAttrIndex & ")", cIZMathMatrix)
                    End If
                Catch ex As Exception

                End Try

            Next
        End If

    End Sub

End Class
