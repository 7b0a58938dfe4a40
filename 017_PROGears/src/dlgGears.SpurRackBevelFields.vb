' Drives the gear dialog's spur, rack, bevel and sprocket pages as cascades of combo boxes: a type
' choice refills the module combo from a data file under the Norme folder, and a module choice
' refills the teeth or size combo, each time reselecting the old entry by exact text where it
' still exists. Setting SelectedIndex from code raises the next handler in the chain, so one user
' pick can run several handlers in a row. The shared m_bDontUpdate flag lets the combos be
' refilled while writes into m_cSpur, m_cRack, m_cBevel and m_cSprocket are skipped. Handlers that
' change a component set m_bUpdateComponent and then call the matching dialog update routine,
' which copies the component's values into the read-only boxes.
Imports ICAOCommon

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Spur"

    ''' <summary>
    ''' Fills the module combo from the data file of the chosen spur type and updates the spur's
    ''' identity fields. The cast fails with InvalidCastException if the selected item is not a
    ''' NormativeDataSpur, and a missing selection makes DataSpur Nothing, so reading .File throws.
    ''' </summary>
    Private Sub ComboSpurType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSpurType.SelectedIndexChanged
        Dim DataSpur As NormativeDataSpur = CType(ComboSpurType.SelectedItem, NormativeDataSpur)

        Me.m_cSpur.FileData = DataSpur.File

        ' The data path always gets exactly one separator before the fixed subfolder, so folder
        ' "X" or "X\" both give "X\Norme\Gears\Spurs\" followed by the file name.
        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Spurs\" + m_cSpur.FileData

        ' These assignments come before the m_bDontUpdate check, so code, description, material
        ' and density follow the selected type even while updates are suppressed.
        Me.m_cSpur.CodeConf = DataSpur.CodeConf
        Me.m_cSpur.Description = DataSpur.Description
        ComboSpurMaterial.Text = DataSpur.Material
        Me.m_cSpur.Material = DataSpur.Material
        Me.m_cSpur.Density = DataSpur.Density


        ''Popolo la ComboSpurM
        Dim moduloTemp As String = CStr(Me.ComboSpurM.SelectedItem)
        ' The module text is captured before the refill so a module the user already chose
        ' survives a type change when the new file lists the same value.
        Call DataUtils.populateCombo(Me.ComboSpurM, fname, 0, Me.m_cSpur.UnitOfMeasure)

        ' A missing or empty previous selection goes straight to the first module; index 0 needs
        ' the file to yield at least one entry, or the assignment throws
        ' ArgumentOutOfRangeException.
        If moduloTemp <> "" Then
            ' FindStringExact matches the whole item text ignoring case and returns -1 when
            ' absent, which falls back to the first module.
            Dim indexModulo As Integer = Me.ComboSpurM.FindStringExact(moduloTemp)
            If indexModulo >= 0 Then
                Me.ComboSpurM.SelectedIndex = indexModulo
            Else
                Me.ComboSpurM.SelectedIndex = 0
            End If
        Else
            Me.ComboSpurM.SelectedIndex = 0
        End If

        ' The combo cascade above has already run; only the component's type index and the unit
        ' label are held back under suppression.
        If m_bDontUpdate Then Exit Sub
        Me.m_cSpur.IDTypeComponent = Me.ComboSpurType.SelectedIndex

        ' Any unit other than millimetres shows the inch label.
        If Me.m_cSpur.UnitOfMeasure = UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            Me.lblUOM1.Text = My.Resources.SN_UNITMM
        Else
            Me.lblUOM1.Text = My.Resources.SN_UNITICHES
        End If

    End Sub

    ''' <summary>
    ''' Refills the teeth combo for the chosen module and stores module and teeth in the spur. A
    ''' comma is turned into a dot before Val, so "2,5" reads as 2.5; text that Val cannot read
    ''' gives 0, and any module of 0 or less skips the whole handler.
    ''' </summary>
    Private Sub ComboSpurM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSpurM.SelectedIndexChanged
        Dim modulo As Double = Val(Me.ComboSpurM.SelectedItem.ToString.Replace(",", "."))

        If modulo > 0 Then
            Dim dataSpur As NormativeDataSpur = CType(Me.ComboSpurType.SelectedItem, NormativeDataSpur)

            Dim fname As String = Utils.GetNormeFolder
            If Not fname.EndsWith("\") Then fname = fname + "\"
            fname = fname + "Norme\Gears\Spurs\" + m_cSpur.FileData

            ''Popolo la ComboSpurZ
            Dim zTemp As String = CStr(Me.ComboSpurZ.SelectedItem)
            ' Only tooth counts offered for this module in the spur file are loaded, and the
            ' previous count is reselected by text just as for the module.
            Call DataUtils.populateComboZ(Me.ComboSpurZ, fname, modulo)

            If zTemp <> "" Then
                Dim indexZ As Integer = Me.ComboSpurZ.FindStringExact(zTemp)
                If indexZ >= 0 Then
                    ' Setting the index here can raise ComboSpurZ_SelectedIndexChanged, which
                    ' reads the hub and hole sizes and already stores module and teeth; the lines
                    ' below then write module and teeth once more.
                    Me.ComboSpurZ.SelectedIndex = indexZ
                Else
                    Me.ComboSpurZ.SelectedIndex = 0
                End If
            Else
                Me.ComboSpurZ.SelectedIndex = 0
            End If

            ' Returning here leaves the teeth combo refilled but the spur untouched.
            If m_bDontUpdate Then Exit Sub

            'imposto il modulo della ruota
            Me.m_cSpur.Modulo = modulo
            'imposto il numero dei denti della ruota
            Me.m_cSpur.NumeroDenti = CInt(Val(Me.ComboSpurZ.SelectedItem))

            ' Unlike the teeth handler, this path does not reread hole, hub, width or total
            ' height; it only refreshes the boxes from what the spur already holds.
            Me.m_bUpdateComponent = True
            ''Aggiorno la spur
            Call dialogSpurUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Looks up hole diameter, hub diameter, face width and total height for the selected module
    ''' and tooth count. If GetSpurDimensions returns False the spur keeps all its old values and
    ''' the boxes are not refreshed.
    ''' </summary>
    Private Sub ComboSpurZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSpurZ.SelectedIndexChanged
        If m_bDontUpdate Then Exit Sub

        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Spurs\" + m_cSpur.FileData
        Dim modulo As Double = Val(Me.ComboSpurM.SelectedItem.ToString.Replace(",", "."))
        ' The tooth count is parsed as Double and stored through CInt, which rounds half to even,
        ' so a value of 20.5 would be stored as 20.
        Dim zz As Double = Val(Me.ComboSpurZ.SelectedItem.ToString.Replace(",", "."))
        Dim altezzatotale, diamforo, diammozzo, larghezza As Double
        If Not DataUtils.GetSpurDimensions(fname, modulo, zz, diamforo, diammozzo, larghezza, altezzatotale) Then Exit Sub
        Me.m_cSpur.DiamForo = diamforo
        Me.m_cSpur.DiametroMozzo = diammozzo
        Me.m_cSpur.Lunghezza = larghezza
        Me.m_cSpur.AltezzaTotale = altezzatotale
        Me.m_cSpur.Modulo = modulo
        Me.m_cSpur.NumeroDenti = CInt(zz)
        Me.m_bUpdateComponent = True
        Call Me.dialogSpurUpdate()
    End Sub

    Private Sub txtSpurI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSpurI.KeyDown
        ' Key codes 13 and 9 are Enter and Tab. The validation runs at once with a fresh
        ' CancelEventArgs that nobody reads afterwards, so on this path a rejected ratio does not
        ' hold focus; the normal Validating event still does when the box is left.
        If e.KeyValue = 13 Or e.KeyValue = 9 Then txtSpurI_Validating(Nothing, New System.ComponentModel.CancelEventArgs())
    End Sub


    Private Sub txtSpurI_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSpurI.Validating
        ' Only a gear dropped on a spur enables the ratio; Mono's Close validates the disabled box too.
        If Not Me.txtSpurI.Enabled Then Exit Sub
        Dim ratio As Double = Val(Me.txtSpurI.Text.Replace(",", "."))

        ' The ratio text is comma-converted, so Val reads "1,5" as 1.5. Zero, negative or
        ' non-numeric input keeps focus in the box.
        If ratio <= 0 Then
            e.Cancel = True
            Exit Sub
        End If


        ' Entering the same ratio again leaves the update flag as it was, although the steps below
        ' still recompute and store teeth and module.
        If ratio <> Me.m_cSpur.RapportoTrasmissione Then
            Me.m_bUpdateComponent = True
        End If
        Me.m_cSpur.RapportoTrasmissione = ratio


        'Calcolo il numero dei denti della ruota
        Dim countrototh As Integer = Me.m_cSpur.GetTeethNumbers(m_cPlacement.PartOverDrop.instanceshape)

        'Calcolo il modulo della ruota
        Dim modrot As Double = Me.m_cSpur.GetModule(m_cPlacement.PartOverDrop.instanceshape)


        'Calcolo il diametro primitivo della ruota
        Dim diamrot As Double = modrot * countrototh

        'Calcolo il numero dei denti della ruota condotta
        Dim countcondottoth As Integer = Me.m_cSpur.CalcDentiRuotaCondotta(countrototh)

        'Estraggo i dati con il modulo della ruota condotta trovato gia' disponibile nella unita' struttura oltre al numero denti
        Dim fname As String = Utils.GetNormeFolder
        ' The driven gear is looked up in the spur's own data file using the module read from the
        ' shape under the drop and the tooth count derived from the ratio.
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Spurs\" + m_cSpur.FileData

        Dim altezzatotale, diamforo, diammozzo, larghezza As Double
        ' The Integer tooth count widens to Double for the lookup. On success the driven gear
        ' takes the drop target's module and the new count; on failure an error box is shown,
        ' focus stays in the box, and the ratio already stored above is kept.
        If DataUtils.GetSpurDimensions(fname, modrot, countcondottoth, diamforo, diammozzo, larghezza, altezzatotale) Then
            Me.m_cSpur.NumeroDenti = countcondottoth
            Me.m_cSpur.Modulo = modrot

            ' The OK button is enabled here only after a successful lookup.
            Me.btnOk.Enabled = True
            Me.m_cSpur.DiamForo = diamforo
            Me.m_cSpur.DiametroMozzo = diammozzo
            Me.m_cSpur.Lunghezza = larghezza
            Me.m_cSpur.AltezzaTotale = altezzatotale
            Call dialogSpurUpdate()
        Else
            MessageBox.Show(My.Resources.SN_GEARNOTFOUND, "IPROGears", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Numeric spur properties are assigned straight to Text and converted with the current
    ''' culture's format. Any exception while filling is swallowed, so the controls written before
    ''' it keep their new values and the rest keep their old ones.
    ''' </summary>
    Private Sub dialogSpurUpdate()
        Try
            Me.txtSpurDP.Text = Me.m_cSpur.DiamPrimitivo
            Me.txtSpurDE.Text = Me.m_cSpur.DiamTesta
            Me.txtSpurDF.Text = Me.m_cSpur.DiamPiede
            Me.txtSpurH.Text = Me.m_cSpur.AltDente
            Me.txtSpurA.Text = Me.m_cSpur.AltezzaTotale


            Me.txtSpurDM.Text = Me.m_cSpur.DiametroMozzo
            Me.txtSpurD1.Text = Me.m_cSpur.DiamForo
            Me.txtSpurB.Text = Me.m_cSpur.Lunghezza

            Me.txtSpurM.Text = Me.m_cSpur.Modulo
            Me.txtSpurZ.Text = Me.m_cSpur.NumeroDenti


            Me.ToggleAuthoredSpur.Checked = Me.m_cSpur.AuthoredState
            Me.ToggleFastSpur.Checked = Me.m_cSpur.FastMode


            'Aggiorno il PictureBox
            If Me.m_cSpur.AltezzaTotale = 0 Then
                ' The preview depends on total height first. With total height 0, a hole picks
                ' image 0, otherwise 1, and a hub then overrides either with 4; for example hole
                ' 10 and hub 30 give image 4. With a nonzero total height the hub is ignored and a
                ' hole picks 3, otherwise 2.
                If Me.m_cSpur.DiamForo > 0 Then
                    Me.PicSpurPreview.Image = ImageListSpur.Images.Item(0)
                Else
                    Me.PicSpurPreview.Image = ImageListSpur.Images.Item(1)
                End If
                If Me.m_cSpur.DiametroMozzo > 0 Then
                    Me.PicSpurPreview.Image = ImageListSpur.Images.Item(4)
                End If
            Else
                If Me.m_cSpur.DiamForo > 0 Then
                    Me.PicSpurPreview.Image = ImageListSpur.Images.Item(3)
                Else
                    Me.PicSpurPreview.Image = ImageListSpur.Images.Item(2)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the placeholders &lt;Z&gt;, &lt;M&gt;, &lt;Dp&gt; and &lt;De&gt; with the spur's
    ''' teeth, module, pitch diameter and tip diameter. Decimal commas become dots, and Str$ adds a
    ''' leading space for positive numbers, which Trim$ removes. With 20 teeth and module 2,5,
    ''' "G&lt;Z&gt;-&lt;M&gt;" becomes "G20-2.5". Replace is case-sensitive, so "&lt;z&gt;" is left
    ''' as it is.
    ''' </summary>
    Private Function EvaluateSpurExpressionCode(ByVal strExpr As Object) As String
        Dim inp_value As String = CStr(strExpr)
        Dim out_value As String
        Dim start As Integer

        start = InStr(1, inp_value, "<Z>")
        If start > 0 Then
            out_value = Trim$(Str$(Me.m_cSpur.NumeroDenti))
            inp_value = inp_value.Replace("<Z>", out_value)
        End If

        start = InStr(1, inp_value, "<M>")
        If start > 0 Then
            out_value = Trim$(Me.m_cSpur.Modulo.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<M>", out_value)
        End If

        start = InStr(1, inp_value, "<Dp>")
        If start > 0 Then
            out_value = Trim$(Me.m_cSpur.DiamPrimitivo.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<Dp>", out_value)
        End If

        start = InStr(1, inp_value, "<De>")
        If start > 0 Then
            out_value = Trim$(Me.m_cSpur.DiamTesta.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<De>", out_value)
        End If

        Return inp_value
    End Function

#End Region

#Region "Rack"
    ''' <summary>
    ''' Refills the rack module combo from the chosen rack type's file and updates the rack's
    ''' identity fields. Unlike the spur page, material, code, density and description here are
    ''' written only when updates are not suppressed.
    ''' </summary>
    Private Sub ComboRackType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRackType.SelectedIndexChanged
        Dim dataRack As NormativeDataRack = CType(Me.ComboRackType.SelectedItem, NormativeDataRack)
        Me.m_cRack.FileData = dataRack.File
        ' aggiorno la combo relativa ai moduli disponibili
        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Racks\" + m_cRack.FileData
        Dim modulo As String = CStr(Me.ComboRackM.SelectedItem)

        Call DataUtils.populateCombo(Me.ComboRackM, fname, 0, Me.m_cRack.UnitOfMeasure)
        ' The old module text is always searched for; when it is not found the first module is
        ' taken, which needs the file to yield at least one entry.
        Dim indexm As Integer = Me.ComboRackM.FindStringExact(modulo)
        If indexm >= 0 Then
            Me.ComboRackM.SelectedIndex = indexm
        Else
            Me.ComboRackM.SelectedIndex = 0
        End If

        If m_bDontUpdate Then Exit Sub
        Me.ComboRackMaterial.Text = dataRack.Material
        Me.m_cRack.CodeConf = dataRack.CodeConf
        Me.m_cRack.Material = dataRack.Material
        Me.m_cRack.Density = dataRack.Density
        Me.m_cRack.Description = dataRack.Description
        Me.m_cRack.IDTypeComponent = Me.ComboRackType.SelectedIndex
        If Me.m_cRack.UnitOfMeasure = UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            Me.lblUOM2.Text = My.Resources.SN_UNITMM
        Else
            Me.lblUOM2.Text = My.Resources.SN_UNITICHES
        End If
    End Sub

    ''' <summary>
    ''' Refills the size combo for the chosen module and always selects its first entry, so an
    ''' earlier size choice is not kept. That selection can raise ComboRackDIM_SelectedIndexChanged,
    ''' which also sets the pitch height.
    ''' </summary>
    Private Sub ComboRackM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRackM.SelectedIndexChanged
        Dim modulo As Double = Val(Me.ComboRackM.SelectedItem.ToString.Replace(",", "."))
        If modulo > 0 Then
            Dim dataRack As NormativeDataRack = CType(Me.ComboRackType.SelectedItem, NormativeDataRack)
            Dim fname As String = Utils.GetNormeFolder
            If Not fname.EndsWith("\") Then fname = fname + "\"
            fname = fname + "Norme\Gears\Racks\" + m_cRack.FileData
            Call DataUtils.populateComboRackDim(Me.ComboRackDIM, fname, modulo)
            Me.ComboRackDIM.SelectedIndex = 0
        End If

        ' If the module is 0 or less, the refill is skipped but, when not suppressed, that module
        ' is still stored, and the thickness and height come from whatever size entry is still
        ' selected.
        If m_bDontUpdate Then Exit Sub
        Me.m_cRack.Modulo = modulo
        ' B is stored as the rack's thickness and H as its height.
        Dim rackDim As DimDataRack = CType(Me.ComboRackDIM.SelectedItem, DimDataRack)
        Me.m_cRack.Spessore = rackDim.B
        Me.m_cRack.Altezza = rackDim.H
        Me.m_bUpdateComponent = True
        Call Me.dialogRackUpdate()
    End Sub

    ''' <summary>
    ''' Reads the pitch height for the chosen module and size from the rack file. The values stored
    ''' afterwards come from rackDim rather than from the variables passed in, and a False return
    ''' leaves the rack unchanged.
    ''' </summary>
    Private Sub ComboRackDIM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRackDIM.SelectedIndexChanged
        If m_bDontUpdate Then Exit Sub

        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Racks\" + m_cRack.FileData

        Dim rackDim As DimDataRack = CType(Me.ComboRackDIM.SelectedItem, DimDataRack)
        Dim modulo As Double = Val(Me.ComboRackM.SelectedItem.ToString.Replace(",", "."))
        Dim spessore As Double = rackDim.B
        Dim altezza As Double = rackDim.H
        Dim altp As Double

        If Not DataUtils.GetRackDimensions(fname, modulo, spessore, altezza, altp) Then Exit Sub

        Me.m_cRack.Spessore = rackDim.B
        Me.m_cRack.Altezza = rackDim.H
        Me.m_cRack.Modulo = modulo
        Me.m_cRack.AltezzaPrimitiva = altp

        Me.m_bUpdateComponent = True
        Call dialogRackUpdate()
    End Sub

    Private Sub txtRackLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRackLength.TextChanged
        ' The check reads the rack's stored length, not the typed text. When that length is 0 or
        ' less the box is reset to "100", which raises this handler again; assigning the same text
        ' a second time raises nothing further.
        If Me.m_cRack.Lunghezza <= 0 Then
            Me.txtRackLength.Text = "100"
        End If

        Call dialogRackUpdate()
    End Sub


    Private Sub dialogRackUpdate()
        Try
            ' The tooth count is the length divided by the pitch, truncated by Int; for example
            ' length 100 and pitch 6.283 give 15.9, shown as 15. Any exception here skips the
            ' remaining boxes.
            Me.txtRackZ.Text = Int(Me.m_cRack.Lunghezza / Me.m_cRack.Passo)
            Me.txtRackB.Text = Me.m_cRack.Spessore
            Me.txtRackHo.Text = Me.m_cRack.AltezzaPrimitiva
            Me.txtRackA.Text = Me.m_cRack.Altezza
            Me.txtRackHd.Text = Me.m_cRack.AltDente

            Me.txtRackB.Text = Me.m_cRack.Spessore
            Me.txtRackL.Text = Me.m_cRack.Lunghezza

            ' imposto i toggle
            Me.ToggleAuthoredRack.Checked = Me.m_cRack.AuthoredState
            Me.ToggleFastRack.Checked = Me.m_cRack.FastMode
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces rack placeholders with current values: &lt;Z&gt; uses the same truncated
    ''' length-over-pitch count as the dialog, both &lt;A&gt; and &lt;H&gt; take the rack height,
    ''' and &lt;Ho&gt;, &lt;Hd&gt;, &lt;B&gt; and &lt;L&gt; take pitch height, tooth height,
    ''' thickness and length. With module 2 and length 500, "R&lt;M&gt;x&lt;L&gt;" becomes "R2x500".
    ''' </summary>
    Private Function EvaluateRackExpressionCode(ByVal strExpr As Object) As String
        Dim inp_value As String = CStr(strExpr)
        Dim out_value As String
        Dim start As Integer

        start = InStr(1, inp_value, "<Z>")
        If start > 0 Then
            out_value = Trim$(Str$(Int(Me.m_cRack.Lunghezza / Me.m_cRack.Passo)))
            inp_value = inp_value.Replace("<Z>", out_value)
        End If

        start = InStr(1, inp_value, "<M>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.Modulo.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<M>", out_value)
        End If

        start = InStr(1, inp_value, "<Ho>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.AltezzaPrimitiva.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<Ho>", out_value)
        End If


        start = InStr(1, inp_value, "<A>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.Altezza.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<A>", out_value)
        End If

        start = InStr(1, inp_value, "<Hd>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.AltDente.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<Hd>", out_value)
        End If

        start = InStr(1, inp_value, "<H>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.Altezza.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<H>", out_value)
        End If

        start = InStr(1, inp_value, "<B>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.Spessore.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<B>", out_value)
        End If

        start = InStr(1, inp_value, "<L>")
        If start > 0 Then
            out_value = Trim$(Me.m_cRack.Lunghezza.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<L>", out_value)
        End If

        Return inp_value
    End Function

#End Region

#Region "Bevel"
    ''' <summary>
    ''' Reads the chosen bevel type and refills the ratio combo from its file. The path uses the
    ''' type's file directly; the bevel's FileData is set later from the chosen ratio instead.
    ''' </summary>
    Private Sub ComboBevelType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelType.SelectedIndexChanged
        Dim dataBevel As NormativeDataBevel = CType(Me.ComboBevelType.SelectedItem, NormativeDataBevel)

        'Aggiorna la combo rapporto conico
        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Bevels\" + dataBevel.File
        ' DINFormat is assigned before this refill and selection, so any handlers they raise
        ' see the new format. It is stored even while updates are suppressed, because
        ' ComboBevelZ_SelectedIndexChanged branches on it.
        Me.m_cBevel.DINFormat = dataBevel.DinFormat
        Call DataUtils.populateComboBevelRate(Me.ComboBevelRate, fname)
        ' The first ratio is always selected, and this can raise
        ' ComboBevelRate_SelectedIndexChanged, which refills the modules from that ratio's file.
        Me.ComboBevelRate.SelectedIndex = 0

        If m_bDontUpdate Then Exit Sub
        Me.m_cBevel.CodeConf = dataBevel.CodeConf
        Me.m_cBevel.Description = dataBevel.Description
        Me.ComboBevelMaterial.Text = dataBevel.Material
        Me.m_cBevel.Material = dataBevel.Material
        Me.m_cBevel.Density = dataBevel.Density
        Me.m_cBevel.IDTypeComponent = Me.ComboBevelType.SelectedIndex
    End Sub


    ''' <summary>
    ''' Stores the chosen ratio's file as the bevel's data file and refills the module combo from
    ''' it. There is no m_bDontUpdate check, so FileData and the unit label change even while
    ''' updates are suppressed.
    ''' </summary>
    Private Sub ComboBevelRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelRate.SelectedIndexChanged
        Dim dataBevel As DimRatioBevel = CType(Me.ComboBevelRate.SelectedItem, DimRatioBevel)

        Me.m_cBevel.FileData = dataBevel.File

        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Bevels\" + dataBevel.File
        Dim moduloTemp As String = CStr(Me.ComboBevelM.SelectedItem)
        Call DataUtils.populateCombo(Me.ComboBevelM, fname, 0, Me.m_cBevel.UnitOfMeasure)

        If Me.m_cBevel.UnitOfMeasure = UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            Me.lblUOM3.Text = My.Resources.SN_UNITMM
        Else
            Me.lblUOM3.Text = My.Resources.SN_UNITICHES
        End If

        Dim indexModulo As Integer = Me.ComboBevelM.FindStringExact(moduloTemp)
        If indexModulo >= 0 Then
            Me.ComboBevelM.SelectedIndex = indexModulo
        Else
            Me.ComboBevelM.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Refills the teeth combo for the chosen module from the ratio's file, which is the same file
    ''' stored in FileData above. The ratio value itself is stored from the selected ratio entry
    ''' along with module and teeth.
    ''' </summary>
    Private Sub ComboBevelM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelM.SelectedIndexChanged
        Dim modulo As Double = Val(Me.ComboBevelM.SelectedItem.ToString.Replace(",", "."))

        If modulo > 0 Then
            Dim dataBevel As DimRatioBevel = CType(Me.ComboBevelRate.SelectedItem, DimRatioBevel)

            Dim fname As String = Utils.GetNormeFolder
            If Not fname.EndsWith("\") Then fname = fname + "\"
            fname = fname + "Norme\Gears\Bevels\" + dataBevel.File

            Dim zTemp As String = CStr(Me.ComboBevelZ.SelectedItem)
            Call DataUtils.populateComboZ(Me.ComboBevelZ, fname, modulo)

            ' Unlike the spur page, an empty previous selection is still looked up; when nothing
            ' matches, the first tooth count is used.
            Dim indexZ As Integer = Me.ComboBevelZ.FindStringExact(zTemp)
            If indexZ >= 0 Then
                Me.ComboBevelZ.SelectedIndex = indexZ
            Else
                Me.ComboBevelZ.SelectedIndex = 0
            End If

            If m_bDontUpdate Then Exit Sub

            'Imposto il modulo del bevel gear
            Me.m_cBevel.Modulo = modulo
            'Imposto il numero dei denti del bevel gear
            Me.m_cBevel.NumeroDenti = CInt(Val(Me.ComboBevelZ.SelectedItem))
            Me.m_cBevel.RapportoTrasmissione = dataBevel.Ratio
            Me.m_bUpdateComponent = True
            'Aggiorno il dialogo
            Call dialogBevelUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Looks up nine bevel dimensions for the module and tooth count, then stores them according to
    ''' the DIN format set by the type handler. A False lookup leaves the bevel as it was.
    ''' </summary>
    Private Sub ComboBevelZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBevelZ.SelectedIndexChanged
        If m_bDontUpdate Then Exit Sub

        Dim fname As String = Utils.GetNormeFolder
        If Not fname.EndsWith("\") Then fname = fname + "\"
        fname = fname + "Norme\Gears\Bevels\" + m_cBevel.FileData

        Dim modulo As Double = Val(Me.ComboBevelM.SelectedItem.ToString.Replace(",", "."))
        Dim zz As Double = Val(Me.ComboBevelZ.SelectedItem.ToString.Replace(",", "."))
        Dim diamPrimitivo As Double
        Dim diamTesta As Double
        Dim larghezzaDent As Double
        Dim altezzaTotale As Double
        Dim diamMozzo As Double
        Dim diamForo As Double
        Dim altezzaScavo As Double
        Dim altezzaMozzo As Double
        Dim AltezzaIntersezione As Double


        If Not DataUtils.GetBevelDimensions(fname, modulo, zz, _
                diamPrimitivo, diamTesta, larghezzaDent, altezzaTotale, diamMozzo, _
                                            diamForo, altezzaScavo, altezzaMozzo, AltezzaIntersezione) Then Exit Sub

        Me.m_cBevel.Modulo = modulo
        Me.m_cBevel.NumeroDenti = CInt(zz)

        ' DIN6861_B copies every value as read. DIN868_1 makes the intersection height relative to
        ' the total height, so 40 and 25 store 15. USER_DEFINED does the same and also derives the
        ' recess height as total minus hub (30 and 12 give 18), while the hub height takes the
        ' file's recess value. Any other format stores only module and teeth.
        If Me.m_cBevel.DINFormat = DINFORMAT.DIN6861_B Then
            Me.m_cBevel.DiamPrimitivo = diamPrimitivo
            Me.m_cBevel.DiamTesta = diamTesta
            Me.m_cBevel.LarghezzaDentatura = larghezzaDent
            Me.m_cBevel.AltezzaTotale = altezzaTotale
            Me.m_cBevel.DiametroMozzo = diamMozzo
            Me.m_cBevel.DiamForo = diamForo
            Me.m_cBevel.AltezzaScavo = altezzaScavo
            Me.m_cBevel.AltezzaMozzo = altezzaMozzo
            Me.m_cBevel.AltezzaIntersezione = AltezzaIntersezione
        ElseIf Me.m_cBevel.DINFormat = DINFORMAT.DIN868_1 Then
            Me.m_cBevel.DiamPrimitivo = diamPrimitivo
            Me.m_cBevel.DiamTesta = diamTesta
            Me.m_cBevel.LarghezzaDentatura = larghezzaDent
            Me.m_cBevel.AltezzaTotale = altezzaTotale
            Me.m_cBevel.DiametroMozzo = diamMozzo
            Me.m_cBevel.DiamForo = diamForo
            Me.m_cBevel.AltezzaScavo = altezzaScavo
            Me.m_cBevel.AltezzaMozzo = altezzaMozzo
            Me.m_cBevel.AltezzaIntersezione = AltezzaIntersezione - altezzaTotale
        ElseIf Me.m_cBevel.DINFormat = DINFORMAT.USER_DEFINED Then
            Me.m_cBevel.DiamPrimitivo = diamPrimitivo
            Me.m_cBevel.DiamTesta = diamTesta
            Me.m_cBevel.LarghezzaDentatura = larghezzaDent
            Me.m_cBevel.AltezzaTotale = altezzaTotale
            Me.m_cBevel.DiametroMozzo = diamMozzo
            Me.m_cBevel.DiamForo = diamForo
            Me.m_cBevel.AltezzaScavo = altezzaTotale - altezzaMozzo
            Me.m_cBevel.AltezzaMozzo = altezzaScavo
            Me.m_cBevel.AltezzaIntersezione = AltezzaIntersezione - altezzaTotale
        End If

        Me.m_bUpdateComponent = True
        Me.dialogBevelUpdate()
    End Sub

    ''' <summary>
    ''' Copies the bevel's values into its boxes. Recess and intersection heights are not displayed,
    ''' and any exception stops the copy and is swallowed.
    ''' </summary>
    Private Sub dialogBevelUpdate()
        Try
            Me.txtBevelZ.Text = Me.m_cBevel.NumeroDenti
            Me.txtBevelDP.Text = Me.m_cBevel.DiamPrimitivo
            Me.txtBevelDE.Text = Me.m_cBevel.DiamTesta
            Me.txtBevelDM.Text = Me.m_cBevel.DiametroMozzo
            Me.txtBevelD1.Text = Me.m_cBevel.DiamForo
            Me.txtBevelLM.Text = Me.m_cBevel.AltezzaMozzo
            Me.txtBevelA.Text = Me.m_cBevel.AltezzaTotale
            Me.txtBevelF.Text = Me.m_cBevel.LarghezzaDentatura

            ' imposto i toggle
            Me.ToggleAuthoredBevel.Checked = Me.m_cBevel.AuthoredState
            Me.ToggleFastBevel.Checked = Me.m_cBevel.FastMode

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same placeholder rules as the spur version, with values taken from the bevel: &lt;Z&gt;
    ''' teeth, &lt;M&gt; module, &lt;Dp&gt; pitch diameter and &lt;De&gt; tip diameter.
    ''' </summary>
    Private Function EvaluateBevelExpressionCode(ByVal strExpr As Object) As String
        Dim inp_value As String = CStr(strExpr)
        Dim out_value As String
        Dim start As Integer

        start = InStr(1, inp_value, "<Z>")
        If start > 0 Then
            out_value = Trim$(Str$(Me.m_cBevel.NumeroDenti))
            inp_value = inp_value.Replace("<Z>", out_value)
        End If

        start = InStr(1, inp_value, "<M>")
        If start > 0 Then
            out_value = Trim$(Me.m_cBevel.Modulo.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<M>", out_value)
        End If

        start = InStr(1, inp_value, "<Dp>")
        If start > 0 Then
            out_value = Trim$(Me.m_cBevel.DiamPrimitivo.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<Dp>", out_value)
        End If


        start = InStr(1, inp_value, "<De>")
        If start > 0 Then
            out_value = Trim$(Me.m_cBevel.DiamTesta.ToString.Replace(",", "."))
            inp_value = inp_value.Replace("<De>", out_value)
        End If

        Return inp_value
    End Function

#End Region

#Region " Sprocket "
    ''' <summary>
    ''' Index 0 of the model combo loads sprocket types from the pinion list, and every other index
    ''' loads them from the plate wheel list. The crown count passed in is the crown combo index
    ''' plus one, so index 0 means one crown and no selection gives 0.
    ''' </summary>
    Private Sub ComboSprocketModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSprocketModel.SelectedIndexChanged
        Dim sFold As String = Utils.GetNormeFolder
        If Not sFold.EndsWith("\") Then sFold += "\"

        Dim file As String
        If Me.ComboSprocketModel.SelectedIndex = 0 Then
            file = sFold + "Norme\Gears\Sprockets\Pinion\Main_Sprockets.ini"
        Else
            file = sFold + "Norme\Gears\Sprockets\Wheel\Main_PlateWheels.ini"
        End If

        Call DataUtils.populateComboSprocketType(Me.ComboSprocketType, file, Me.ComboNumCorone.SelectedIndex + 1)
        ' The type list is refilled even under suppression, but selecting its first entry and
        ' storing the model index in the sprocket are skipped.
        If m_bDontUpdate Then Exit Sub

        Me.ComboSprocketType.SelectedIndex = 0
        Me.m_cSprocket.Type = Me.ComboSprocketModel.SelectedIndex
        Me.m_bUpdateComponent = True
    End Sub

    Private Sub ComboNumCorone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNumCorone.SelectedIndexChanged
        If m_bDontUpdate Then Exit Sub
        ' Reuses the model handler to refill the types for the new crown count; that handler
        ' ignores sender and e, so passing Nothing is enough. Under suppression nothing is
        ' refilled.
        Call Me.ComboSprocketModel_SelectedIndexChanged(Nothing, Nothing)
    End Sub

#End Region


End Class
