Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region "Form Controls Events"

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleBottomFlat_CheckedChanged
    ' Description:   Enables/disables flat bottom
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleBottomFlat_CheckedChanged( _
            ByVal sender As Object, _
            ByVal e As EventArgs) _
            Handles ToggleBottomFlat.CheckedChanged

        ' Icons are updated first from the new toggle state.
        UpdateDialogIcons()
        ' If we're making a threaded hole, keep the "Thread Depth" fields active
        ' since they're grouped together in case of infinite depth (blind) threaded holes
        lblThreadDepth.Enabled = True
        txtThreadDepth.Enabled = True
        If (ToggleBottomFlat.Checked) Then           ' Flat bottom
            ' A flat bottom is stored as a 0 angle. changePointAngle uses the same rule when
            ' reading the angle back.
            ComboBottomAngle.Text = "0"
            ComboBottomAngle.Enabled = False
        Else
            ComboBottomAngle.Enabled = True
            ' A non-flat bottom needs a nonzero angle. Left at 0, the next angle check would set
            ' the flat toggle again. 118 is the usual twist drill point angle.
            If Val(ComboBottomAngle.Text) = 0 Then ComboBottomAngle.Text = "118"
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleSetC_CheckedChanged
    ' Description:   Enables/disables counterbore geometry
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleSetC_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As EventArgs) _
        Handles ToggleSetC.CheckedChanged

        ' A counterbore keeps both diameter and depth editable. For the other head types
        ' ToggleSetC picks which value is typed and which is derived.
        If Not OptHoleCBore.Checked Then
            ' Checked: the depth is typed and the diameter is derived. Otherwise the diameter is
            ' typed and the depth is derived.
            If ToggleSetC.Checked And ToggleSetC.Enabled Then
                PicCountertPreview.Image = ImageListHead.Images(3)
                lblD1.Enabled = False
                lblCouterDiam.Enabled = False
                ComboCounterDiameter.Enabled = False
                ComboCounterDepth.Enabled = True
                lblC.Enabled = True
                lblCounterDepth.Enabled = True
                CalcCounterDiam()
            Else
                PicCountertPreview.Image = ImageListHead.Images(2)
                lblD1.Enabled = True
                lblCouterDiam.Enabled = True
                ComboCounterDiameter.Enabled = True
                ComboCounterDepth.Enabled = False
                lblC.Enabled = False
                lblCounterDepth.Enabled = False
                CalcCounterDepth()
            End If
        Else
            PicCountertPreview.Image = ImageListHead.Images(0)
            lblD1.Enabled = True
            lblCouterDiam.Enabled = True
            ComboCounterDiameter.Enabled = True
            ComboCounterDepth.Enabled = True
            lblC.Enabled = True
            lblCounterDepth.Enabled = True
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function Name: CalcCounterDepth
    ' Description:   Gets the depth of a counterbore based on the diameter
    '                and the countersink angle
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CalcCounterDepth()
        ' Set the local variables for mesuring 
        Dim dCAngle As Double
        Dim dStDim As Double
        Dim dDepth As Double
        Dim dReal As Double
        Dim dTmpPitch As Double

        ' Stays zero when the tolerance toggle is off on tab 0, so the radius is left unadjusted.
        dTmpPitch = 0
        ' Get the hole dimension
        dStDim = Val(ComboSTDDim.Text.Replace(",", ".")) / 2

        ' If the option gas is checked, the hole s diameter will be get from the gas chart
        Dim strSizeGas As String
        If ToggleGas.Checked Then
            strSizeGas = comboGasDim.SelectedItem
            ' A pipe thread size replaces the typed diameter completely.
            dStDim = DataUtils.getDiametroGasValue(strSizeGas, ComboUOM.SelectedIndex) / 2
        End If

        ' Set the value of the taping diameter
        If TabType.SelectedIndex = 1 Then ' Is the tab of thread hole 
            If ToggleGas.Checked Then
                dTmpPitch = DataUtils.getPassoFilettoGasValue(comboGasDim.SelectedItem, ComboPitch.SelectedIndex)
            Else
                dTmpPitch = DataUtils.getPassoFilettoValue(dStDim * 2, ComboPitch.SelectedIndex)
            End If
        Else
            If ToggleToll.Checked Then
                ' Get toll from selected combo value
                dTmpPitch = DataUtils.getTollValue(dStDim * 2, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
            End If
        End If
        ' This parses as (SelectedIndex = 0) = True, a plain test for tab 0. On tab 0 half the
        ' tolerance is added to the radius; on the thread tab half the pitch is taken off.
        ' Example: M8 with pitch 1.25 gives a radius of 4 - 0.625 = 3.375.
        If (TabType.SelectedIndex = 0 = True) Then
            dStDim = dStDim + dTmpPitch / 2
        Else
            dStDim = dStDim - dTmpPitch / 2
        End If

        ' Get the cb dimension
        dReal = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2

        ' Calc the cb dimension based on cs dimension (d1)
        dCAngle = Val(ComboCounterAngle.Text.Replace(",", "."))
        ' Degrees become radians through 2*PI/360, and the radius difference is divided by the
        ' tangent. Example: diameter 10 (dReal 5), hole 6 (dStDim 3), angle 90:
        ' Tan(45°) = 1, so depth = (5 - 3) / 1 = 2.
        dDepth = System.Math.Round((dReal - dStDim) / System.Math.Tan((2 * System.Math.PI / 360) * dCAngle / 2), 3)
        ' A counter diameter smaller than the hole gives a negative result, and Abs turns it into
        ' a positive depth.
        dDepth = System.Math.Abs(dDepth)

        ' Set new cb depth value
        ComboCounterDepth.Text = dDepth.ToString.Replace(",", ".")
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function Name: CalcCounterDiam
    ' Description:   Gets the counterbore diameter based on the depth
    '                and the countersink angle
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CalcCounterDiam()
        ' Set the local variables and init
        Dim dCAngle As Double
        Dim dStDim As Double
        Dim dReal As Double
        Dim dDepth As Double
        Dim dTmpPitch As Double

        ' Stays zero when the tolerance toggle is off on tab 0, so the radius is left unadjusted.
        dTmpPitch = 0

        ' Get the depth
        dStDim = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
        dDepth = Val(ComboCounterDepth.Text.Replace(",", "."))

        ' Get the hole dimension
        Dim strSizeGas As String
        If ToggleGas.Checked Then
            strSizeGas = comboGasDim.SelectedItem
            dStDim = DataUtils.getDiametroGasValue(strSizeGas, ComboUOM.SelectedIndex) / 2
        End If

        ' Set the value of the taping diameter
        If TabType.SelectedIndex = 1 Then ' Is the tab of thread hole 
            If ToggleGas.Checked Then
                dTmpPitch = DataUtils.getPassoFilettoGasValue(comboGasDim.SelectedItem, ComboPitch.SelectedIndex)
            Else
                dTmpPitch = DataUtils.getPassoFilettoValue(dStDim * 2, ComboPitch.SelectedIndex)
            End If
        Else
            If ToggleToll.Checked Then
                ' Get toll from selected combo value
                dTmpPitch = DataUtils.getTollValue(dStDim * 2, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
            End If
        End If
        If (TabType.SelectedIndex = 0 = True) Then
            dStDim = dStDim + dTmpPitch / 2
        Else
            dStDim = dStDim - dTmpPitch / 2
        End If

        ' Calc the cd dimension based on cb dimension (d1)
        dCAngle = Val(ComboCounterAngle.Text.Replace(",", "."))
        ' Example: depth 2, angle 90, hole 6 (dStDim 3): dReal = 2 * Tan(45°) = 2, so the diameter
        ' is (2 + 3) * 2 = 10.
        dReal = dDepth * System.Math.Tan((2 * System.Math.PI / 360) * dCAngle / 2)

        ' Set new cd diameter value
        ComboCounterDiameter.Text = FormatNumber((dReal + dStDim) * 2, m_iPrecision)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleGas_CheckedChanged
    ' Description:   Changes the value of holr combo depending on Inch/mm 
    '                   radio button that's clicked
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleGas_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleGas.CheckedChanged
        If ToggleGas.Checked Then                                                       ' Chart value
            ComboSTDDim.Visible = False
            setComboTollVisibility(False)
            comboGasDim.Visible = True
            ' Unchecking first runs ToggleToll_CheckedChanged, which hides the tolerance combo and
            ' recalculates before the toggle is disabled.
            ToggleToll.Checked = False                                                  ' Disable the tollerance
            ToggleToll.Enabled = False
            If TabType.SelectedIndex = 1 Then                                           ' Set the label counterbore or thread 
                lblDiam.Text = "G"
            End If
            ' Setting an index that is already selected raises no event, so the handler is called
            ' directly on the next line.
            If comboGasDim.SelectedIndex <= 0 And comboGasDim.Items.Count > 0 Then
                comboGasDim.SelectedIndex = 0                                           ' Get the first element of combobox without changing the value
            End If
            ' The handler ignores its arguments, so Nothing is passed for both.
            comboGasDim_SelectedIndexChanged(Nothing, Nothing)
        Else                                                                            ' Comboo value
            ComboSTDDim.Visible = True
            comboGasDim.Visible = False
            ' Tolerance applies only to plain holes on tab 0. Threads use the pitch instead.
            If TabType.SelectedIndex = 0 Then ToggleToll.Enabled = True                 ' Enable the tollerance
            If TabType.SelectedIndex = 0 And ToggleToll.Checked Then
                setComboTollVisibility(True)                                         ' Enable/disable the toll combo
                ComboToll.Visible = True
            End If
            If TabType.SelectedIndex = 1 Then                                           ' Set the label counterbore or thread 
                lblDiam.Text = "M"
            Else                                                                        ' Set the label of the hole diameter 
                lblDiam.Text = "d"
            End If
            If Val(ComboSTDDim.Text) <= 0.0 Then                                        ' Initialize the hole value
                ' This selects the second list entry. Outside init it also fires
                ' ComboSTDDim_SelectedIndexChanged, which validates before the call below.
                ComboSTDDim.SelectedIndex = 1
            End If
            ComboSTDDim_Validating(Nothing, Nothing)
        End If

        ' Update Callout
        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleToll_CheckedChanged
    ' Description:   Enables/disables the toll combo box 
    '                based on the toll check value this field event is equal
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleToll_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleToll.CheckedChanged
        '  disable the toll combo box 
        If Not ToggleToll.Checked Then
            setComboTollVisibility(False)
            ' With ToggleSetC disabled, nothing is recalculated after a tolerance change.
            If ToggleSetC.Enabled Then
                If ToggleSetC.Checked Then
                    ' The sender passed here is never read by either validator.
                    ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                Else
                    ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                End If
            End If
            '  enable the toll combo box 
        Else
            setComboTollVisibility(True)
            If ToggleSetC.Enabled Then
                If ToggleSetC.Checked Then
                    ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                Else
                    ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                End If
            End If
        End If
        Call UpdateLabelRealDiameter() ' Update the diameter after change the toll and the hole diameter in the option gas
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function Name:  setComboTollVisibility
    ' Description:    Set visibility of the combo toll
    Private Sub setComboTollVisibility(bflag As Boolean)
        If bflag Then
            ComboToll.Visible = True
        Else
            ComboToll.Visible = False
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleApplyTaper_CheckedChanged
    ' Description:   Enables/disables the taper angle fields
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleApplyTaper_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleApplyTaper.CheckedChanged
        lblTaperAngle.Enabled = ToggleApplyTaper.Checked
        lblG.Enabled = ToggleApplyTaper.Checked
        ComboTaperAngle.Enabled = ToggleApplyTaper.Checked
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ToggleCallout_CheckedChanged
    ' Description:   Enables/disables the callout string
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToggleCallout_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleCallout.CheckedChanged
        If ToggleCallout.Checked Then
            txtCallout.Enabled = True
            txtCallout.Text = elaborateCalloutString()      ' Generate callout string
        Else
            txtCallout.Enabled = False
            txtCallout.Text = ""
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    toggleCalloutOptions_CheckedChanged
    ' Description:   Enables/disables callout options
    '                based on the toggles clicked
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub toggleCalloutOptions_CheckedChanged(sender As Object, e As EventArgs) _
        Handles ToggleCalloutTD.CheckedChanged,
                toggleCalloutP.CheckedChanged,
                ToggleCalloutC.CheckedChanged,
                ToggleCalloutD1.CheckedChanged,
                ToggleCalloutH.CheckedChanged
        ' Toggles set while the form loads must not rebuild the callout.
        If m_bOnInit = True Then
            Exit Sub
        End If

        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDiameter_SelectedIndexChanged
    ' Description:   Validates the given counter bore diameter
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboCounterDiameter_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboCounterDiameter.SelectedIndexChanged
        ' Picking a list item recalculates at once instead of waiting until focus leaves the
        ' field.
        ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDiameter_TextChanged
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboCounterDiameter_TextChanged(sender As Object, e As EventArgs) _
        Handles ComboCounterDiameter.TextChanged
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDiameter_Validating
    ' Description:   Validates the given counter bore diameter
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboCounterDiameter_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles ComboCounterDiameter.Validating
        Dim dMin As Double         ' counter bore depth

        ' A simple hole has no head to check and also leaves the callout as it is.
        If OptHoleSimple.Checked Then ' nothing to validate on a simple hole
            Exit Sub
        End If

        ' Vaidate the sender field
        dMin = Val(ComboCounterDepth.Text.Replace(",", "."))
        If dMin > 0 Then
            If dMin >= Val(ComboLength.Text.Replace(",", ".")) Then
                ' Example: counter depth 5 with hole length 4 sets the length to 10.
                ComboLength.Text = CStr(dMin * 2)
            End If
        End If

        ' Validate counterbore
        If OptHoleCDrill.Checked Or OptHoleCSink.Checked Then
            If ToggleSetC.Enabled Then
                If ToggleSetC.Checked Then      ' Calculate the counterbore diameter based on the depth
                    CalcCounterDiam()
                Else                            ' Calculate the counterbore depth based on the diameter
                    CalcCounterDepth()
                End If
            Else
                ' Calculate the counterbore depth based on the diameter
                CalcCounterDepth()
            End If
        End If

        ' Update Callout
        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDepth_SelectedIndexChanged
    ' Description:   Validates the given counter bore depth
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboCounterDepth_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboCounterDepth.SelectedIndexChanged
        ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDepth_TextChanged
    ' Description:   Validates the given counter bore depth
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboCounterDepth_TextChanged(sender As Object, e As EventArgs) _
        Handles ComboCounterDepth.TextChanged
        ' This runs on every keystroke. The loop through CalcCounterDepth ends because that method
        ' reads only the diameter, hole and angle, so its second write is the same text and
        ' TextChanged does not fire again.
        ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboCounterDepth_Validating
    ' Description:   Validates the given counter bore depth
    Private Sub ComboCounterDepth_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles ComboCounterDepth.Validating
        Dim dMin As Double         ' counter bore depth

        ' Exits until the hole shape is set, and during startup, so partly loaded fields raise no
        ' errors.
        If m_objShapeHole Is Nothing Then Exit Sub
        If m_bOnStartup Then Exit Sub

        ' Vaidate the sender field
        dMin = Val(ComboCounterDepth.Text.Replace(",", "."))
        If dMin > 0 Then
            If dMin >= Val(ComboLength.Text.Replace(",", ".")) Then
                ErrorProvider.SetError(ComboCounterDepth, (My.Resources.MSG_CounterDeptGreatherThanDepth))
                ' A countersink only shows the error icon. OK and Apply are disabled only for
                ' counterbore and counterdrill.
                If OptHoleCBore.Checked Or OptHoleCDrill.Checked Then
                    StatusLabel.Text = (My.Resources.MSG_CounterDeptGreatherThanDepth)
                    btnApply.Enabled = False
                    btnOk.Enabled = False
                End If
                ' Exiting here also skips the callout update.
                Exit Sub
            Else                                            'Disable the error icon  
                If OptHoleCBore.Checked Then
                    If Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboCounterDepth.Text.Replace(",", ".")) Then
                        ' The thread depth is kept at least 1 unit past the counterbore depth.
                        ' Example: counter depth 4 gives thread depth 5.
                        txtThreadDepth.Text = Val(ComboCounterDepth.Text.Replace(",", ".")) + 1 ' Updating Hole Length
                    End If
                End If
                ErrorProvider.SetError(ComboCounterDepth, "")
                btnApply.Enabled = True
                btnOk.Enabled = True
                StatusLabel.Text = ""
            End If
        Else
            ' Empty text reads as 0 through Val and lands here.
            If OptHoleCBore.Checked Or OptHoleCDrill.Checked Then
                ErrorProvider.SetError(ComboCounterDepth, (My.Resources.MSG_ValueMustBeGreatherThanZero))
                StatusLabel.Text = (My.Resources.MSG_ValueMustBeGreatherThanZero)
                btnApply.Enabled = False
                btnOk.Enabled = False
            End If
            Exit Sub
        End If

        ' New check
        If OptHoleCSink.Checked Then
            If ToggleSetC.Enabled Then
                If ToggleSetC.Checked Then
                    ' This writes ComboCounterDiameter.Text. Its TextChanged handler is empty, so
                    ' this does not re-enter.
                    CalcCounterDiam()
                Else
                    ' This writes ComboCounterDepth.Text, which re-enters this handler through
                    ' TextChanged once.
                    CalcCounterDepth()
                End If
            Else
                CalcCounterDepth()
            End If
        End If

        ' Update Callout
        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboPitch_SelectedIndexChanged
    ' Description:   Updates the pitch value for the selected pitch
    Private Sub ComboPitch_SelectedIndexChanged(sender As Object, e As EventArgs) _
                    Handles ComboPitch.SelectedIndexChanged
        Dim dVal As Double
        If m_bOnInit = True Then Exit Sub

        ' Index 0 is millimetres, anything else is inches.
        If ComboUOM.SelectedIndex = 0 Then                                          ' Is UOM in mm ?
            If Not ToggleGas.Checked Then                                           ' Calculate the metric pitch
                txtPitch.Text = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), ComboPitch.SelectedIndex)
                If ToggleSetC.Enabled Then
                    If ToggleSetC.Checked Then
                        ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                    Else
                        ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                    End If
                End If
                UpdateLabelRealDiameter()
            Else                                                                    ' Calculate the gas pitch 
                txtPitch.Text = DataUtils.getPassoFilettoGasValue(comboGasDim.SelectedItem.ToString(), ComboPitch.SelectedIndex)
                dVal = 0
                If TabType.SelectedIndex = 1 Then                                   ' Get the minor diameter case taping thread
                    dVal = DataUtils.getDiametroFilettatoGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
                Else                                                                ' Get the minor diameter
                    dVal = DataUtils.getDiametroGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
                End If
                ' The displayed real diameter is the table diameter minus the pitch.
                dVal = dVal - Val(txtPitch.Text.Replace(",", "."))                  ' Set the value of diameter reatil
                lblDReal.Text = dVal
            End If

            ' Only pitch index 0 turns on the pitch in the callout. Any other index unchecks and
            ' locks it.
            If ComboPitch.SelectedIndex = 0 Then
                toggleCalloutP.Checked = True
                toggleCalloutP.Enabled = True
            Else
                toggleCalloutP.Checked = False
                toggleCalloutP.Enabled = False
            End If
        Else
            toggleCalloutP.Enabled = True
            Try
                ' Inch lists hold threads per inch, so the pitch is 1 / TPI rounded to 4 places.
                ' Example: 20 TPI gives 0.05. Any exception leaves txtPitch as it was.
                txtPitch.Text = System.Math.Round(1 / Val(ComboPitch.SelectedItem), 4)
            Catch ex As Exception
            End Try
        End If

        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub 'ComboPitch_SelectedIndexChanged

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    comboGasDim_SelectedIndexChanged
    ' Description:   Set the title and set the callout string with 
    '                  the referred value.
    Private Sub comboGasDim_SelectedIndexChanged(sender As Object, e As EventArgs) _
                    Handles comboGasDim.SelectedIndexChanged
        If Not m_bOnInit Then
            ' The trimmed item is copied to Text because the pitch lookup below reads Text.
            comboGasDim.Text = Trim(comboGasDim.SelectedItem)

            ' Calculate the taping thread
            If TabType.SelectedIndex = 1 Then
                ' Only threaded holes get a pitch from the pipe table.
                txtPitch.Text = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, ComboPitch.SelectedIndex)
                If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
            End If

            ' Calculate the diameter 
            Dim dVal As Double
            dVal = 0
            If TabType.SelectedIndex = 1 Then                                   ' Get the minor diameter case taping thread
                dVal = DataUtils.getDiametroFilettatoGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
            Else                                                                ' Get the minor diameter
                dVal = DataUtils.getDiametroGasValue(comboGasDim.SelectedItem.ToString(), ComboUOM.SelectedIndex)
            End If
            ' On tab 0 txtPitch is not refreshed here, so the value it already holds is what gets
            ' subtracted.
            dVal = dVal - Val(txtPitch.Text.Replace(",", "."))                  ' Set the value of diameter reatil
            lblDReal.Text = dVal
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:       ComboSTDDim_SelectedIndexChanged
    ' Description:      Change the Combo STD value 
    Private Sub ComboSTDDim_SelectedIndexChanged(sender As Object, e As EventArgs) _
                    Handles ComboSTDDim.SelectedIndexChanged
        If Not m_bOnInit Then
            ' The text is set before validation because the validators read Text, not
            ' SelectedItem.
            ComboSTDDim.Text = ComboSTDDim.SelectedItem.ToString.Trim
            ComboSTDDim_Validating(ComboSTDDim, New System.ComponentModel.CancelEventArgs)
            ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:       ComboSTDDim_Validating
    ' Description:      Validation of the Combo STD
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboSTDDim_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles ComboSTDDim.Validating
        Dim dCBoreDim As Double
        Dim dCBoreDepth As Double

        ' Vaidate the sender field
        If m_bOnInit Then Exit Sub

        If (Val(ComboSTDDim.Text.Replace(",", ".")) > 0) Then
            dCBoreDim = 0
            dCBoreDepth = 0
            If ComboUOM.SelectedIndex = 0 Then ' MM
                ' Calculate the taping thread
                If TabType.SelectedIndex = 1 Then
                    txtPitch.Text = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), ComboPitch.SelectedIndex)
                End If
                ' Get counterbore size ISO
                If ToggleLoadStandardAuto.Checked Then
                    Call LoadCBoreSettings()
                Else
                    ' Get counterbore size NON ISO
                    ErrCBore.SetError(ComboCounterDiameter, "")
                    ' ErrCBore only marks non-standard sizes and never disables OK or Apply.
                    ErrCBore.SetError(ComboCounterDepth, "")
                    If DataUtils.getIncassoValue(Val(ComboSTDDim.Text.Replace(",", ".")), dCBoreDim, dCBoreDepth, ComboUOM.SelectedIndex) Then
                        ' Sizes are compared exactly as Doubles, so any difference from the table
                        ' flags the field.
                        If dCBoreDim <> Val(ComboCounterDiameter.Text.Replace(",", ".")) Then
                            ErrCBore.SetError(ComboCounterDiameter, "Value Not Standard")
                        End If
                        If dCBoreDepth <> Val(ComboCounterDepth.Text.Replace(",", ".")) Then
                            ErrCBore.SetError(ComboCounterDepth, "Value Not Standard")
                        End If
                    End If
                End If
                ' Check setting counterbore
                If ToggleSetC.Enabled Then
                    If ToggleSetC.Checked Then
                        ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                    Else
                        ComboCounterDiameter_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                    End If
                End If
                ' enable button 
                ErrorProvider.SetError(ComboSTDDim, "")
                btnApply.Enabled = True
                btnOk.Enabled = True
            Else  ' INCH
                ' load inch pitch
                DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))
                If ComboPitch.Items.Count > 0 Then ComboPitch.SelectedIndex = 0
                Try
                    txtPitch.Text = System.Math.Round(1 / Val(ComboPitch.SelectedItem), 4)
                Catch ex As Exception
                End Try
            End If

            ' Update Callout
            If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
            ' Update Real diameter
            UpdateLabelRealDiameter()
        Else
            ' Enable error icon
            StatusLabel.Text = (My.Resources.MSG_ValueMustBeGreatherThanZero)
            ErrorProvider.SetError(ComboSTDDim, (My.Resources.MSG_ValueMustBeGreatherThanZero))
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboLength_SelectedIndexChanged
    ' Description:   Validates the given hole depth
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboLength_SelectedIndexChanged(sender As Object, e As EventArgs) _
                Handles ComboLength.SelectedIndexChanged
        Dim dStDiam As Double           ' Standard diameter
        Dim dDepth As Double            ' Hole depth
        Dim dDiamG As Double            ' Counterbore diameter

        ' Exit if on inizialization
        If m_bOnInit Then Exit Sub

        ' SelectedItem is copied into Text because every check below reads Text.
        ComboLength.Text = ComboLength.SelectedItem ' Set the value in String 

        ' If option through hole is not selected
        If Not ToggleThrough.Checked Then
            dStDiam = Val(ComboSTDDim.Text.Replace(",", "."))
            dDepth = Val(ComboLength.Text.Replace(",", "."))

            ' If option counterbore is selected
            If OptHoleCBore.Checked Then ' Depth must be twice the counterbore depth
                If Val(ComboCounterDepth.Text.Replace(",", ".")) >= dDepth Then
                    ' CInt rounds halves to even. Example: length 9 gives 4 and length 7 gives 4.
                    ComboCounterDepth.Text = CInt(dDepth / 2)
                End If
            Else
                If OptHoleCSink.Checked Then                    ' Countersink verification

                    ' Get the taped thread diameter
                    Dim dStDiamTol As Double
                    If TabType.SelectedIndex = 0 Then
                        If ToggleToll.Checked Then
                            ' The radius used is (diameter - tolerance) / 2.
                            dStDiamTol = dStDiam - DataUtils.getTollValue(dStDiam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                            dStDiamTol = dStDiamTol / 2
                        Else
                            dStDiamTol = dStDiam / 2
                        End If
                    Else
                        ' Get the pitch diameter
                        dStDiamTol = dStDiam - Val(txtPitch.Text.Replace(",", "."))
                        dStDiamTol = dStDiamTol / 2
                    End If

                    ' Get the cb diameter
                    dDiamG = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2
                    ' Same head depth formula as CalcCounterDepth.
                    dDiamG = (dDiamG - dStDiamTol) / System.Math.Tan((2 * System.Math.PI / 360) * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)
                    ' The new length is twice the head depth.
                    If dDiamG > dDepth Then ComboLength.Text = CStr(dDiamG * 2)
                    If ComboCounterDepth.Enabled = True Then
                        ComboCounterDepth_Validating(ComboCounterDiameter, New System.ComponentModel.CancelEventArgs)
                    End If
                Else
                    If OptHoleCDrill.Checked Then   ' Counterdrill verification

                        ' Get the taped thread diameter
                        Dim dStDiamTol As Double
                        If TabType.SelectedIndex = 0 Then
                            ' Get taped thread diameter case toll
                            If ToggleToll.Checked Then
                                dStDiamTol = dStDiam - DataUtils.getTollValue(dStDiam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                                dStDiamTol = dStDiamTol / 2
                            Else
                                dStDiamTol = dStDiam / 2
                            End If
                        Else
                            ' Get the pitch diameter
                            dStDiamTol = dStDiam - Val(txtPitch.Text.Replace(",", "."))
                            dStDiamTol = dStDiamTol / 2
                        End If
                        ' Get the cb diamater
                        dDiamG = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2
                        dDiamG = (dDiamG - dStDiamTol) / System.Math.Tan((2 * System.Math.PI / 360) * Val(ComboCounterAngle.Text) / 2)

                        ' Get the cb size and set new value in oll lenght
                        If dDiamG > dDepth Then ComboLength.Text = CStr(dDiamG * 2)
                    End If
                End If
            End If

        Else
            If txtThreadDepth.Enabled Then
                ' For a through hole the thread depth follows the hole length.
                txtThreadDepth.Text = ComboLength.Text
            End If
        End If

        ' Check hole enable drill parts
        If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
            ToggleDrillParts.Enabled = True
        End If

        ' Update Hole
        UpdateHole()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:     ComboLength_TextChanged
    ' Description:    Called when the text changes in the combo
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboLength_TextChanged(sender As Object, e As EventArgs) _
                Handles ComboLength.TextChanged
        ' Update enabling of drill parts
        If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
            ToggleDrillParts.Enabled = True
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboLength_Validating
    ' Description:   Validates the given hole depth
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboLength_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) _
                Handles ComboLength.Validating
        Dim dStDiam As Double           ' hole standard diameter
        Dim dDiamG As Double            ' hole counterbore diameter

        ' Vaidate the sender field
        If Val(ComboLength.Text.Replace(",", ".")) > 0 Then
            ErrorProvider.SetError(ComboLength, "")
            btnApply.Enabled = True
            btnOk.Enabled = True
            If OptHoleCBore.Checked Then ' Hole depth must exceed the counterbore depth
                If Val(ComboCounterDepth.Text.Replace(",", ".")) >= Val(ComboLength.Text.Replace(",", ".")) Then
                    ' The string is converted to a number by the current culture before doubling.
                    ' Example: "5" gives 10.
                    ComboLength.Text = ComboCounterDepth.Text * 2
                End If
            Else
                If OptHoleCSink.Checked Then        ' Hole depth must exceed the countersink depth
                    dStDiam = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
                    dDiamG = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2
                    ' Val reads the angle text first, and the /2 applies to the number it returns.
                    dDiamG = (dDiamG - dStDiam) / System.Math.Tan((2 * System.Math.PI / 360) * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)
                    If dDiamG >= Val(ComboLength.Text.Replace(",", ".")) Then
                        ComboLength.Text = CStr(dDiamG * 2)
                    End If
                Else
                    If OptHoleCDrill.Checked Then   ' Update 
                        dStDiam = Val(ComboSTDDim.Text.Replace(",", ".")) / 2
                        dDiamG = Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2
                        dDiamG = (dDiamG - dStDiam) / System.Math.Tan((2 * System.Math.PI / 360) * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)
                        ' For a counterdrill the counter depth is added to the head depth.
                        dDiamG = dDiamG + Val(ComboCounterDepth.Text.Replace(",", "."))
                        If Val(ComboCounterDepth.Text.Replace(",", ".")) >= Val(ComboLength.Text.Replace(",", ".")) Then
                            ComboLength.Text = CStr(dDiamG * 2)
                        End If
                    End If
                End If
            End If


            ' Update Callout
            If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()

            ' Check hole enable drill parts
            If Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM > ConvertValToUOM(0.5) Then
                ToggleDrillParts.Enabled = True
            End If

            ' Update Hole
            UpdateHole()
        Else
            ' Enable error icon
            StatusLabel.Text = (My.Resources.MSG_ValueMustBeGreatherThanZero)
            ErrorProvider.SetError(ComboLength, (My.Resources.MSG_ValueMustBeGreatherThanZero))
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboBottomAngle_SelectedIndexChanged
    ' Description:   Validates the given bottom angle
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboBottomAngle_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboBottomAngle.SelectedIndexChanged
        ' Str puts a leading space before positive numbers, which Trim removes.
        ComboBottomAngle.Text = Trim(Str(ComboBottomAngle.SelectedItem))
        ComboBottomAngle_Validating(ComboBottomAngle, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' TextUpdate is raised for user edits, not for Text set in code, so the writes made while
    ''' validating do not call back here.
    ''' </summary>
    Private Sub ComboBottomAngle_TextUpdate(sender As Object, e As EventArgs) Handles ComboBottomAngle.TextUpdate
        ComboBottomAngle_Validating(ComboBottomAngle, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboBottomAngle_Validating
    ' Description:   Validates the given bottom angle
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboBottomAngle_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) _
        Handles ComboBottomAngle.Validating

        ' Vaidate the sender field
        If Val(ComboBottomAngle.Text.Replace(",", ".")) <= 0 Then

            ' Set the value 
            ComboBottomAngle.Text = "0"
        Else
            ' Values are held to 0..180. changePointAngle then turns 180 into 0, so entering 180
            ' or more ends as a flat bottom.
            If Val(ComboBottomAngle.Text.Replace(",", ".")) >= 180 Then

                ' Set the value
                ComboBottomAngle.Text = "180"
            End If
        End If

        ' Change the value of the point angle
        changePointAngle()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function Name:  changePointAngle
    ' Description:    Change the value of the point angle and point angle button
    Private Sub changePointAngle()
        Dim dCancelAngle As Double  ' bottom angle

        ' Initialize the cancel angle
        dCancelAngle = Math.Abs(Val(ComboBottomAngle.Text))

        ' Change the point angle in case of grater of the 180 value
        If dCancelAngle >= 180 Then
            ' Example: 180 becomes 0 and is treated as flat below.
            dCancelAngle -= 180
            ComboBottomAngle.Text = Trim(Str(dCancelAngle))
            ComboBottomAngle.Refresh()
        End If

        ' Update the value of the point angle if the value is 0
        If dCancelAngle = 0 Then

            ' set the value 0 and flat bottom
            ComboBottomAngle.Text = "0"
            ' This raises ToggleBottomFlat_CheckedChanged only when the state actually changes.
            ' That handler sets "0" and locks the angle.
            ToggleBottomFlat.Checked = True
        Else
            ToggleBottomFlat.Checked = False
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Event Name:    ComboTaperAngle_SelectedIndexChanged
    ' Description:   Sets the selected taper angle
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ComboTaperAngle_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles ComboTaperAngle.SelectedIndexChanged
        ' CStr copies the chosen item as text without changing its value.
        ComboTaperAngle.Text = CStr(ComboTaperAngle.SelectedItem)
    End Sub

#End Region

End Class
