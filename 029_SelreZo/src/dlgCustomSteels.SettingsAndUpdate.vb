' Saves and restores the custom-steel dialog's choices through the VB registry setting functions,
' decides how much of an existing steel component has to be rebuilt, and pushes the dialog's
' values into that component. GetUpdateMode compares the component in m_cCompToEdit against the
' controls and returns a code from 0 to 3. updateComponent uses that code to choose between
' creating, rebuilding, updating or only re-tapering the shape in m_objShapePart, then copies the
' component's resulting description, part number and custom data back into the form. updateDialog
' works the other way, filling the controls from m_cCompToEdit and disabling the Apply, OK and
' TriBall buttons when the stored group or element is not listed. The fields m_cCompToEdit,
' m_objShapePart, m_cPlacement and m_cIZElement carry the state shared by these methods.
Imports System.IO


Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the dialog position, the list view mode and the current steel options under one
    ''' application name, in the "Dialog" and "Steels" sections. Any exception, such as a
    ''' NullReferenceException when ComboGroup or ComboMaterial has no selected item, ends the
    ''' remaining writes silently.
    ''' </summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "Left", Me.Left)
            SaveSetting("IronPROXT-CustomSteels", "Dialog", "View", UltraListViewSteels.View)

            SaveSetting("IronPROXT-CustomSteels", "Steels", "Group", ComboGroup.SelectedItem.ToString())

            SaveSetting("IronPROXT-CustomSteels", "Steels", "Element", dropBtnSteels.Text())
            SaveSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", ComboMaterial.SelectedItem.ToString())
            ' A length that Val reads as zero or less, such as empty text or "abc", is stored as
            ' "100" instead.
            If Val(txtLength.Text()) > 0 Then
                SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", Me.txtLength.Text())
            Else
                SaveSetting("IronPROXT-CustomSteels", "Steels", "Length", "100")
            End If
            ' CInt of a Boolean gives -1 for True and 0 for False, so these toggle keys hold "-1"
            ' or "0".
            SaveSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", CInt(Me.TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", CInt(Me.ToggleBOM.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "PNMode", Me.ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", txtBOMPrefix.Text())
            SaveSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", CInt(Me.ToggleCreateJTAttach.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", CInt(Me.ToggleStartSection.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", CInt(Me.ToggleEndSection.Checked))
            SaveSetting("IronPROXT-CustomSteels", "Steels", "Decimals", Me.ComboRound.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", Me.ComboOrientStart.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", Me.ComboOrientEnd.SelectedIndex)
            SaveSetting("IronPROXT-CustomSteels", "Steels", "PartNameUsingDescr", CInt(Me.TogglePartNameUsingDescr.Checked))
            ' Angles are written only when nonzero, so a zero angle leaves the previously saved
            ' value in the registry.
            If Val(txtAngleStart.Text()) <> 0 Then
                SaveSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", Me.txtAngleStart.Text())
            End If
            If Val(txtAngleEnd.Text()) <> 0 Then
                SaveSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", Me.txtAngleEnd.Text())
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restores the taper orientation indices and angles, falling back to index 0 and angle "45"
    ''' when a key is missing. An exception, such as a stored index outside a combo's range, skips
    ''' the rest of the assignments.
    ''' </summary>
    Private Sub getTaperSettings()
        Try
            ComboOrientStart.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", 0))
            ComboOrientEnd.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", 0))
            txtAngleStart.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
            txtAngleEnd.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Each check returns at the first mismatch, so the order decides the code. 0 means nothing to
    ''' do. 1 means no shape or component yet, or a changed group or profile model. 2 covers length,
    ''' rounding, active shape, material, BOM and part number fields, and custom rows. 3 covers
    ''' tapers and connectors. Example: a changed length returns 2 even if a taper also changed,
    ''' while a changed taper returns 3 before material is compared.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' With no group or no profile chosen there is nothing to build, so 0 is returned.
        If ComboGroup.SelectedItem = Nothing Or dropBtnSteels.Text = "" Then
            Return 0
        Else

            ' Without a shape part or a component to compare against, a full creation (1) is
            ' requested.
            If m_objShapePart Is Nothing Then
                Return 1
            End If
            If m_cCompToEdit Is Nothing Then
                Return 1
            End If

            If m_cCompToEdit.ProfilGroup <> ComboGroup.SelectedItem Then
                Return 1

            End If

            If m_cCompToEdit.ProfilModelName <> dropBtnSteels.Text() Then
                Return 1

            End If
            If m_cCompToEdit.Length <> Val(txtLength.Text()) Then
                Return 2
            End If

            Dim numOfDecimalInLen As Integer
            numOfDecimalInLen = m_cCompToEdit.NumOfDecimalInLen

            ' A stored count of -1 matches the last ComboRound entry, and any other count must
            ' equal the selected index. Example: with four entries, -1 matches index 3 and 2
            ' matches index 2.
            If numOfDecimalInLen = -1 Then
                If ComboRound.SelectedIndex <> (ComboRound.Items.Count - 1) Then
                    Return 2
                End If
            ElseIf (numOfDecimalInLen <> (ComboRound.SelectedIndex)) Then
                Return 2
            End If

            ' These two checks run only while a taper is enabled, and compare the stored angle
            ' with the parsed text.
            If ToggleStartSection.Checked Then
                If m_cCompToEdit.StartTaperAngle <> Val(txtAngleStart.Text()) Then
                    Return 3
                End If
            End If
            If ToggleEndSection.Checked Then
                If m_cCompToEdit.EndTaperAngle <> Val(txtAngleEnd.Text()) Then
                    Return 3
                End If
            End If

            ' Detects a taper being switched on or off: a stored angle above zero with the toggle
            ' cleared, or zero with it set. Example: a stored start angle of 30 with
            ' ToggleStartSection off returns 3.
            If (m_cCompToEdit.StartTaperAngle > 0 And Not ToggleStartSection.Checked) Or (m_cCompToEdit.StartTaperAngle = 0 And ToggleStartSection.Checked) Then
                Return 3
            End If
            If (m_cCompToEdit.EndTaperAngle > 0 And Not ToggleEndSection.Checked) Or (m_cCompToEdit.EndTaperAngle = 0 And ToggleEndSection.Checked) Then
                Return 3
            End If

            If m_cCompToEdit.StartTaperOrientation <> Me.ComboOrientStart.SelectedIndex Then
                Return 3
            End If

            If m_cCompToEdit.EndTaperOrientation <> Me.ComboOrientEnd.SelectedIndex Then
                Return 3
            End If

            If m_cCompToEdit.CreateConnectors <> Me.ToggleCreateJTAttach.Checked Then
                Return 3
            End If

            ' Only a stored name that begins with an underscore is compared, with the underscore
            ' removed, so "_Main" is compared with "Main". An exception here skips this check and
            ' the comparisons continue.
            Dim shapeName As String
            Try
                shapeName = m_cCompToEdit.ActiveIShapeName
                If m_cCompToEdit.ActiveIShapeName.StartsWith("_") Then
                    shapeName = m_cCompToEdit.ActiveIShapeName.Substring(1)
                    If shapeName <> ComboIShapeActive.SelectedItem Then
                        Return 2
                    End If
                End If

            Catch ex As Exception

            End Try

            If m_cCompToEdit.Material <> Me.ComboMaterial.SelectedItem Then
                Return 2
            End If

            If m_cCompToEdit.AddPrefixTOPartNumber <> Me.TogglePNPrefix.Checked Then
                Return 2
            End If

            If m_cCompToEdit.PartNameUsingDescr <> Me.TogglePartNameUsingDescr.Checked Then
                Return 2
            End If

            If m_cCompToEdit.AddToBOM <> Me.ToggleBOM.Checked Then
                Return 2
            End If

            If m_cCompToEdit.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then
                Return 2
            End If

            If m_cCompToEdit.PartNumber <> Me.txtPN.Text Then
                Return 2
            End If

            If m_cCompToEdit.Description <> Me.txtDescr.Text() Then
                Return 2
            End If

            If m_cCompToEdit.PrefixPartNumber <> Me.txtBOMPrefix.Text() Then
                Return 2
            End If



            ' Grid rows are compared with the stored entries by position. A grid with more rows
            ' than stored entries returns 2.
            Dim customDataArray() As tCustomData = m_cCompToEdit.CustomData
            If customDataArray IsNot Nothing Then
                For i As Integer = 0 To GridCustom.Rows.Count - 1
                    If i >= customDataArray.Length Then
                        Return 2
                    End If
                    If GridCustom.Rows.Item(i).Cells(0).Value <> customDataArray(i).strTitle Or GridCustom.Rows.Item(i).Cells(1).Value <> customDataArray(i).strValue Then
                        Return 2

                    End If
                Next
            End If

            Return 0
        End If
    End Function

    ''' <summary>
    ''' True when the start taper was toggled, its orientation changed, or the connector option
    ''' changed. updateComponent calls it before writing the new values into m_cCompToEdit, because
    ''' afterwards both sides would compare equal.
    ''' </summary>
    Private Function IsInitalTaperChanged() As Boolean
        If (m_cCompToEdit.StartTaperAngle > 0 And Not ToggleStartSection.Checked) Or (m_cCompToEdit.StartTaperAngle = 0 And ToggleStartSection.Checked) Then
            Return True
        End If

        If m_cCompToEdit.StartTaperOrientation <> Me.ComboOrientStart.SelectedIndex Then
            Return True
        End If

        If m_cCompToEdit.CreateConnectors <> Me.ToggleCreateJTAttach.Checked Then
            Return True
        End If

        Return False
    End Function


    Private Sub updateComponent()

        ' Mode 0 leaves the component and the scene untouched.
        Dim updateMode As Integer = GetUpdateMode()

        If updateMode = 0 Then
            Return
        End If

        If m_cCompToEdit Is Nothing Then
            m_cCompToEdit = New SelreZo()
        End If



        If Not m_cCompToEdit Is Nothing Then
            ' Must be evaluated before CreateConnectors and the taper fields are overwritten
            ' below.
            Dim initalTaperChanged As Boolean = IsInitalTaperChanged()
            m_cCompToEdit.CreateConnectors = Me.ToggleCreateJTAttach.Checked

            Dim numOfDecimal As Integer
            numOfDecimal = Me.ComboRound.SelectedIndex

            ' The last rounding entry is stored as -1, the same encoding that GetUpdateMode and
            ' updateDialog read.
            If ComboRound.SelectedIndex = (ComboRound.Items.Count - 1) Then
                numOfDecimal = -1
            End If

            m_cCompToEdit.NumOfDecimalInLen = numOfDecimal


            Try
                ' Commas become dots because Val only accepts a dot as the decimal separator, so
                ' "12,5" gives 12.5 rather than 12.
                m_cCompToEdit.Length = Val(txtLength.Text.Replace(",", "."))

            Catch ex As Exception

            End Try


            ' A length of zero or less falls back to 100 mm, converted to scene units through
            ' ConvertMMtoScene for m_objPage.
            If (m_cCompToEdit.Length <= 0) Then
                m_cCompToEdit.Length = ConvertMMtoScene(m_objPage, 100)
            End If

            m_cCompToEdit.ProfilGroup = CStr(ComboGroup.SelectedItem())
            m_cCompToEdit.Material = CStr(Me.ComboMaterial.SelectedItem())
            m_cCompToEdit.ProfilModelName = dropBtnSteels.Text()

            ' Adds a trailing backslash so the file name joins correctly, e.g. "Mat" becomes
            ' "Mat\CustomProfiles.dat". The density is then looked up by material name in that
            ' file.
            Dim folderPath As String = GetMaterialFolder()
            If Not folderPath.EndsWith("\") Then
                folderPath = folderPath & "\"
            End If

            m_cCompToEdit.FileMaterial = "CustomProfiles.dat"
            Dim pathFile As String = folderPath & "CustomProfiles.dat"
            m_cCompToEdit.Density = GetMaterialDensity(pathFile, m_cCompToEdit.Material)


            m_cCompToEdit.AddPrefixTOPartNumber = Me.TogglePNPrefix.Checked
            m_cCompToEdit.AddToBOM = Me.ToggleBOM.Checked
            m_cCompToEdit.PartNumberAuto = Me.ComboPNMode.SelectedIndex
            m_cCompToEdit.PartNameUsingDescr = Me.TogglePartNameUsingDescr.Checked
            m_cCompToEdit.PartNumber = Me.txtPN.Text
            m_cCompToEdit.Description = Me.txtDescr.Text()
            m_cCompToEdit.PrefixPartNumber = Me.txtBOMPrefix.Text()
            ' In edit mode the unique ID is always read from m_objShapePart. Otherwise it is read
            ' only when a shape part already exists.
            If Not m_bOnEdit Then
                If Not m_objShapePart Is Nothing Then
                    m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
                End If
            Else
                m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
            End If
            ' A disabled taper stores angle 0, which GetUpdateMode and updateDialog treat as off.
            ' Its orientation keeps its previous value.
            If ToggleStartSection.Checked Then
                m_cCompToEdit.StartTaperOrientation = Me.ComboOrientStart.SelectedIndex
                m_cCompToEdit.StartTaperAngle = Val(Me.txtAngleStart.Text.Replace(",", "."))
            Else
                m_cCompToEdit.StartTaperAngle = 0

            End If
            If ToggleEndSection.Checked Then
                m_cCompToEdit.EndTaperOrientation = Me.ComboOrientEnd.SelectedIndex
                m_cCompToEdit.EndTaperAngle = Val(Me.txtAngleEnd.Text.Replace(",", "."))
            Else
                m_cCompToEdit.EndTaperAngle = 0
            End If


            ' In VB the Dim bound is the upper index, so the array has RowCount + 1 elements and
            ' the last one keeps default strings.
            Dim customDataArray(GridCustom.RowCount) As tCustomData
            If customDataArray IsNot Nothing Then
                For i As Integer = 0 To GridCustom.Rows.Count - 1
                    customDataArray(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                    customDataArray(i).strValue = GridCustom.Rows(i).Cells(1).Value
                Next

            End If

            m_cCompToEdit.CustomData = customDataArray


            ' With no shape yet, the component is created under the placement's parent and then
            ' moved and rotated to the position, axis and angle held in m_cPlacement.
            If m_objShapePart Is Nothing Then
                m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
                SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
                SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
            Else
                ' Mode 1 rebuilds inside the existing part, refreshes the shape and element
                ' references and repopulates the shape combo. Mode 2 updates the part. Mode 3 only
                ' reshapes the tapers, reapplies BOM information and recreates the attach points.
                If updateMode = 1 Then
                    m_cCompToEdit.CreateInPart(m_objShapePart)
                    m_objShapePart = m_cCompToEdit.ShapePart
                    m_cIZElement = m_cCompToEdit.IZElementPart
                    Me.populateComboShapes()
                ElseIf updateMode = 2 Then
                    m_cCompToEdit.UpdatePart(m_objShapePart)
                ElseIf updateMode = 3 Then
                    m_cCompToEdit.updateTaperReshape()
                    m_cCompToEdit.setBOMInformations(m_objShapePart)
                    m_cCompToEdit.CreateAttachPoints()
                End If

                ' When the start taper or connector setting changed, the connector is repositioned
                ' against the shape it was dropped over. The Boolean result of
                ' setConnectorPosition is not acted on.
                If initalTaperChanged Then
                    If Not m_cPlacement Is Nothing Then
                        If Not m_cPlacement.TShapeOverDrop Is Nothing Then
                            If setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement) Then

                            End If

                        End If
                    End If
                End If

            End If


            m_cIZElement = m_cCompToEdit.IZElementPart


            ' Copies the component's description, part number and custom data back into the form
            ' after the build.
            Me.txtDescr.Text = m_cCompToEdit.Description
            Me.txtPN.Text = m_cCompToEdit.PartNumber
            customDataArray = m_cCompToEdit.CustomData
            If Not customDataArray Is Nothing Then
                For i As Integer = 0 To customDataArray.Length - 1
                    ' Only entries with both a title and a value are shown. When the index reaches
                    ' the grid's last row, five rows are added first. Example: with 3 grid rows,
                    ' entry index 2 triggers the addition before its cells are written.
                    If customDataArray(i).strTitle <> "" And customDataArray(i).strValue <> "" Then
                        If i >= GridCustom.RowCount - 1 Then
                            GridCustom.Rows.Add(5)
                        End If
                        GridCustom.Rows(i).Cells(0).Value = customDataArray(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = customDataArray(i).strValue
                    End If
                Next

            End If

            ' Refreshes the shape, then its page, so that the scene shows the new geometry.
            m_objShapePart.update()
            m_objShapePart.page.update()

        End If

    End Sub

    ''' <summary>
    ''' Fills the controls from m_cCompToEdit. A group or element that is not found gets an error
    ''' icon beside its control and disables the TriBall, Apply and OK buttons.
    ''' </summary>
    Private Sub updateDialog()
        Dim index As Integer = Me.ComboGroup.FindStringExact(m_cCompToEdit.ProfilGroup)
        If index >= 0 Then
            ComboGroup.SelectedIndex = index
            Me.btnTriBall.Enabled = True
            Me.btnApply.Enabled = True
            Me.btnOk.Enabled = True
        Else
            Dim strError As String = My.Resources.SN_GROUP_NOT_FOUND.Replace("%s", m_cCompToEdit.ProfilGroup)
            Me.ErrorProvider.SetError(ComboGroup, strError)
            Me.ErrorProvider.SetIconAlignment(ComboGroup, ErrorIconAlignment.MiddleLeft)
            Me.btnTriBall.Enabled = False
            Me.btnApply.Enabled = False
            Me.btnOk.Enabled = False

        End If
        ' Selects the first list view item whose text exactly equals the profile model name. ok
        ' records whether one was found.
        Dim ok As Boolean = False
        Me.dropBtnSteels.Text = m_cCompToEdit.ProfilModelName
        ComboElement.Items.Clear()
        ComboElement.Items.Add(m_cCompToEdit.ProfilModelName)
        ComboElement.SelectedIndex = 0

        Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem
        For i As Integer = 0 To UltraListViewSteels.Items.Count - 1
            item = UltraListViewSteels.Items(i)
            If item.Text = m_cCompToEdit.ProfilModelName Then
                UltraListViewSteels.SelectedItems.Clear()
                UltraListViewSteels.SelectedItems.Add(item)
                item.Activate()
                ok = True
                Exit For
            End If
        Next

        If ok Then
            Me.btnTriBall.Enabled = True
            Me.btnApply.Enabled = True
            Me.btnOk.Enabled = True
        Else
            Dim strError As String = My.Resources.SN_ELEMENT_NOT_FOUND.Replace("%s", m_cCompToEdit.ProfilModelName)
            Me.ErrorProvider.SetError(dropBtnSteels, strError)
            Me.ErrorProvider.SetIconAlignment(dropBtnSteels, ErrorIconAlignment.MiddleLeft)
            Me.btnTriBall.Enabled = False
            Me.btnApply.Enabled = False
            Me.btnOk.Enabled = False

        End If

        index = Me.ComboMaterial.FindStringExact(m_cCompToEdit.Material)
        If index >= 0 Then
            Me.ComboMaterial.SelectedIndex = index
        End If

        ToggleCreateJTAttach.Checked = m_cCompToEdit.CreateConnectors

        ' -1 selects the last rounding entry, mirroring how updateComponent stores it.
        If m_cCompToEdit.NumOfDecimalInLen = -1 Then
            ComboRound.SelectedIndex = ComboRound.Items.Count - 1
        Else
            ComboRound.SelectedIndex = m_cCompToEdit.NumOfDecimalInLen
        End If

        TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
        ToggleBOM.Checked = m_cCompToEdit.AddToBOM
        ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
        txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
        txtDescr.Text = m_cCompToEdit.Description
        txtPN.Text = m_cCompToEdit.PartNumber
        ' The length is rounded to the stored number of decimals, and a comma becomes a dot so Val
        ' can read the text back. Example: 123.456 with 2 decimals shows "123.46".
        If m_cCompToEdit.NumOfDecimalInLen >= 0 Then
            txtLength.Text = Math.Round(m_cCompToEdit.Length, m_cCompToEdit.NumOfDecimalInLen).ToString.Replace(",", ".")
        Else
            txtLength.Text = m_cCompToEdit.Length.ToString.Replace(",", ".")
        End If
        m_cIZElement = m_cCompToEdit.IZElementPart
        Dim customDataArray() As tCustomData = m_cCompToEdit.CustomData
        If Not customDataArray Is Nothing Then
            For i As Integer = 0 To customDataArray.Length - 1
                If customDataArray(i).strTitle <> "" And customDataArray(i).strValue <> "" Then
                    If i >= GridCustom.RowCount - 1 Then
                        GridCustom.Rows.Add(5)
                    End If
                    GridCustom.Rows(i).Cells(0).Value = customDataArray(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = customDataArray(i).strValue
                End If
            Next

        End If

        ' A taper angle above zero turns its toggle on and loads the angle and orientation.
        ' Otherwise the text is set to "0" and the orientation combo is left unchanged.
        If m_cCompToEdit.StartTaperAngle > 0 Then
            ToggleStartSection.Checked = True
            txtAngleStart.Text = m_cCompToEdit.StartTaperAngle.ToString.Trim()
            ComboOrientStart.SelectedIndex = m_cCompToEdit.StartTaperOrientation
        Else
            ToggleStartSection.Checked = False
            txtAngleStart.Text = "0"
        End If


        If m_cCompToEdit.EndTaperAngle > 0 Then
            ToggleEndSection.Checked = True
            txtAngleEnd.Text = m_cCompToEdit.EndTaperAngle.ToString.Trim()
            ComboOrientEnd.SelectedIndex = m_cCompToEdit.EndTaperOrientation
        Else
            ToggleEndSection.Checked = False
            txtAngleEnd.Text = "0"
        End If

        ' Copies the end taper values from the controls back into the component. When the end
        ' taper is off, its orientation is reset to 0.
        If ToggleEndSection.Checked = True Then
            m_cCompToEdit.EndTaperAngle = Val(txtAngleEnd.Text)
            m_cCompToEdit.EndTaperOrientation = ComboOrientEnd.SelectedIndex
        Else
            m_cCompToEdit.EndTaperOrientation = 0
        End If

    End Sub

    ''' <summary>
    ''' Measures the shape through CalcDistance.calcDistance and replaces the length text only when
    ''' the result is positive. The last ComboRound entry leaves the value unrounded, and any other
    ''' entry rounds it to that many decimals.
    ''' </summary>
    Private Sub btnCalcLen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcLen.Click
        Dim value As Double = CalcDistance.calcDistance(m_objShapePart)
        Dim numOfDecimals As Integer = ComboRound.SelectedIndex
        If ComboRound.SelectedIndex = (ComboRound.Items.Count - 1) Then
            numOfDecimals = -1
        End If

        If value > 0 Then
            If numOfDecimals >= 0 Then
                txtLength.Text = Math.Round(value, ComboRound.SelectedIndex).ToString.Trim()
            Else
                txtLength.Text = value.ToString.Trim()
            End If
            txtLength.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Shows, in a message box, the angle between the placement normal and the normal reported by
    ''' the shape part. It does this only when a drop target shape is set in m_cPlacement.
    ''' </summary>
    Private Sub btn_Click(sender As System.Object, e As System.EventArgs)
        If m_cPlacement.TShapeOverDrop IsNot Nothing Then
            Dim vec As New ICAOCommon.ICVector4d()
            Dim x, y, z As Double

            m_objShapePart.getnormal(x, y, z)

            vec.SetPosition(x, y, z)

            Dim angle As Double = m_cPlacement.VecNormal.AngleBetween(vec)
            MessageBox.Show(angle)


        End If
    End Sub

    Private Sub ToggleAuthored_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ToggleAuthored.CheckedChanged
        If m_objShapePart IsNot Nothing Then

        End If
    End Sub

End Class
