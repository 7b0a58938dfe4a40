' Applies a surface finish to a part, builds a cut-type code from taper angles and orientations,
' and refreshes the size-box length and positions of the component shapes. It also reads BOM
' fields, custom properties and density into members, and writes library and numbering data into
' the shape's variable component. StoreNumOfDecimals and SetData both reuse the first variable
' component, or add one when none exists, and both write the decimals count to number slot 7.
' updateTaperReshape and updateSteelInformation end by updating the part and then its page.
Imports interop.ICApiIronCAD
Imports DordaTra

Partial Public Class SelreZo

    ''' <summary>
    ''' The texture is looked up first in the Images folder under the application folder, then as a
    ''' path as given. Otherwise the string is read as an R,G,B color: any texture is removed and
    ''' the color is set, so "200,100,50" gives RGB(200,100,50).
    ''' </summary>
    Private Sub SetSurfaceFinish(ByVal cIZPart As IZPart, ByVal strTexture As String)
        Dim cIZSurfaceFinish As ZSurfaceFinish
        Dim strDir As String = Utils.GetAppFolder()


        If My.Computer.FileSystem.FileExists(strDir & "\Images\" & strTexture) = True Then
            cIZSurfaceFinish = cIZPart.SurfaceFinish
            cIZSurfaceFinish.CreateTexture(strDir & "\Images\" & strTexture)
            cIZPart.Regenerate()
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists(strTexture) = True Then
            cIZSurfaceFinish = cIZPart.SurfaceFinish
            cIZSurfaceFinish.CreateTexture(strTexture)
            cIZPart.Regenerate()
            Exit Sub
        Else
            Dim strValues As String()
            Dim iR, iG, iB As Integer
            'verifica se si è uno intero senso RGB
            strValues = Split(strTexture, ",")
            ' UBound above 1 means at least three comma-separated fields; any extra fields are
            ' ignored, and with fewer fields the part is left unchanged. Val reads only a leading
            ' number, so a non-numeric field becomes 0.
            If UBound(strValues) > 1 Then
                iR = CInt(Val(strValues(0)))
                iG = CInt(Val(strValues(1)))
                iB = CInt(Val(strValues(2)))

                cIZSurfaceFinish = cIZPart.SurfaceFinish
                cIZSurfaceFinish.RemoveTexture()
                cIZSurfaceFinish.Color = RGB(iR, iG, iB)
                cIZPart.Regenerate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a letter code followed by ", a=angle" and, when both tapers are set, ", b=angle".
    ''' When both angles are zero, only "A" is returned, with no angles.
    ''' </summary>
    Private Function setCutType() As String
        Dim strCT As String = ""

        Dim strAngle1 As String = ""
        Dim strAngle2 As String = ""

        If m_dStartTaperAngle = 0 And m_dEndTaperAngle = 0 Then
            setCutType = "A"
            Exit Function
        End If
        If m_dStartTaperAngle <> 0 And m_dEndTaperAngle <> 0 Then
            ' Commas are replaced so the angle always uses a dot as decimal separator: a culture
            ' that prints 12,5 still gives "a=12.5".
            strAngle1 = "a=" & m_dStartTaperAngle.ToString.Replace(",", ".")
            strAngle2 = "b=" & m_dEndTaperAngle.ToString.Replace(",", ".")

            ' The letter comes from the start/end orientation pair: (1,1) J, (1,3) P, (3,1) M,
            ' (0,2) K, (0,0) L, (3,3) N. Any other pair leaves the letter empty, but the angles
            ' are still appended.
            If m_iStartTaperOrientation = 1 And m_iEndTaperOrientation = 1 Then
                strCT = "J"
                GoTo lbSwitch
            End If
            If m_iStartTaperOrientation = 1 And m_iEndTaperOrientation = 3 Then
                strCT = "P"
                GoTo lbSwitch
            End If
            If m_iStartTaperOrientation = 3 And m_iEndTaperOrientation = 1 Then
                strCT = "M"
                GoTo lbSwitch
            End If
            If m_iStartTaperOrientation = 0 And m_iEndTaperOrientation = 2 Then
                strCT = "K"
                GoTo lbSwitch
            End If
            If m_iStartTaperOrientation = 0 And m_iEndTaperOrientation = 0 Then
                strCT = "L"
                GoTo lbSwitch
            End If
            If m_iStartTaperOrientation = 3 And m_iEndTaperOrientation = 3 Then
                strCT = "N"
                GoTo lbSwitch
            End If
        Else
            ' With one taper, the angle is always labelled "a=", even when it comes from the end.
            ' For example, end angle 15 with end orientation 1 gives "F, a=15".
            If m_dStartTaperAngle <> 0 Then
                strAngle1 = "a=" & m_dStartTaperAngle.ToString.Replace(",", ".")

                If m_iStartTaperOrientation = 1 Then
                    strCT = "F"
                    GoTo lbSwitch
                End If
                If m_iStartTaperOrientation = 0 Then
                    strCT = "B"
                    GoTo lbSwitch
                End If
                If m_iStartTaperOrientation = 3 Then
                    strCT = "C"
                    GoTo lbSwitch
                End If
            End If
            If m_dEndTaperAngle <> 0 Then
                strAngle1 = "a=" & m_dEndTaperAngle.ToString.Replace(",", ".")
                If m_iEndTaperOrientation = 1 Then
                    strCT = "F"
                    GoTo lbSwitch
                End If
                If m_iEndTaperOrientation = 0 Then
                    strCT = "B"
                    GoTo lbSwitch
                End If
                If m_iEndTaperOrientation = 3 Then
                    strCT = "C"
                    GoTo lbSwitch
                End If
            End If
        End If

' Each branch jumps here once the letter is known, so the angle suffixes are added in one place.
lbSwitch:

        setCutType = strCT
        If strAngle1 <> "" Then setCutType += ", " & strAngle1
        If strAngle2 <> "" Then setCutType += ", " & strAngle2

    End Function

    ''' <summary>
    ''' Taper data is rebuilt before the connectors are updated, so the connectors see the new
    ''' taper. The shape is updated before its page.
    ''' </summary>
    Public Sub updateTaperReshape()
        setTaperReshapeInfo()
        UpdateConnectors()
        m_objShapePart.update()
        m_objShapePart.page.update()
    End Sub

    ''' <summary>
    ''' Pushes the current length into each component's size box and lines up suppressed components
    ''' with the position read from unsuppressed ones. Then it rebuilds attach points and BOM data
    ''' on objPart.
    ''' </summary>
    Public Sub updateSteelInformation(ByVal objPart As Object)
        With Me
            Dim dDX As Double
            Dim dDY As Double
            Dim dDZ As Double

            Try
                Dim [iN] As Integer
                Dim objComp As Object
                Dim objSuppComp As Object

                For [iN] = 0 To m_cIShapeList.Count - 1
                    objComp = m_cIShapeList.Item([iN])
                    ' Item(1) is taken as the component's size box; the height is set only when it
                    ' has no expression driving it.
                    objSuppComp = objComp.Components(EyeShapeComponentTypes.triSizeBox).Item(1)

                    If objSuppComp.Variable(EyeSizeboxComponentVariables.triHeight).Expression = "" Then
                        ' The height is rewritten only when the length changed by more than 0.1 mm
                        ' in scene units. For example, a previous length of 1000 mm and a new one
                        ' of 1000.05 mm leaves the height untouched.
                        If Math.Abs(m_dblPreviousLen - m_dblL) > Utils.ConvertMMtoScene(m_objShapePart.page, 0.1) Then
                            objSuppComp.Variable(EyeSizeboxComponentVariables.triHeight).Value = m_dblL
                        End If
                    End If

                    With objComp
                        ' Every unsuppressed shape passes the same three variables to
                        ' GetShapePosition. The second loop then applies these to the suppressed
                        ' shapes.
                        If .suppressed = False Then Utils.GetShapePosition(objComp, dDX, dDY, dDZ)
                    End With
                Next

                For [iN] = 0 To m_cIShapeList.Count - 1
                    objComp = m_cIShapeList.Item([iN])

                    With objComp
                        If .suppressed = True Then Utils.SetShapePosition(objComp, dDX, dDY, dDZ)
                    End With
                Next
            Catch Ex As Exception

            End Try

            ' This runs even when the loop above threw, because the exception is swallowed.
            CreateAttachPoints()

            setBOMInformations(objPart)
            objPart.update()
            objPart.page.update()
        End With
    End Sub

    Private Sub CreateComponent(ByVal strValues() As String, ByVal dS As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit)
    End Sub

    ''' <summary>
    ''' Always returns True, even when reading fails; any failure just leaves the affected members
    ''' unchanged.
    ''' </summary>
    Private Function GetBOMInformation() As Boolean
        GetBOMInformation = True
        With Me
            Dim i As Integer

            Try
                If .m_cIZElement Is Nothing Then
                    ' The element is converted from the shape only once and cached in m_cIZElement
                    ' for later calls.
                    .m_cIZElement = Utils.XformShapeToIZElement(m_objShapePart)
                End If

                Dim iCIZPart As IZPart
                iCIZPart = .m_cIZElement
                .m_strDescription = iCIZPart.BOMDescription
                .m_strPartNumber = iCIZPart.BOMPartNumber
                .m_bAddToBOM = iCIZPart.IncludedInBOM


                Dim iCIZCustomPropMgr As IZCustomPropMgr
                iCIZCustomPropMgr = .m_cIZElement.CustomPropMgr(True)
                ' ReDim without Preserve clears earlier entries. The array holds 26 slots, or
                ' count+6 when there are more than 25 properties: 30 properties give ReDim 35,
                ' that is 36 slots.
                ReDim .m_tDCustoms(25)

                If iCIZCustomPropMgr.Count > 25 Then ReDim .m_tDCustoms(iCIZCustomPropMgr.Count + 5)

                Dim strTitle As String = ""
                Dim objValue As Object = Nothing
                For i = 0 To iCIZCustomPropMgr.Count - 1
                    strTitle = ""
                    objValue = Nothing
                    iCIZCustomPropMgr.GetAt(i, strTitle, objValue)
                    .m_tDCustoms(i).strTitle = strTitle
                    ' A property with no value is stored as an empty string.
                    .m_tDCustoms(i).strValue = Convert.ToString(objValue)
                Next
            Catch ex As Exception

            End Try

            ' The density has its own Try, so it is read even if the custom-property step failed.
            ' MassDensity is divided by 1000 before it is stored.
            Try
                Dim iCIZPartProperty As IZPartProperty = .m_cIZElement
                .m_dblDensity = iCIZPartProperty.MassDensity / 1000
            Catch ex As Exception

            End Try
        End With
    End Function

    ''' <summary>
    ''' Writes only the decimals count, to number slot 7, which is the same slot SetData fills.
    ''' </summary>
    Public Sub StoreNumOfDecimals()
        Dim objVariableXX As Object

        If m_objShapePart.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVariableXX = m_objShapePart.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objVariableXX = m_objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 7).Value = m_iNumOfDecimals
    End Sub

    ''' <summary>
    ''' Fills fixed name and number slots of the shape's first variable component, creating the
    ''' component when the shape has none.
    ''' </summary>
    Private Sub SetData(ByVal objShape As Object)
        Dim objVariableXX As Object

        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then
            objVariableXX = objShape.Components(EyeShapeComponentTypes.triVariable).Add
        Else
            objVariableXX = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
        End If

        '-- LIBRERIA A CUI APPARTIENE LA FORMA
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 0).Value = "IronPRO"
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 1).Value = "CustomSteel"
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 2).Value = m_strDesCode

        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 0).Value = 0
        ' CInt of a Boolean in VB gives -1 for True and 0 for False, so flags are stored as -1 or
        ' 0.
        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 3).Value = CInt(m_bUseDecimalInLen)
        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 4).Value = m_iAutoPartNumber
        ' The component ID is stored as a Double because the number slots hold numeric values.
        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 6).Value = CDbl(m_lngCompID)
        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 7).Value = m_iNumOfDecimals

        'campi aggiuntivi 
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 10).Value = m_strProfileModelName 'nome del modello di profilo
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 11).Value = m_strGroupName
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 16).Value = m_strMatCode
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 17).Value = m_strFileMaterial

        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 47).Value = CInt(m_bUsePNPrefix)
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 47).Value = m_strPNPrefix
        objVariableXX.Variable(EyeVariableComponentVariables.triName, 3).Value = m_strActiveIShapeName
        ' The previous length is kept in number slot 5, the value used as m_dblPreviousLen in the
        ' length-change check.
        objVariableXX.Variable(EyeVariableComponentVariables.triNumber, 5).Value = m_dblPreviousLen
    End Sub

End Class
