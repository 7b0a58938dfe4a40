' Builds hole descriptors from the dialog's controls and applies them to the hole shape being
' edited, and saves and restores the dialog state in the per-user settings store. updateHoleCSink
' and updateHoleCDrill read size, counter geometry, taper, thread and tolerance values into a
' HoleCSink or HoleCDrill, then hand it to UpdateShape with m_objShapeHole. saveSettings writes
' keys under the "IronPROXT-Holes" application name, and getSettings reads the same keys back into
' the controls. Key names, including "Lenght", must stay identical in both methods, or saved
' values will not be restored.
Imports IronPROXT.Holes
Imports CXCOM = IronCAD.Interop
Imports IronPROXT.IronCAD
Imports TraceListenerHolesError.TraceListenerHolesError

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills a countersink descriptor from the current control values. Numbers are parsed with Val,
    ''' which accepts only a dot as the decimal separator and stops at the first non-numeric
    ''' character, so commas are replaced first. For example "6,5" becomes "6.5" and then 6.5, and
    ''' empty text yields 0.
    ''' </summary>
    Private Sub updateHoleCSink()
        Dim dblDiameter As Double
        Dim strMisura As String = ""
        Dim objHole As New HoleCSink

        ' For gas sizes the diameter comes from a lookup table. TabType index 0 (plain) uses the
        ' plain gas table and index 1 (threaded) uses the threaded one, both in the unit chosen by
        ' ComboUOM. For non-gas holes strMisura stays "", so GASValue is empty.
        If ToggleGas.Checked Then
            strMisura = CStr(comboGasDim.SelectedItem)
            If TabType.SelectedIndex = 0 Then
                dblDiameter = DataUtils.getDiametroGasValue(strMisura, ComboUOM.SelectedIndex)
            Else
                dblDiameter = DataUtils.getDiametroFilettatoGasValue(strMisura, ComboUOM.SelectedIndex)
            End If
            objHole.Code = strMisura
        Else
            dblDiameter = Val(ComboSTDDim.Text.Replace(",", "."))
            objHole.Code = ComboSTDDim.Text
        End If


        ' Unit index 0 is metric, and any other index marks the hole as imperial.
        If ComboUOM.SelectedIndex = 0 Then
            'Mili 
            objHole.IsImperial = False
        Else
            'Inc
            objHole.IsImperial = True
        End If

        objHole.CalloutC = ToggleCalloutC.Checked
        objHole.CalloutD1 = ToggleCalloutD1.Checked
        objHole.CalloutH = ToggleCalloutH.Checked
        objHole.CalloutP = toggleCalloutP.Checked
        objHole.CalloutTD = ToggleCalloutTD.Checked

        objHole.CounterDiameter = Val(ComboCounterDiameter.Text.Replace(",", "."))
        objHole.CounterAngle = Val(ComboCounterAngle.Text.Replace(",", "."))

        objHole.isThrough = ToggleThrough.Checked

        objHole.isTypeGAS = ToggleGas.Checked
        objHole.GASValue = strMisura

        ' The taper is reset to 0 first, so it is non-zero only when the taper toggle is checked
        ' and an angle was typed.
        objHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then
            objHole.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))
        End If

        ' Threaded tab. A through hole is threaded over its full length. A blind hole takes its
        ' thread depth from txtThreadDepth, clamped to the hole depth. For example, depth 10 with
        ' thread depth 12 gives ThreadDepth 10, and the text box is overwritten with the length
        ' text.
        If TabType.SelectedIndex = 1 Then

            objHole.isThread = True
            objHole.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
            ' Val reads the leading number of the selected pitch item, and CInt rounds it to an
            ' integer for the threads-per-inch value.
            objHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))
            objHole.isCallout = ToggleCallout.Checked

            If objHole.isCallout Then
                objHole.Callout = txtCallout.Text
            Else
                objHole.Callout = ""
            End If
            objHole.Diameter = dblDiameter
            objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            objHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            objHole.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))
            ' ThreadID keeps the pitch combo index, which is -1 when nothing is selected.
            objHole.ThreadID = ComboPitch.SelectedIndex

            If objHole.isThrough Then
                objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                objHole.ThreadDepth = objHole.Depth
            Else
                objHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                If objHole.ThreadDepth > objHole.Depth Then
                    objHole.ThreadDepth = objHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If

        Else
            ' Plain tab: no thread. HToll is looked up from the diameter, the tolerance index and
            ' the unit only when the tolerance toggle is on. Otherwise HToll stays 0 and TollID is
            ' not assigned.
            objHole.isThread = False
            objHole.Diameter = dblDiameter
            objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            objHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            'Toll
            objHole.HToll = 0
            If ToggleToll.Checked Then
                objHole.HToll = DataUtils.getTollValue(dblDiameter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                objHole.TollID = ComboToll.SelectedIndex
            End If

        End If

        ' This runs after all the values above, so drill parts always win over the through toggle
        ' and the typed bottom angle.
        If ToggleDrillParts.Checked Then
            'Carichi le standard drill pars
            'Non agisce sul conteatro
            objHole.isThrough = True
            objHole.BottomAngle = 0
        End If

        ' The descriptor's values are pushed onto m_objShapeHole here, and the local reference is
        ' dropped right after.
        objHole.UpdateShape(m_objShapeHole)
        objHole = Nothing
    End Sub


    ''' <summary>
    ''' Same flow as updateHoleCSink, with two differences: a counter depth is also read, and no
    ''' threads-per-inch value is set. Changes to the shared steps need to be made in both methods.
    ''' </summary>
    Private Sub updateHoleCDrill()
        Dim dblDiameter As Double
        Dim strMisura As String = ""
        'Aggiorna l'oggetto 
        'Preleva le dimensioni dalla finestra di input


        Dim objHole As New HoleCDrill


        ' The gas lookup depends on the tab: index 0 uses the plain table and index 1 the threaded
        ' table, in the ComboUOM unit. Non-gas holes parse the typed standard size.
        If ToggleGas.Checked Then
            strMisura = CStr(comboGasDim.SelectedItem)
            If TabType.SelectedIndex = 0 Then
                dblDiameter = DataUtils.getDiametroGasValue(strMisura, ComboUOM.SelectedIndex)
            Else
                dblDiameter = DataUtils.getDiametroFilettatoGasValue(strMisura, ComboUOM.SelectedIndex)
            End If
            objHole.Code = strMisura
        Else
            dblDiameter = Val(ComboSTDDim.Text.Replace(",", "."))
            objHole.Code = ComboSTDDim.Text
        End If
        If ComboUOM.SelectedIndex = 0 Then
            'Mili 
            objHole.IsImperial = False
        Else
            'Inc
            objHole.IsImperial = True
        End If


        objHole.CalloutC = ToggleCalloutC.Checked
        objHole.CalloutD1 = ToggleCalloutD1.Checked
        objHole.CalloutH = ToggleCalloutH.Checked
        objHole.CalloutP = toggleCalloutP.Checked
        objHole.CalloutTD = ToggleCalloutTD.Checked


        objHole.CounterDiameter = Val(ComboCounterDiameter.Text.Replace(",", "."))
        ' Counter depth is read only for this hole type.
        objHole.CounterDepth = Val(ComboCounterDepth.Text.Replace(",", "."))
        objHole.CounterAngle = Val(ComboCounterAngle.Text.Replace(",", "."))

        objHole.isThrough = ToggleThrough.Checked

        objHole.isTypeGAS = ToggleGas.Checked
        objHole.GASValue = strMisura

        objHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then
            objHole.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))
        End If

        ' The threaded branch clamps a blind hole's thread depth to the hole depth and writes the
        ' clamped length back to txtThreadDepth. A through hole threads its full depth.
        If TabType.SelectedIndex = 1 Then
            'Tabulati
            objHole.isThread = True
            objHole.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
            objHole.isCallout = ToggleCallout.Checked

            If objHole.isCallout Then
                objHole.Callout = txtCallout.Text
            Else
                objHole.Callout = ""
            End If

            objHole.Diameter = dblDiameter
            objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            objHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            objHole.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))
            objHole.ThreadID = ComboPitch.SelectedIndex

            If objHole.isThrough Then
                objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                objHole.ThreadDepth = objHole.Depth
            Else
                objHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                If objHole.ThreadDepth > objHole.Depth Then
                    objHole.ThreadDepth = objHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            ' Without a thread, the tolerance is applied only when its toggle is on, and HToll
            ' otherwise stays 0.
            objHole.isThread = False
            objHole.Diameter = dblDiameter
            objHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            objHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            'Toll
            objHole.HToll = 0
            If ToggleToll.Checked Then
                objHole.HToll = DataUtils.getTollValue(dblDiameter, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                objHole.TollID = ComboToll.SelectedIndex
            End If
        End If

        ' Applied last, so it overrides the through toggle and bottom angle set earlier.
        If ToggleDrillParts.Checked Then
            'Carichi le standard drill pars
            'Non agisce sul conteatro
            objHole.isThrough = True
            objHole.BottomAngle = 0
        End If

        objHole.UpdateShape(m_objShapeHole)
        objHole = Nothing
    End Sub


    ''' <summary>
    ''' Writes the dialog state with SaveSetting under the per-user Visual Basic settings area. Any
    ''' failure jumps to ErrorHandler, which ends the method quietly: keys written before the error
    ''' are kept and the rest are skipped.
    ''' </summary>
    Private Sub saveSettings()
        On Error GoTo ErrorHandler
        SaveSetting("IronPROXT-Holes", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-Holes", "Dialog", "Left", Me.Left)

        SaveSetting("IronPROXT-Holes", "Holes", "UOM", ComboUOM.SelectedIndex)

        ' Hole type is stored as "1" to "4". If no option is checked, nothing is written and the
        ' previously stored type remains.
        If OptHoleSimple.Checked Then
            SaveSetting("IronPROXT-Holes", "Holes", "Type", "1")
        Else
            If OptHoleCBore.Checked Then
                SaveSetting("IronPROXT-Holes", "Holes", "Type", "2")
            Else
                If OptHoleCSink.Checked Then
                    SaveSetting("IronPROXT-Holes", "Holes", "Type", "3")
                Else
                    If OptHoleCDrill.Checked Then
                        SaveSetting("IronPROXT-Holes", "Holes", "Type", "4")
                    End If
                End If
            End If
        End If
        ' Booleans and indexes are written as their string forms (for example "True" or "0"),
        ' which getSettings converts back on assignment.
        SaveSetting("IronPROXT-Holes", "Holes", "Thread", Me.TabType.SelectedIndex)

        SaveSetting("IronPROXT-Holes", "Holes", "TypeGas", ToggleGas.Checked)

        ' Text fields are written only when non-empty, so clearing a field keeps the old stored
        ' value, and that value reappears on the next load.
        If ComboSTDDim.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "Misura", ComboSTDDim.Text)
        End If
        ' Gas size and tolerance are stored as item text rather than index, so getSettings can
        ' find them again with FindStringExact.
        If comboGasDim.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-Holes", "Holes", "MisuraGAS", comboGasDim.SelectedItem)
        End If

        SaveSetting("IronPROXT-Holes", "Holes", "Toll", ToggleToll.Checked)

        If ComboToll.SelectedIndex >= 0 Then
            SaveSetting("IronPROXT-Holes", "Holes", "TollVal", ComboToll.SelectedItem)
        End If

        If ComboLength.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text)
        End If

        SaveSetting("IronPROXT-Holes", "Holes", "Through", ToggleThrough.Checked)
        If ComboBottomAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngleEnd", ComboBottomAngle.Text)
        End If
        SaveSetting("IronPROXT-Holes", "Holes", "FlatAngle", ToggleBottomFlat.Checked)

        SaveSetting("IronPROXT-Holes", "Holes", "DrillParts", ToggleDrillParts.Checked)
        If ComboCounterDiameter.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "DiamCbore", CStr(ComboCounterDiameter.Text))
        End If
        If ComboCounterDepth.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "LenCbore", CStr(ComboCounterDepth.Text))
        End If
        If ComboCounterAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngCsink", ComboCounterAngle.Text)
        End If
        If txtThreadDepth.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "ThreadDepth", txtThreadDepth.Text)
        End If
        SaveSetting("IronPROXT-Holes", "Holes", "PitchID", CStr(ComboPitch.SelectedIndex))
        If txtPitch.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "Pitch", txtPitch.Text)
        End If

        SaveSetting("IronPROXT-Holes", "Holes", "Callout", CStr(ToggleCallout.Checked))
        If txtCallout.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "CalloutString", txtCallout.Text)
        End If

        SaveSetting("IronPROXT-Holes", "Holes", "LenInCallout", ToggleCalloutH.Checked)
        SaveSetting("IronPROXT-Holes", "Holes", "LenBDInCallout", ToggleCalloutTD.Checked)
        SaveSetting("IronPROXT-Holes", "Holes", "PitchInCallout", toggleCalloutP.Checked)
        SaveSetting("IronPROXT-Holes", "Holes", "D1InCallout", ToggleCalloutD1.Checked)
        SaveSetting("IronPROXT-Holes", "Holes", "CInCallout", ToggleCalloutC.Checked)

        SaveSetting("IronPROXT-Holes", "Holes", "ApplyAngSformo", ToggleApplyTaper.Checked)
        If ComboTaperAngle.Text <> "" Then
            SaveSetting("IronPROXT-Holes", "Holes", "AngSformoValue", ComboTaperAngle.Text)
        End If
        SaveSetting("IronPROXT-Holes", "Holes", "SetC", CStr(ToggleSetC.Checked))

        SaveSetting("IronPROXT-Holes", "Holes", "SetCBoreSTDAuto", CStr(ToggleLoadStandardAuto.Checked))
        On Error GoTo 0
        Exit Sub

ErrorHandler:
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Restores the controls from the stored keys. For text fields the current control text is
    ''' passed as the default, so a missing key leaves the control unchanged. Any conversion or
    ''' selection error jumps to ErrorHandler and skips every later step.
    ''' </summary>
    Private Sub getSettings()

        Dim iPos As Integer
        Dim strVal As String
        Dim iPos1 As Integer
        Dim strVal1 As String

        On Error GoTo ErrorHandler

        ' GetSetting returns a string, which Select Case converts for the numeric comparison, so
        ' "3" selects countersink. Unknown values fall back to the simple hole.
        Select Case GetSetting("IronPROXT-Holes", "Holes", "Type", 1)
            Case 1
                OptHoleSimple.Checked = True
            Case 2
                OptHoleCBore.Checked = True
            Case 3
                OptHoleCSink.Checked = True
            Case 4
                OptHoleCDrill.Checked = True
            Case Else
                OptHoleSimple.Checked = True
        End Select

        ' The stored string is converted to an integer. An index outside the tab range raises an
        ' error and aborts the remaining loading.
        TabType.SelectedIndex = (GetSetting("IronPROXT-Holes", "Holes", "Thread", 0))

        ' Stored "True"/"False" strings convert to Boolean, and the default 0 gives False.
        ToggleGas.Checked = GetSetting("IronPROXT-Holes", "Holes", "TypeGas", 0)

        ToggleThrough.Checked = GetSetting("IronPROXT-Holes", "Holes", "Through", 0)

        ' The through toggle must be restored before this branch, since it decides where the
        ' length comes from.
        If ToggleThrough.Checked = True Then
            ' A through hole uses the part length when one is known. For example, 25.4567 with
            ' precision 2 gives "25.46". The bottom is then forced flat with a 0 angle.
            If m_dblLungPart > 0 Then
                ' CStr follows the current culture and may produce a comma, so commas are turned
                ' into dots to match the rest of the dialog's text.
                ComboLength.Text = CStr(Math.Round(m_dblLungPartUOM, m_iPrecision)).Replace(",", ".")
            Else
                ComboLength.Text = GetSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text).Replace(",", ".")
            End If

            ComboBottomAngle.Text = "0"
            ToggleBottomFlat.Checked = True
        Else
            ComboLength.Text = GetSetting("IronPROXT-Holes", "Holes", "Lenght", ComboLength.Text).Replace(",", ".")

            ComboBottomAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngleEnd", ComboBottomAngle.Text).Replace(",", ".")


            ToggleBottomFlat.Checked = GetSetting("IronPROXT-Holes", "Holes", "FlatAngle", 0)


        End If

        ComboCounterDiameter.Text = GetSetting("IronPROXT-Holes", "Holes", "DiamCbore", ComboCounterDiameter.Text).Replace(",", ".")
        ComboCounterDepth.Text = GetSetting("IronPROXT-Holes", "Holes", "LenCbore", ComboCounterDepth.Text).Replace(",", ".")
        ComboCounterAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngCsink", ComboCounterAngle.Text).Replace(",", ".")
        ComboSTDDim.Text = GetSetting("IronPROXT-Holes", "Holes", "Misura", ComboSTDDim.Text).Replace(",", ".")
        ' The gas size is restored only when gas mode is on and the stored text matches a list
        ' item exactly. Otherwise the current selection stays.
        If ToggleGas.Checked Then
            strVal = GetSetting("IronPROXT-Holes", "Holes", "MisuraGAS", "").Replace(",", ".")
            iPos = comboGasDim.FindStringExact(strVal)
            If iPos >= 0 Then
                comboGasDim.SelectedIndex = iPos
            End If
        End If

        ToggleToll.Checked = GetSetting("IronPROXT-Holes", "Holes", "Toll", 0)
        ' The tolerance selection follows the same exact-match rule as the gas size and is left
        ' alone if nothing matches.
        If ToggleToll.Checked Then
            strVal1 = GetSetting("IronPROXT-Holes", "Holes", "TollVal", "").Replace(",", ".")
            iPos1 = ComboToll.FindStringExact(strVal1)
            If iPos1 >= 0 Then
                ComboToll.SelectedIndex = iPos1
            End If
        End If

        txtThreadDepth.Text = GetSetting("IronPROXT-Holes", "Holes", "ThreadDepth", txtThreadDepth.Text).Replace(",", ".")
        txtPitch.Text = GetSetting("IronPROXT-Holes", "Holes", "Pitch", txtPitch.Text).Replace(",", ".")

        ToggleCallout.Checked = GetSetting("IronPROXT-Holes", "Holes", "Callout", 0)
        ' An absent callout string clears the text box rather than keeping its current text.
        txtCallout.Text = GetSetting("IronPROXT-Holes", "Holes", "CalloutString", "")

        ToggleCalloutH.Checked = GetSetting("IronPROXT-Holes", "Holes", "LenInCallout", 0)
        ToggleCalloutTD.Checked = GetSetting("IronPROXT-Holes", "Holes", "LenBDInCallout", 0)
        ToggleCalloutD1.Checked = GetSetting("IronPROXT-Holes", "Holes", "D1InCallout", 0)
        ToggleCalloutC.Checked = GetSetting("IronPROXT-Holes", "Holes", "CInCallout", 0)
        toggleCalloutP.Checked = GetSetting("IronPROXT-Holes", "Holes", "PitchInCallout", 0)

        ToggleApplyTaper.Checked = GetSetting("IronPROXT-Holes", "Holes", "ApplyAngSformo", 0)
        ComboTaperAngle.Text = GetSetting("IronPROXT-Holes", "Holes", "AngSformoValue", "").Replace(",", ".")

        ToggleSetC.Checked = GetSetting("IronPROXT-Holes", "Holes", "SetC", 0)

        ' An empty size after loading falls back to the first list entry. If the list is empty,
        ' this raises an error and ends loading through ErrorHandler.
        If ComboSTDDim.Text = "" Then
            ComboSTDDim.SelectedIndex = 0
        End If

        If ComboLength.Text = "" Then
            ComboLength.SelectedIndex = 0
        End If
        ' This is read last, so any earlier error leaves this toggle at its designer value.
        ToggleLoadStandardAuto.Checked = GetSetting("IronPROXT-Holes", "Holes", "SetCBoreSTDAuto", 0)

        On Error GoTo 0
        Exit Sub

ErrorHandler:
        On Error GoTo 0
    End Sub

End Class
