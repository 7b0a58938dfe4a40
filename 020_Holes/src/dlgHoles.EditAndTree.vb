' Fills the hole dialog's controls from an existing hole shape and lists the part's drilled
' features in an Infragistics UltraTree. Each initEdit routine creates a hole object of one kind,
' asks it to read m_objShapeHole through GetHoleInformationsByShape, and copies the result into
' the unit, type tab, diameter, pitch, callout, tolerance, taper and bottom controls. All four set
' m_bDontUpdateHole to True before touching any control and back to False as their last step,
' whether or not the read succeeded. populateTreeViewHoles rebuilds m_HoleArrList and the tree
' together from m_objPartToDrill, adding each accepted feature to both in the same order.
Imports Infragistics.Win.UltraWinTree

Imports DordaTra

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region " Dialog Initialize "

    ''' <summary>
    ''' Loads a simple hole from m_objShapeHole into the dialog. When GetHoleInformationsByShape
    ''' returns False, no control is changed and only the flag is raised and lowered again.
    ''' </summary>
    Private Sub initEditHoleSimple()
        Dim cHoleSimple As New HoleSimple

        ' Stays True for the whole copy below and is reset at the end on both the success and the
        ' failure path.
        m_bDontUpdateHole = True

        If cHoleSimple.GetHoleInformationsByShape(m_objShapeHole) = True Then

            ' ComboUOM index 1 marks an imperial hole and index 0 a metric one; the same mapping
            ' is used by all four init routines.
            If cHoleSimple.IsImperial = True Then
                ComboUOM.SelectedIndex = 1
            Else
                ComboUOM.SelectedIndex = 0
            End If

            OptHoleSimple.Checked = True
            ToggleThrough.Checked = cHoleSimple.isThrough
            ' FormatNumber rounds Depth to m_iPrecision decimals using the current culture, e.g.
            ' 12.5 with precision 2 becomes 12.50, or 12,50 under a comma culture.
            ComboLength.Text = FormatNumber(cHoleSimple.Depth, m_iPrecision)

            ' A threaded hole opens tab 1 and fills the thread, pitch and callout fields; an
            ' unthreaded one opens tab 0 and fills diameter and tolerance instead.
            If cHoleSimple.isThread = True Then
                TabType.SelectedIndex = 1
                ToggleGas.Checked = cHoleSimple.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    ' FindStringExact returns -1 when the stored code is not in the list, and in
                    ' that case the GAS combo keeps whatever selection it already had.
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleSimple.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ' When no code is stored, the numeric Diameter is converted to text and
                    ' written into Code, so the standard diameter combo still gets a value.
                    If (cHoleSimple.Code = "") Then
                        cHoleSimple.Code = cHoleSimple.Diameter
                    End If
                    ComboSTDDim.Text = cHoleSimple.Code
                End If

                txtThreadDepth.Text = FormatNumber(cHoleSimple.ThreadDepth, m_iPrecision)

                If cHoleSimple.IsImperial = False Then

                    If ToggleGas.Checked = False Then

                        ' Commas are turned into dots before Val because Val reads only a dot as
                        ' decimal separator; e.g. "10,5" gives 10.5 instead of stopping at 10.
                        Dim sPassoFilettoMin As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
                        Dim sPassoFilettoMax As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)

                        ' A stored pitch at or below the index-0 value for this diameter selects
                        ' pitch entry 0 and keeps the P callout toggle checked and enabled; a
                        ' larger pitch selects entry 1 and unchecks and disables the toggle.
                        ' Example: index-0 value "1,5" and ThreadPitch 1.25 gives 1.25 <= 1.5, so
                        ' entry 0.
                        If cHoleSimple.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        Else
                            ComboPitch.SelectedIndex = 1
                            toggleCalloutP.Checked = False
                            toggleCalloutP.Enabled = False
                        End If
                    Else

                        ' For a GAS thread the value is looked up by the GAS combo text rather
                        ' than by a numeric diameter.
                        Dim sPassoFilettoMin As String : sPassoFilettoMin = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        Dim sPassoFilettoMax As String : sPassoFilettoMax = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)

                        ' The same threshold test picks pitch entry 0 or 1 here, and the P callout
                        ' toggle ends up checked and enabled in both outcomes.
                        If cHoleSimple.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        Else
                            ComboPitch.SelectedIndex = 1
                            toggleCalloutP.Checked = True
                            toggleCalloutP.Enabled = True
                        End If

                    End If
                    ' The metric pitch text is the unrounded Double string with commas replaced by
                    ' dots, e.g. 1.25 stays "1.25".
                    txtPitch.Text = cHoleSimple.ThreadPitch.ToString.Replace(",", ".")


                Else
                    ' The pitch combo is refilled for the current diameter first, so the stored
                    ' ThreadPerInch value is searched among entries that match that diameter.
                    DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))

                    Dim iIndex As Integer = ComboPitch.FindStringExact(cHoleSimple.ThreadPerInch)
                    If iIndex >= 0 Then
                        ComboPitch.SelectedIndex = iIndex
                    End If

                    ' Imperial pitch is rounded to four decimals, e.g. 0.0625 stays 0.0625 and
                    ' 0.04166666 becomes 0.0417.
                    txtPitch.Text = FormatNumber(cHoleSimple.ThreadPitch, 4)

                End If

                txtCallout.Text = cHoleSimple.Callout
                ' ToggleCallout is only switched on for a non-empty callout and is never cleared
                ' here; the other callout toggles copy their flags directly.
                If cHoleSimple.Callout <> "" Then ToggleCallout.Checked = True
                ToggleCalloutTD.Checked = cHoleSimple.CalloutTD
                ToggleCalloutH.Checked = cHoleSimple.CalloutH
                ToggleCalloutD1.Checked = cHoleSimple.CalloutD1
                ToggleCalloutC.Checked = cHoleSimple.CalloutC

            Else
                TabType.SelectedIndex = 0
                ToggleGas.Checked = cHoleSimple.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleSimple.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else

                    ' Diameter is shown with a dot separator regardless of culture, e.g. 6,6 under
                    ' a comma culture is written as 6.6.
                    Dim cVal As Double = cHoleSimple.Diameter
                    Dim cValFormatted As String = cVal.ToString.Replace(",", ".")
                    ComboSTDDim.Text = cValFormatted

                End If


                ' TollID is used directly as an index, so it is applied only when the tolerance
                ' list has items; ToggleToll is set for a non-zero HToll and otherwise left
                ' unchanged.
                If ComboToll.Items.Count > 0 Then
                    ComboToll.SelectedIndex = cHoleSimple.TollID
                    If cHoleSimple.HToll <> 0 Then
                        ToggleToll.Checked = True
                    End If
                End If
            End If

            ' The taper text is written even when the angle is 0, but ToggleApplyTaper is only
            ' switched on for a non-zero angle.
            Dim cDblTaperAngle As Double = cHoleSimple.TaperAngle
            Dim cDblTaperAngleFormatted As String = cDblTaperAngle.ToString.Replace(",", ".")
            ComboTaperAngle.Text = cDblTaperAngleFormatted


            If cHoleSimple.TaperAngle <> 0 Then
                ToggleApplyTaper.Checked = True
            End If

            ' A bottom angle of 0 means a flat bottom: the angle combo is disabled and its text
            ' left as it was; any other angle is shown and the combo enabled.
            If cHoleSimple.BottomAngle = 0 Then
                ToggleBottomFlat.Checked = True
                ComboBottomAngle.Enabled = False
            Else
                ComboBottomAngle.Text = CStr(cHoleSimple.BottomAngle)
                ToggleBottomFlat.Checked = False
                ComboBottomAngle.Enabled = True
            End If
        End If

        ' Reached whether or not the read succeeded, so the flag never stays True after this
        ' method.
        cHoleSimple = Nothing
        m_bDontUpdateHole = False
    End Sub

    ''' <summary>
    ''' Counterbore version of the same load. Besides the shared fields it fills counter diameter
    ''' and counter depth, and copies the P callout flag from the stored hole rather than deriving
    ''' it from the pitch.
    ''' </summary>
    Private Sub initEditHoleCBore()
        Dim cHoleCBore As New HoleCBore

        m_bDontUpdateHole = True

        If cHoleCBore.GetHoleInformationsByShape(m_objShapeHole) = True Then

            If cHoleCBore.IsImperial = True Then
                ComboUOM.SelectedIndex = 1
            Else
                ComboUOM.SelectedIndex = 0
            End If

            OptHoleCBore.Checked = True
            If cHoleCBore.isThread = True Then
                TabType.SelectedIndex = 1

                ToggleGas.Checked = cHoleCBore.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCBore.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ' The thread code is used as stored, with no diameter fallback when it is
                    ' empty.
                    ComboSTDDim.Text = cHoleCBore.Code
                End If


                txtThreadDepth.Text = FormatNumber(cHoleCBore.ThreadDepth, m_iPrecision)
                ' This raw pitch text is overwritten below by the metric or imperial formatting,
                ' so only the later assignment is visible.
                txtPitch.Text = cHoleCBore.ThreadPitch.ToString.Replace(",", ".")
                txtCallout.Text = cHoleCBore.Callout
                If cHoleCBore.Callout <> "" Then ToggleCallout.Checked = True
                ToggleCalloutTD.Checked = cHoleCBore.CalloutTD
                toggleCalloutP.Checked = cHoleCBore.CalloutP
                ToggleCalloutH.Checked = cHoleCBore.CalloutH
                ToggleCalloutD1.Checked = cHoleCBore.CalloutD1
                ToggleCalloutC.Checked = cHoleCBore.CalloutC

                If cHoleCBore.IsImperial = False Then

                    If ToggleGas.Checked = False Then

                        Dim sPassoFilettoMin As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
                        Dim sPassoFilettoMax As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)

                        ' Same threshold test as for a simple hole, picking pitch entry 0 or 1,
                        ' but the P callout toggle keeps the value copied from the hole.
                        If cHoleCBore.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If
                    Else

                        Dim sPassoFilettoMin As String : sPassoFilettoMin = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        Dim sPassoFilettoMax As String : sPassoFilettoMax = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)

                        If cHoleCBore.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If

                    End If

                    ' Here the metric pitch is rounded to four decimals while the imperial pitch
                    ' below keeps the raw dotted string, the reverse of the simple-hole routine.
                    txtPitch.Text = FormatNumber(cHoleCBore.ThreadPitch, 4)


                Else
                    ' The imperial pitch combo is refilled for the diameter now in ComboSTDDim
                    ' before ThreadPerInch is looked up.
                    DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))

                    Dim iIndex As Integer = ComboPitch.FindStringExact(cHoleCBore.ThreadPerInch)
                    If iIndex >= 0 Then
                        ComboPitch.SelectedIndex = iIndex
                    End If

                    txtPitch.Text = cHoleCBore.ThreadPitch.ToString.Replace(",", ".")

                End If


            Else
                TabType.SelectedIndex = 0

                ToggleGas.Checked = cHoleCBore.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCBore.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ComboSTDDim.Text = cHoleCBore.Diameter.ToString.Replace(",", ".")

                End If


                If ComboToll.Items.Count > 0 Then
                    ' TollID is taken as a list index and applied only when the tolerance combo
                    ' has items.
                    ComboToll.SelectedIndex = cHoleCBore.TollID
                    If cHoleCBore.HToll <> 0 Then
                        ToggleToll.Checked = True
                    End If
                End If
            End If
            ' These fields are filled after the type branch, so threaded and unthreaded
            ' counterbores both get through flag, counter sizes, taper and depth.
            ToggleThrough.Checked = cHoleCBore.isThrough
            ComboCounterDiameter.Text = cHoleCBore.CounterDiameter.ToString.Replace(",", ".")
            ComboCounterDepth.Text = cHoleCBore.CounterDepth.ToString.Replace(",", ".")
            ComboTaperAngle.Text = cHoleCBore.TaperAngle.ToString.Replace(",", ".")
            ' Non-zero taper switches ToggleApplyTaper on; zero leaves it unchanged.
            If cHoleCBore.TaperAngle <> 0 Then ToggleApplyTaper.Checked = True
            ComboLength.Text = FormatNumber(cHoleCBore.Depth, m_iPrecision)

            ' Flat bottom for angle 0 disables the angle combo; any other angle is shown and
            ' enables it.
            If cHoleCBore.BottomAngle = 0 Then
                ToggleBottomFlat.Checked = True
                ComboBottomAngle.Enabled = False
            Else
                ComboBottomAngle.Text = CStr(cHoleCBore.BottomAngle)
                ToggleBottomFlat.Checked = False
                ComboBottomAngle.Enabled = True
            End If

        End If

        cHoleCBore = Nothing
        m_bDontUpdateHole = False
    End Sub

    ''' <summary>
    ''' Countersink version of the load. It fills counter diameter and counter angle instead of
    ''' counter depth, and after the copy it recomputes one counter value from the controls.
    ''' </summary>
    Private Sub initEditHoleCsink()
        Dim cHoleCSink As New HoleCSink

        m_bDontUpdateHole = True

        If cHoleCSink.GetHoleInformationsByShape(m_objShapeHole) = True Then

            If cHoleCSink.IsImperial = True Then
                ComboUOM.SelectedIndex = 1
            Else
                ComboUOM.SelectedIndex = 0
            End If

            OptHoleCSink.Checked = True
            If cHoleCSink.isThread = True Then
                TabType.SelectedIndex = 1
                ToggleGas.Checked = cHoleCSink.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCSink.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ' As with the counterbore, the stored code is used without the diameter
                    ' fallback of the simple hole.
                    ComboSTDDim.Text = cHoleCSink.Code
                End If

                txtThreadDepth.Text = FormatNumber(cHoleCSink.ThreadDepth, m_iPrecision)
                txtCallout.Text = cHoleCSink.Callout
                If cHoleCSink.Callout <> "" Then ToggleCallout.Checked = True
                ToggleCalloutTD.Checked = cHoleCSink.CalloutTD
                toggleCalloutP.Checked = cHoleCSink.CalloutP
                ToggleCalloutH.Checked = cHoleCSink.CalloutH
                ToggleCalloutD1.Checked = cHoleCSink.CalloutD1
                ToggleCalloutC.Checked = cHoleCSink.CalloutC

                If cHoleCSink.IsImperial = False Then

                    If ToggleGas.Checked = False Then

                        Dim sPassoFilettoMin As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
                        Dim sPassoFilettoMax As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)

                        ' Pitch entry 0 or 1 follows the same threshold test; the P callout toggle
                        ' keeps the copied value.
                        If cHoleCSink.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If
                    Else

                        Dim sPassoFilettoMin As String : sPassoFilettoMin = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        Dim sPassoFilettoMax As String : sPassoFilettoMax = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)

                        If cHoleCSink.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If

                    End If

                    ' Metric pitch keeps the unrounded value with a dot separator here, while the
                    ' imperial branch rounds to four decimals.
                    txtPitch.Text = cHoleCSink.ThreadPitch.ToString.Replace(",", ".")


                Else
                    DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))

                    Dim iIndex As Integer = ComboPitch.FindStringExact(cHoleCSink.ThreadPerInch)
                    If iIndex >= 0 Then
                        ComboPitch.SelectedIndex = iIndex
                    End If

                    txtPitch.Text = FormatNumber(cHoleCSink.ThreadPitch, 4)

                End If
            Else

                TabType.SelectedIndex = 0

                ToggleGas.Checked = cHoleCSink.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCSink.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ' Unthreaded countersinks show Diameter with commas replaced by dots.
                    ComboSTDDim.Text = cHoleCSink.Diameter.ToString.Replace(",", ".")
                End If


                ' Tolerance index and toggle are applied only when the tolerance list has entries.
                If ComboToll.Items.Count > 0 Then
                    ComboToll.SelectedIndex = cHoleCSink.TollID
                    If cHoleCSink.HToll <> 0 Then
                        ToggleToll.Checked = True
                    End If
                End If
            End If

            ' The thread depth text follows Depth only for an unthreaded hole; a threaded one keeps
            ' the ThreadDepth value written in the thread branch.
            ComboLength.Text = FormatNumber(cHoleCSink.Depth, m_iPrecision)
            If Not cHoleCSink.isThread Then txtThreadDepth.Text = FormatNumber(cHoleCSink.Depth, m_iPrecision)
            ' Written after the type branch, so both threaded and unthreaded countersinks get
            ' these values.
            ToggleThrough.Checked = cHoleCSink.isThrough
            ComboCounterDiameter.Text = cHoleCSink.CounterDiameter.ToString.Replace(",", ".")
            ComboCounterAngle.Text = cHoleCSink.CounterAngle.ToString.Replace(",", ".")

            Dim cDblTaperAngle As Double = cHoleCSink.TaperAngle
            Dim cDblTaperAngleFormatted As String = cDblTaperAngle.ToString.Replace(",", ".")
            ComboTaperAngle.Text = cDblTaperAngleFormatted

            ' Only a non-zero taper angle turns ToggleApplyTaper on.
            If cHoleCSink.TaperAngle <> 0 Then ToggleApplyTaper.Checked = True

            If cHoleCSink.BottomAngle = 0 Then
                ToggleBottomFlat.Checked = True
                ComboBottomAngle.Enabled = False
            Else
                ComboBottomAngle.Text = CStr(cHoleCSink.BottomAngle)
                ToggleBottomFlat.Checked = False
                ComboBottomAngle.Enabled = True
            End If

        End If

        ' CalcCounterDiam runs only when ToggleSetC is both enabled and checked; every other case
        ' calls CalcCounterDepth. Both run while m_bDontUpdateHole is still True, and they run
        ' even when the read failed and the controls keep their previous values.
        If ToggleSetC.Enabled = True Then
            If ToggleSetC.Checked = True Then
                CalcCounterDiam()
            Else
                CalcCounterDepth()
            End If
        Else
            CalcCounterDepth()
        End If

        ' The flag is cleared only after the recalculation above has finished.
        cHoleCSink = Nothing
        m_bDontUpdateHole = False
    End Sub

    ''' <summary>
    ''' Counterdrill version of the load. It fills counter diameter, counter depth and counter angle
    ''' together, and runs no counter recalculation afterward.
    ''' </summary>
    Private Sub initEditHoleCDrill()
        Dim cHoleCDrill As New HoleCDrill

        m_bDontUpdateHole = True

        If cHoleCDrill.GetHoleInformationsByShape(m_objShapeHole) = True Then

            If cHoleCDrill.IsImperial = True Then
                ComboUOM.SelectedIndex = 1
            Else
                ComboUOM.SelectedIndex = 0
            End If

            OptHoleCDrill.Checked = True
            If cHoleCDrill.isThread = True Then
                TabType.SelectedIndex = 1
                ToggleGas.Checked = cHoleCDrill.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCDrill.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ' The stored code goes into the standard diameter combo unchanged, even when
                    ' empty.
                    ComboSTDDim.Text = cHoleCDrill.Code
                End If

                txtThreadDepth.Text = FormatNumber(cHoleCDrill.ThreadDepth, m_iPrecision)
                txtCallout.Text = cHoleCDrill.Callout
                If cHoleCDrill.Callout <> "" Then ToggleCallout.Checked = True
                ToggleCalloutTD.Checked = cHoleCDrill.CalloutTD
                toggleCalloutP.Checked = cHoleCDrill.CalloutP
                ToggleCalloutH.Checked = cHoleCDrill.CalloutH
                ToggleCalloutD1.Checked = cHoleCDrill.CalloutD1
                ToggleCalloutC.Checked = cHoleCDrill.CalloutC

                If cHoleCDrill.IsImperial = False Then

                    If ToggleGas.Checked = False Then

                        Dim sPassoFilettoMin As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
                        Dim sPassoFilettoMax As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)

                        ' Same threshold test as the other routines; the P callout toggle keeps
                        ' its copied value.
                        If cHoleCDrill.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If
                    Else

                        Dim sPassoFilettoMin As String : sPassoFilettoMin = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)
                        Dim sPassoFilettoMax As String : sPassoFilettoMax = DataUtils.getPassoFilettoGasValue(comboGasDim.Text, 0)

                        ' For GAS threads the comparison value is looked up by the GAS combo text.
                        If cHoleCDrill.ThreadPitch <= Val(sPassoFilettoMin.Replace(",", ".")) Then
                            ComboPitch.SelectedIndex = 0
                        Else
                            ComboPitch.SelectedIndex = 1
                        End If

                    End If

                    txtPitch.Text = cHoleCDrill.ThreadPitch.ToString.Replace(",", ".")


                Else
                    ' The pitch list is refilled for the current diameter before ThreadPerInch is
                    ' matched.
                    DataUtils.populateComboTreadPerInches(ComboPitch, Val(ComboSTDDim.Text.Replace(",", ".")))

                    Dim iIndex As Integer = ComboPitch.FindStringExact(cHoleCDrill.ThreadPerInch)
                    If iIndex >= 0 Then
                        ComboPitch.SelectedIndex = iIndex
                    End If

                    txtPitch.Text = FormatNumber(cHoleCDrill.ThreadPitch, 4)

                End If
            Else
                TabType.SelectedIndex = 0

                ToggleGas.Checked = cHoleCDrill.isTypeGAS

                If (ToggleGas.Checked = True) Then
                    Dim iIndex As Integer = comboGasDim.FindStringExact(cHoleCDrill.Code)
                    If iIndex >= 0 Then
                        comboGasDim.SelectedIndex = iIndex
                    End If
                Else
                    ComboSTDDim.Text = cHoleCDrill.Diameter.ToString.Replace(",", ".")

                End If


                ' TollID is used as a list index only when the tolerance combo holds items.
                If ComboToll.Items.Count > 0 Then
                    ComboToll.SelectedIndex = cHoleCDrill.TollID
                    If cHoleCDrill.HToll <> 0 Then
                        ToggleToll.Checked = True
                    End If
                End If
            End If

            ' These fields are copied after the type branch for threaded and unthreaded
            ' counterdrills alike.
            ComboLength.Text = FormatNumber(cHoleCDrill.Depth, m_iPrecision)
            ToggleThrough.Checked = cHoleCDrill.isThrough
            ComboCounterDiameter.Text = cHoleCDrill.CounterDiameter.ToString.Replace(",", ".")
            ComboCounterDepth.Text = cHoleCDrill.CounterDepth.ToString.Replace(",", ".")
            ComboCounterAngle.Text = cHoleCDrill.CounterAngle.ToString.Replace(",", ".")

            Dim cDblTaperAngle As Double = cHoleCDrill.TaperAngle
            Dim cDblTaperAngleFormatted As String = cDblTaperAngle.ToString.Replace(",", ".")
            ComboTaperAngle.Text = cDblTaperAngleFormatted

            If cHoleCDrill.TaperAngle <> 0 Then
                ToggleApplyTaper.Checked = True
            End If

            ' Angle 0 is treated as a flat bottom and disables the angle combo.
            If cHoleCDrill.BottomAngle = 0 Then
                ToggleBottomFlat.Checked = True
                ComboBottomAngle.Enabled = False
            Else
                ComboBottomAngle.Text = CStr(cHoleCDrill.BottomAngle)
                ToggleBottomFlat.Checked = False
                ComboBottomAngle.Enabled = True
            End If

        End If

        cHoleCDrill = Nothing
        m_bDontUpdateHole = False
    End Sub

#End Region

#Region " Populate TreeView Holes"

    ''' <summary>
    ''' Rebuilds the holes tree from the history shapes of m_objPartToDrill. When no part is set,
    ''' nothing runs and the previous list and tree are kept.
    ''' </summary>
    Private Sub populateTreeViewHoles()
        Dim cNewNode As UltraTreeNode
        Dim iHoleType As Integer

        If m_objPartToDrill Is Nothing = False Then
            ' List and tree are recreated together, so the position of a feature in m_HoleArrList
            ' matches the order its node was added.
            m_HoleArrList = New ArrayList
            TreeViewHoles.Nodes.Clear()

            'Loop object
            Dim objComponents As Object
            Dim objFeatures As Object
            Dim objHoleLoop As Object

            ' Only the first history component is scanned; its shapes are indexed from 1 to Count.
            objComponents = m_objPartToDrill.Components(EyeShapeComponentTypes.triHistory)
            For iCD As Integer = 1 To objComponents.Item(1).Shapes.Count
                objFeatures = objComponents.Item(1).Shapes.Item(iCD)
                ' A shape is taken as a hole only when it is a turn shape whose first sweep
                ' component has a subtract operation type.
                If objFeatures.Type = EyeShapeTypes.triTurnShape Then
                    objHoleLoop = objFeatures.Components(EyeShapeComponentTypes.triSweep).Item(1)
                    If objHoleLoop.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract Then
                        ' A thread adds 4 to the type, so threaded holes use a second group of
                        ' images; e.g. type 2 threaded becomes 6, giving image index 5.
                        iHoleType = Utils.GetHoleType(objFeatures)
                        If Utils.IsHoleThread(objFeatures) Then iHoleType += 4

                        ' A type of 0 or less after the thread offset is left out of both the tree
                        ' and the list.
                        If iHoleType > 0 Then
                            ' The node key is the shape's loop index as text and its text is the
                            ' feature name; the zero-based image index is also kept in Tag.
                            cNewNode = TreeViewHoles.Nodes.Add(iCD.ToString, objFeatures.name)
                            cNewNode.Override.NodeAppearance.Image = iHoleType - 1
                            cNewNode.Override.ExpandedNodeAppearance.Image = iHoleType - 1
                            cNewNode.Tag = iHoleType - 1

                            ' The feature is added only after its node, keeping list and tree in
                            ' step.
                            m_HoleArrList.Add(objFeatures)

                        End If

                    End If

                End If

            Next iCD

        End If

    End Sub

#End Region

End Class
