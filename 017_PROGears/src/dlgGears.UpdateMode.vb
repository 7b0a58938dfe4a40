' Decides whether, and how far, the gear in the CAD model must be rebuilt from the dialog's
' current inputs, then runs that rebuild. GetUpdateMode compares the selected tab and each control
' against the stored object of the current gear type: m_cSpur, m_cRack, m_cBevel, m_cSprocket or
' m_cPulley. It returns 0 for no change and 1 for a change in type, dimensions or fast mode. It
' returns 2 for a change only in authored state, material, part number, description, BOM prefix,
' part-number mode or custom data. updateComponent passes that code to the per-type Update
' routine, then stores the shown tab as m_iGearType and clears m_bUpdateComponent, the two values
' GetUpdateMode reads first.
Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run in a fixed order, with all code-1 checks of a case ahead of its code-2 checks, so
    ''' editing both a dimension and the description returns 1 and a 1 takes precedence over a 2. A
    ''' gear type outside the five cases falls through to the final return and yields 0.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' A pending flag forces the full level whatever the controls hold.
        If m_bUpdateComponent Then Return 1
        ' The code treats the selected tab's Index as a UNIType value, and a tab other than the
        ' last updated type always gets the full level. Past this line m_iGearType equals the
        ' shown tab.
        If Me.TabTypes.SelectedTab.Index <> m_iGearType Then Return 1
        Select Case m_iGearType
            Case UNIType.UNI_SPUR
                If m_cSpur.IDTypeComponent <> Me.ComboSpurType.SelectedIndex Then Return 1
                ' Commas become periods because Val reads only a period as decimal separator and
                ' stops at the first other character, so "12,5" gives 12.5 instead of 12. An empty
                ' box gives 0, so clearing a field counts as a change whenever the stored value is
                ' not 0.
                If m_cSpur.AltezzaTotale <> Val(Me.txtSpurA.Text.Replace(",", ".")) Then Return 1
                If m_cSpur.DiametroMozzo <> Val(Me.txtSpurDM.Text.Replace(",", ".")) Then Return 1
                If m_cSpur.DiamForo <> Val(Me.txtSpurD1.Text.Replace(",", ".")) Then Return 1
                If m_cSpur.Lunghezza <> Val(Me.txtSpurB.Text.Replace(",", ".")) Then Return 1
                ' The ratio is compared only while its box is enabled, so a disabled box never
                ' triggers an update whatever text it still shows.
                If Me.txtSpurI.Enabled Then If m_cSpur.RapportoTrasmissione <> Val(Me.txtSpurI.Text.Replace(",", ".")) Then Return 1
                If Me.ToggleFastSpur.Checked <> m_cSpur.FastMode Then Return 1
                ' From here on a difference returns 2, the level for properties that leave the
                ' shape unchanged.
                If Me.ToggleAuthoredSpur.Checked <> m_cSpur.AuthoredState Then Return 2
                If m_cSpur.Material <> Me.ComboSpurMaterial.SelectedItem Then Return 2
                ' Part number, description, prefix and part-number mode are read from the same
                ' controls in every case below, unlike the per-type controls above.
                If m_cSpur.PartNumber <> Me.txtPN.Text Then Return 2
                If m_cSpur.Description <> Me.txtDescr.Text Then Return 2
                If m_cSpur.PrefixPartNumber <> Me.txtBOMPrefix.Text Then Return 2
                If m_cSpur.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then Return 2
                Dim cData() As tCustomData
                cData = m_cSpur.CustomData
                ' With no stored custom data the grid is not compared, so grid edits alone return
                ' 0 here.
                If cData IsNot Nothing Then
                    If GridCustomDiffers(cData) Then Return 2
                End If
            Case UNIType.UNI_RACK
                If m_cRack.IDTypeComponent <> Me.ComboRackType.SelectedIndex Then Return 1
                If Val(Me.txtRackB.Text.Replace(",", ".")) <> m_cRack.Spessore Then Return 1
                If Val(Me.txtRackHo.Text.Replace(",", ".")) <> m_cRack.AltezzaPrimitiva Then Return 1
                If Val(Me.txtRackA.Text.Replace(",", ".")) <> m_cRack.Altezza Then Return 1
                If Val(Me.txtRackHd.Text.Replace(",", ".")) <> m_cRack.AltDente Then Return 1
                If Val(Me.txtRackB.Text.Replace(",", ".")) <> m_cRack.Spessore Then Return 1
                If Val(Me.txtRackL.Text.Replace(",", ".")) <> m_cRack.Lunghezza Then Return 1
                If Me.ToggleFastRack.Checked <> m_cRack.FastMode Then Return 1
                If Me.ToggleAuthoredRack.Checked <> m_cRack.AuthoredState Then Return 2
                If m_cRack.Material <> Me.ComboRackMaterial.SelectedItem Then Return 2
                If m_cRack.PartNumber <> Me.txtPN.Text Then Return 2
                If m_cRack.Description <> Me.txtDescr.Text Then Return 2
                If m_cRack.PrefixPartNumber <> Me.txtBOMPrefix.Text Then Return 2
                If m_cRack.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then Return 2
                Dim cData() As tCustomData
                cData = m_cRack.CustomData
                If cData IsNot Nothing Then
                    If GridCustomDiffers(cData) Then Return 2
                End If
            Case UNIType.UNI_BEVEL
                If m_cBevel.IDTypeComponent <> Me.ComboBevelType.SelectedIndex Then Return 1
                If Val(Me.txtBevelZ.Text.Replace(",", ".")) <> m_cBevel.NumeroDenti Then Return 1
                If Val(Me.txtBevelDP.Text.Replace(",", ".")) <> m_cBevel.DiamPrimitivo Then Return 1
                If Val(Me.txtBevelDE.Text.Replace(",", ".")) <> m_cBevel.DiamTesta Then Return 1
                If Val(Me.txtBevelDM.Text.Replace(",", ".")) <> m_cBevel.DiametroMozzo Then Return 1
                If Val(Me.txtBevelD1.Text.Replace(",", ".")) <> m_cBevel.DiamForo Then Return 1
                If Val(Me.txtBevelLM.Text.Replace(",", ".")) <> m_cBevel.AltezzaMozzo Then Return 1
                If Val(Me.txtBevelA.Text.Replace(",", ".")) <> m_cBevel.AltezzaTotale Then Return 1
                If Val(Me.txtBevelF.Text.Replace(",", ".")) <> m_cBevel.LarghezzaDentatura Then Return 1
                If Me.ToggleFastBevel.Checked <> m_cBevel.FastMode Then Return 1
                If Me.ToggleAuthoredBevel.Checked <> m_cBevel.AuthoredState Then Return 2
                If m_cBevel.Material <> Me.ComboBevelMaterial.SelectedItem Then Return 2
                If m_cBevel.PartNumber <> Me.txtPN.Text Then Return 2
                If m_cBevel.Description <> Me.txtDescr.Text Then Return 2
                If m_cBevel.PrefixPartNumber <> Me.txtBOMPrefix.Text Then Return 2
                If m_cBevel.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then Return 2
                Dim cData() As tCustomData
                cData = m_cBevel.CustomData
                If cData IsNot Nothing Then
                    If GridCustomDiffers(cData) Then Return 2
                End If
            Case UNIType.UNI_SPROCHET
                ' The tooth count is read from the combo's text rather than its selected index, so
                ' a typed value is compared too. The sprocket type is checked through the model
                ' combo's index further down instead of IDTypeComponent.
                If Val(Me.ComboSprocketZ.Text.Replace(",", ".")) <> m_cSprocket.NumeroDenti Then Return 1
                If Val(Me.txtSprocketDe.Text.Replace(",", ".")) <> m_cSprocket.DiamEsterno Then Return 1
                If Val(Me.txtSprocketDP.Text.Replace(",", ".")) <> m_cSprocket.DiamPrimitivo Then Return 1
                If Val(Me.txtSprocketDM.Text.Replace(",", ".")) <> m_cSprocket.DiametroMozzo Then Return 1
                If Val(Me.txtSprocketD1.Text.Replace(",", ".")) <> m_cSprocket.DiametroForo Then Return 1
                If Val(Me.txtSprocketB.Text.Replace(",", ".")) <> m_cSprocket.LarghezzaDenteB1 Then Return 1
                If Val(Me.txtSprocketA.Text.Replace(",", ".")) <> m_cSprocket.LarghezzaTotale Then Return 1
                If Val(Me.txtSprocketP.Text.Replace(",", ".")) <> m_cSprocket.PassoCatena Then Return 1
                If Val(Me.txtSprocketLi.Text.Replace(",", ".")) <> m_cSprocket.LarghezzaCatena Then Return 1
                If Val(Me.txtSprocketDr.Text.Replace(",", ".")) <> m_cSprocket.DiametroRulloCatena Then Return 1
                If m_cSprocket.Type <> Me.ComboSprocketModel.SelectedIndex Then Return 1
                If Me.ToggleFastSprocket.Checked <> m_cSprocket.FastMode Then Return 1
                If Me.ToggleAuthoredSprocket.Checked <> m_cSprocket.AuthoredState Then Return 2
                If m_cSprocket.Material <> Me.ComboSprocketMaterial.SelectedItem Then Return 2
                If m_cSprocket.PartNumber <> Me.txtPN.Text Then Return 2
                If m_cSprocket.Description <> Me.txtDescr.Text Then Return 2
                If m_cSprocket.PrefixPartNumber <> Me.txtBOMPrefix.Text Then Return 2
                If m_cSprocket.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then Return 2
                Dim cData() As tCustomData
                cData = m_cSprocket.CustomData
                If cData IsNot Nothing Then
                    If GridCustomDiffers(cData) Then Return 2
                End If
            Case UNIType.UNI_PULLEY
                If Val(Me.txtPulleyDP.Text.Replace(",", ".")) <> m_cPulley.DiamPrimitivo Then Return 1
                If Val(Me.txtPulleyDE.Text.Replace(",", ".")) <> m_cPulley.DiamEsterno Then Return 1
                If Val(Me.txtPulleyDF.Text.Replace(",", ".")) <> m_cPulley.DiametroFlangia Then Return 1
                If Val(Me.txtPulleyDM.Text.Replace(",", ".")) <> m_cPulley.DiametroMozzo Then Return 1
                If Val(Me.txtPulleyD.Text.Replace(",", ".")) <> m_cPulley.DiametroForo Then Return 1
                If Val(Me.txtPulleyF.Text.Replace(",", ".")) <> m_cPulley.LarghezzaPuleggia Then Return 1
                If Val(Me.txtPulleyL.Text.Replace(",", ".")) <> m_cPulley.LarghezzaTotale Then Return 1
                ' The flange count is parsed without the comma replacement; for a whole number
                ' such as "2" Val gives 2 either way.
                If Val(Me.txtPulleyNF.Text) <> m_cPulley.NumeroFlangia Then Return 1
                If m_cPulley.IDTypeComponent <> Me.ComboPulleyType.SelectedIndex Then Return 1
                If Me.ToggleFastPulley.Checked <> m_cPulley.FastMode Then Return 1
                If Me.ToggleAuthoredPulley.Checked <> m_cPulley.AuthoredState Then Return 2
                If m_cPulley.Material <> Me.ComboPulleyMaterial.SelectedItem Then Return 2
                If m_cPulley.PartNumber <> Me.txtPN.Text Then Return 2
                If m_cPulley.Description <> Me.txtDescr.Text Then Return 2
                If m_cPulley.PrefixPartNumber <> Me.txtBOMPrefix.Text Then Return 2
                If m_cPulley.PartNumberAuto <> Me.ComboPNMode.SelectedIndex Then Return 2
                Dim cData() As tCustomData
                cData = m_cPulley.CustomData
                If cData IsNot Nothing Then
                    If GridCustomDiffers(cData) Then Return 2
                End If
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' True when a grid row differs from the custom data entry at the same position. A row or an
    ''' entry that only one side has counts as empty, so the grid may hold more or fewer rows than
    ''' the array holds entries.
    ''' </summary>
    Private Function GridCustomDiffers(ByVal cData() As tCustomData) As Boolean
        ' The loop runs to the longer of the two sides; with an empty grid and an empty array it
        ' runs zero times and the result is False. Example: 3 rows and 2 entries give i = 0, 1, 2,
        ' and at i = 2 the row is compared with a fresh tCustomData.
        For i As Integer = 0 To Math.Max(Me.GridCustom.Rows.Count, cData.Length) - 1
            ' Positions past the array's end use a default tCustomData instead of indexing out of
            ' range.
            Dim cEntry As tCustomData = If(i < cData.Length, cData(i), New tCustomData)
            Dim objTitle As Object = Nothing, objValue As Object = Nothing
            ' Positions past the grid's last row keep both cell values Nothing.
            If i < Me.GridCustom.Rows.Count Then
                objTitle = Me.GridCustom.Rows(i).Cells(0).Value
                objValue = Me.GridCustom.Rows(i).Cells(1).Value
            End If
            ' Or evaluates both comparisons for every row. The first differing row is enough.
            If objTitle <> cEntry.strTitle Or objValue <> cEntry.strValue Then Return True
        Next
        Return False
    End Function
    '*************************************
    ' updateComponent()
    ' Routine che effettua l'aggiornamento del componente su CAD
    '
    Private Sub updateComponent()
        Dim iUpdateMode As Integer
        ' Mode 0 can only come back when m_bUpdateComponent is already False, so leaving early
        ' keeps the stored state consistent.
        iUpdateMode = GetUpdateMode()
        If iUpdateMode = 0 Then Exit Sub
        ' Dispatch uses the shown tab, not m_iGearType, so after a type switch, which always gives
        ' mode 1, the new type's routine rebuilds the part.
        Select Case Me.TabTypes.SelectedTab.Index
            Case UNIType.UNI_SPUR       ' spur
                UpdateSpur(iUpdateMode)
            Case UNIType.UNI_RACK       ' Rack
                UpdateRack(iUpdateMode)
            Case UNIType.UNI_BEVEL       ' Bevel
                UpdateBevel(iUpdateMode)
            Case UNIType.UNI_SPROCHET    ' sprochet
                UpdateSprocket(iUpdateMode)
            Case UNIType.UNI_PULLEY       ' pulley
                UpdatePulley(iUpdateMode)
        End Select
        ' Recorded only after the update, so the next GetUpdateMode compares the controls against
        ' this type's object and no longer reports a tab switch.
        m_iGearType = Me.TabTypes.SelectedTab.Index
        ShowBOMInformations()
        ' Cleared last; while it stays True every call returns mode 1.
        m_bUpdateComponent = False
    End Sub

End Class
