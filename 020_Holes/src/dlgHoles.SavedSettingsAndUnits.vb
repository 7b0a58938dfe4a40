' Handles the hole dialog's tree-driven hole selection, its named saved settings, its diameter
' readout and the switch between unit systems. A click in TreeViewHoles loads the matching shape
' from m_HoleArrList into m_objShapeHole, opens the editor for that hole type and mirrors the tree
' selection in the scene. The settings buttons pass the form itself to DataUtils, which reads or
' fills its controls, and the settings combo is reloaded after each save or delete. Every
' DataUtils lookup takes ComboUOM.SelectedIndex, where index 0 means millimetres and any other
' index means inches, so ComboUOM_SelectedIndexChanged repopulates all value lists before anything
' is picked from them.
Imports ICAOCommon
Imports DordaTra
Imports Infragistics.Win.UltraWinTree


Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region "private data"
#End Region


    ''' <summary>
    ''' Uses the last node in the tree's selection to choose which hole is edited, then selects in
    ''' the scene the shapes of every selected node.
    ''' </summary>
    Private Sub SelectHoleUsingNode()
        If Not TreeViewHoles.SelectedNodes Is Nothing Then

            If TreeViewHoles.SelectedNodes.Count > 0 Then

                Dim nodeSel As UltraTreeNode = TreeViewHoles.SelectedNodes.Item(TreeViewHoles.SelectedNodes.Count - 1)

                If Not nodeSel Is Nothing Then

                    ' The node Tag is shifted by one and folded into the range 1 to 4, so a tag
                    ' and that tag plus 4 open the same editor; for example, Tag 5 becomes 6, then
                    ' 2, and opens the counterbore editor.
                    Dim indNode As Integer = nodeSel.Tag + 1
                    If indNode > 4 Then indNode = indNode - 4

                    Try
                        ' The node's Index is used directly as a position in m_HoleArrList, so the
                        ' list order must match the tree's node order; a Nothing entry keeps the
                        ' previously edited shape.
                        Dim objHole As Object = m_HoleArrList.Item(nodeSel.Index)
                        If Not objHole Is Nothing Then
                            m_objShapeHole = objHole
                        End If

                        Select Case indNode
                            Case 1
                                initEditHoleSimple()
                            Case 2
                                initEditHoleCBore()
                            Case 3
                                initEditHoleCsink()
                            Case 4
                                initEditHoleCDrill()
                        End Select

                        ' The page selection is cleared first so that the scene ends up holding
                        ' exactly the shapes of the selected nodes.
                        m_objShapeHole.Page.ClearSelectedItems()
                        For i As Integer = 0 To TreeViewHoles.SelectedNodes.Count - 1
                            nodeSel = TreeViewHoles.SelectedNodes.Item(i)
                            objHole = m_HoleArrList.Item(nodeSel.Index)
                            If Not objHole Is Nothing Then
                                Utils.SelectShapeInScene(objHole)
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Proposes a default setting name from the current diameter, length and hole type, then saves
    ''' under the name the user confirms. With label text "M", diameter 8, length 20 and counterbore
    ''' checked, the proposal is "M8x20 Type CB"; a simple hole gets the code "S".
    ''' </summary>
    Private Sub BtnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveSettings.Click
        Dim dlgSaveSett As dlgSettingName

        Dim szSettName As String = ""
        Dim strSETTING_CBORE As String = "S"

        If Me.OptHoleCBore.Checked Then
            strSETTING_CBORE = "CB"
        ElseIf Me.OptHoleCSink.Checked Then
            strSETTING_CBORE = "CS"
        ElseIf Me.OptHoleCDrill.Checked Then
            strSETTING_CBORE = "CD"
        End If

        ' With the gas toggle on, the gas diameter list supplies the size instead of the standard
        ' diameter list.
        If Me.ToggleGas.Checked Then
            szSettName = Me.lblDiam.Text & Me.comboGasDim.Text & "x" & Me.ComboLength.Text & " Type " & strSETTING_CBORE
        Else
            szSettName = Me.lblDiam.Text & Me.ComboSTDDim.Text & "x" & Me.ComboLength.Text & " Type " & strSETTING_CBORE
        End If

        dlgSaveSett = New dlgSettingName
        dlgSaveSett.txtSettingName.Text = szSettName

        If dlgSaveSett.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' A blank or whitespace-only name skips the save, and the combo is reloaded only when
            ' DataUtils reports that the save succeeded.
            szSettName = dlgSaveSett.txtSettingName.Text.Trim()
            If szSettName <> "" Then
                If DataUtils.SaveHoleSettings(szSettName, Me, Me.ComboUOM.SelectedIndex) Then
                    DataUtils.populateComboSettings(Me.ComboSettings, Me.ComboUOM.SelectedIndex)
                End If
            End If
        End If

        dlgSaveSett.Dispose()
        dlgSaveSett = Nothing

    End Sub

    ''' <summary>
    ''' Only entries with an ID above zero can be applied or deleted; any other selection turns both
    ''' buttons off.
    ''' </summary>
    Private Sub ComboSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSettings.SelectedIndexChanged
        Dim sett As SettingInfo = Me.ComboSettings.SelectedItem
        Dim idSett As Integer = sett.ID

        If idSett > 0 Then
            Me.btnApplySetting.Enabled = True
            Me.btnDeleteSetting.Enabled = True
        Else
            Me.btnApplySetting.Enabled = False
            Me.btnDeleteSetting.Enabled = False
        End If
    End Sub

    Private Sub btnApplySetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySetting.Click
        Dim sett As SettingInfo = Me.ComboSettings.SelectedItem
        Dim idSett As Integer = sett.ID

        If idSett > 0 Then
            DataUtils.getHoleSettings(idSett, Me, Me.ComboUOM.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected stored setting, reloads the list for the current unit and turns both
    ''' buttons off whatever the reloaded combo selects.
    ''' </summary>
    Private Sub btnDeleteSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSetting.Click
        Try
            If Me.ComboSettings.SelectedItem IsNot Nothing Then
                Dim sett As SettingInfo = Me.ComboSettings.SelectedItem
                Dim idSett As Integer = sett.ID

                If idSett > 0 Then
                    If DataUtils.deleteHoleSettings(idSett, Me.ComboUOM.SelectedIndex) Then
                        DataUtils.populateComboSettings(Me.ComboSettings, Me.ComboUOM.SelectedIndex)
                        Me.btnApplySetting.Enabled = False
                        Me.btnDeleteSetting.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboToll_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboToll.SelectedIndexChanged
        UpdateLabelRealDiameter()
    End Sub

    ''' <summary>
    ''' Shows the effective diameter. On the first tab, with tolerance enabled and a tolerance
    ''' chosen, the tolerance offset is added; on the other tab, the pitch is subtracted, so
    ''' diameter 10 with pitch 1.5 shows 8.5.
    ''' </summary>
    Private Sub UpdateLabelRealDiameter()
        ' Val reads only a period as the decimal separator, so commas are turned into periods
        ' first; without this, "8,5" would read as 8.
        Dim dRealDiam As Double = Val(Me.ComboSTDDim.Text.Replace(",", "."))

        If Me.TabType.SelectedIndex = 0 Then
            If Me.ToggleToll.Checked Then
                If Me.ComboToll.SelectedIndex >= 0 Then
                    'Prende il valore di tolleranza
                    dRealDiam = dRealDiam + DataUtils.getTollValue(dRealDiam, Me.ComboToll.SelectedIndex, Me.ComboUOM.SelectedIndex)
                End If

            End If
        Else
            ''on threads it's better to remove the  pitch to the nomial diameter
            dRealDiam = dRealDiam - Val(Me.txtPitch.Text.Replace(",", "."))
        End If

        Me.lblDReal.Text = dRealDiam
    End Sub

    Private Sub btnLoadSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadSettings.Click
        LoadCBoreSettings()

    End Sub

    ''' <summary>
    ''' Fills the counter diameter and, for counterbores only, the counter depth from the standard
    ''' table entry for the current diameter, then lets the countersink or counterdrill calculation
    ''' derive whichever value the ToggleSetC state leaves free.
    ''' </summary>
    Private Sub LoadCBoreSettings()
        Dim dCBoreDepth As Double = 0
        Dim dCBoreDiameter As Double = 0

        ' getIncassoValue writes both values through its reference parameters, and the fields
        ' change only when it returns True.
        If (DataUtils.getIncassoValue(Val(Me.ComboSTDDim.Text.Replace(",", ".")), dCBoreDiameter, dCBoreDepth, Me.ComboUOM.SelectedIndex)) Then

            ' Commas are turned into periods so that a comma-decimal culture still produces text
            ' that Val parses correctly later.
            Me.ComboCounterDiameter.Text = dCBoreDiameter.ToString.Replace(",", ".")

            If Me.OptHoleCBore.Checked Then
                Me.ComboCounterDepth.Text = dCBoreDepth.ToString.Replace(",", ".")

            End If

            Me.ErrCBore.SetError(Me.ComboCounterDiameter, "")
            Me.ErrCBore.SetError(Me.ComboCounterDepth, "")

            ' When ToggleSetC is disabled, the depth is always recalculated.
            If OptHoleCDrill.Checked Or OptHoleCSink.Checked Then
                If Me.ToggleSetC.Enabled Then
                    If Me.ToggleSetC.Checked Then
                        CalcCounterDiam()
                    Else
                        CalcCounterDepth()
                    End If
                Else
                    CalcCounterDepth()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every unit-dependent list when the unit changes, then shows the controls that
    ''' belong to that unit.
    ''' </summary>
    Private Sub ComboUOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboUOM.SelectedIndexChanged
        Try

            DataUtils.populateDiameterCombo(Me.ComboSTDDim, Me.ComboUOM.SelectedIndex)
            DataUtils.populateLenghtCombo(Me.ComboLength, Me.ComboUOM.SelectedIndex)
            DataUtils.populateDiameterGas(Me.comboGasDim, Me.ComboUOM.SelectedIndex)
            DataUtils.populateCBoreDiam(Me.ComboCounterDiameter, Me.ComboUOM.SelectedIndex)
            DataUtils.populateCBoreLen(Me.ComboCounterDepth, Me.ComboUOM.SelectedIndex)
            DataUtils.populateComboSettings(Me.ComboSettings, Me.ComboUOM.SelectedIndex)

            ' Tolerance labels depend on the unit, so the first one is preselected when any exist,
            ' which keeps UpdateLabelRealDiameter from skipping the tolerance.
            DataUtils.getTollLabels(Me.ComboToll, Me.ComboUOM.SelectedIndex)

            If Me.ComboToll.Items.Count > 0 Then
                Me.ComboToll.SelectedIndex = 0
            End If

            ' The part length must be converted before the through-hole branch below reads
            ' m_dblLungPartUOM.
            ConvertLenPartToUOM()

            ' A through hole takes the full part length, rounded to m_iPrecision decimals.
            If Me.ToggleThrough.Checked Then
                Me.ComboLength.Text = Math.Round(m_dblLungPartUOM, m_iPrecision).ToString.Replace(",", ".")
            End If


            If Me.ComboUOM.SelectedIndex = 0 Then
                'set label threads visible false
                Me.ToggleLoadStandardAuto.Visible = True
                Me.ToggleLoadStandardAuto.Enabled = True
                Me.btnLoadSettings.Visible = True
                Me.ToggleGas.Visible = True
                Me.lblDiam.Visible = True
                ' The pitch list is rebuilt with two entries, and index 1 selects the thick pitch.
                Me.ComboPitch.Items.Clear()
                Me.ComboPitch.Items.Add(My.Resources.MSG_FinePitch)
                Me.ComboPitch.Items.Add(My.Resources.MSG_ThickPitch)
                Me.ComboPitch.SelectedIndex = 1

                Me.toggleCalloutP.Checked = False
                Me.toggleCalloutP.Enabled = False
                Me.lblThreadPerInch.Visible = False
            Else
                ' The other unit hides the standard-loading and gas controls and unchecks them, so
                ' no stale state carries over. It also reruns diameter validation and clears the
                ' counterbore errors that the previous unit produced.
                If Me.TabType.SelectedIndex = 1 Then
                    'se siamo su theads e griglia inch allora settare label visibile a true
                    Me.lblThreadPerInch.Visible = True
                End If
                Me.ToggleLoadStandardAuto.Visible = False
                Me.ToggleLoadStandardAuto.Enabled = False
                Me.ToggleLoadStandardAuto.Checked = False
                Me.ToggleGas.Visible = False
                Me.ToggleGas.Checked = False
                Me.btnLoadSettings.Visible = False
                Me.lblDiam.Visible = False
                Me.toggleCalloutP.Enabled = True
                Me.ComboSTDDim_Validating(Me.ComboSTDDim, New System.ComponentModel.CancelEventArgs)
                Me.ErrCBore.SetError(Me.ComboCounterDiameter, "")
                Me.ErrCBore.SetError(Me.ComboCounterDepth, "")
                Me.ErrCBore.SetError(Me.ComboCounterAngle, "")

            End If


            ' The first diameter of the freshly populated list is selected last, after all the
            ' other lists exist.
            Me.ComboSTDDim.SelectedIndex = 0
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Converts the part length from page units into m_dblLungPartUOM for the selected unit system.
    ''' </summary>
    Private Sub ConvertLenPartToUOM()
        Try
            Dim unitConv As New UnitUtils

            If Me.ComboUOM.SelectedIndex = 0 Then
                m_dblLungPartUOM = unitConv.ConvertUnits(m_objPage, m_dblLungPart, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_MILLIMETERS)
            Else
                m_dblLungPartUOM = unitConv.ConvertUnits(m_objPage, m_dblLungPart, UnitUtils.ICUnit.UNIT_PAGEUNITS, UnitUtils.ICUnit.UNIT_INCHES)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Treats dVal as millimetres and returns it in the selected unit system, converting to inches
    ''' when ComboUOM is not at index 0.
    ''' </summary>
    Private Function ConvertValToUOM(ByVal dVal As Double) As Double
        Dim unitConv As New UnitUtils

        If Me.ComboUOM.SelectedIndex = 0 Then
            Return unitConv.ConvertUnits(m_objPage, dVal, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        Else
            Return unitConv.ConvertUnits(m_objPage, dVal, UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_INCHES)
        End If
    End Function


    Private Sub ToggleLoadStandardAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleLoadStandardAuto.CheckedChanged
    End Sub

End Class
