' Keeps the extension and torsion spring objects (m_cExtension, m_cTorsion) and their input
' controls in step, and fills the shared BOM grid, material list and per-family tab setup. Picking
' a wire diameter fills the coil-diameter list from a standards table file chosen by the unit
' combo. Picking or confirming a coil diameter looks up table data; on a hit every value goes into
' the spring object and is then redrawn from it, and on a miss only the diameters are kept.
' Editing a single field writes that value into the object and refreshes fields from it. m_bOnInit
' together with m_bOnEdit skips table lookups while an existing spring is loaded, and the handlers
' that change spring values set m_bUpdateComponent.
Option Strict Off
Option Explicit On


Namespace PROSprings
Partial Public Class dlgSprings
    Inherits System.Windows.Forms.Form



    '------------------------------------------------------------------------------------------------
    '---------------------------------------     EXTENSION    ---------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub ComboTypeExtension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboTypeExtension.SelectedIndexChanged
        ' Index 0 is the type with loops: Endless is cleared and the loop, hook, M and L0 controls
        ' are shown. Any other index marks the spring endless and hides those controls, so the
        ' type combo alone decides which inputs apply.
        If ComboTypeExtension.SelectedIndex = 0 Then
            m_cExtension.Endless = False
            PicPreviewExtension.Image = My.Resources.Bild008_1
            lblLoop.Visible = True
            ComboLoopRot.Visible = True
            lblLH.Visible = True
            lblM.Visible = True
            ComboLHExtension.Visible = True
            ComboMExtension.Visible = True
            lbl_L0.Visible = True
            ComboL0Extension.Visible = True
        Else
            m_cExtension.Endless = True
            PicPreviewExtension.Image = My.Resources.Bild011_1
            lblLoop.Visible = False
            ComboLoopRot.Visible = False
            lblLH.Visible = False
            lblM.Visible = False
            ComboLHExtension.Visible = False
            ComboMExtension.Visible = False
            lbl_L0.Visible = False
            ComboL0Extension.Visible = False
        End If

    End Sub

    Private Sub ComboDWExtension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDWExtension.SelectedIndexChanged
        ' The selected item is copied into Text because everything below parses Text. The comma is
        ' turned into a dot because Val only reads a dot as the decimal point: "1,5" gives 1.5,
        ' while Val("1,5") would give 1.
        ComboDWExtension.Text = ComboDWExtension.SelectedItem
        Dim dW = ComboDWExtension.Text
        Dim strFolder As String = Utils.GetNormeFolder()
        ' Unit index 0 is the non-imperial case (see IsImperial further down) and reads the .uni
        ' table. Any other index reads the _ENG.dat table, so the coil-diameter list always
        ' matches the unit combo.
        If ComboUOM.SelectedIndex = 0 Then
            DataUtils.populateComboD(ComboDExtension, strFolder & "\Norme\Springs\Extension.uni", Val(dW.Replace(",", ".")))
        Else
            DataUtils.populateComboD(ComboDExtension, strFolder & "\Norme\Springs\Extension_ENG.dat", Val(dW.Replace(",", ".")))
        End If
        ' Guarded because setting SelectedIndex to 0 on an empty list throws. While the dialog is
        ' filled from an edited spring, its coil diameter, written before, stays.
        If ComboDExtension.Items.Count > 0 And Not (m_bOnInit And m_bOnEdit) Then ComboDExtension.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' This is the typed-entry path for the wire diameter. It fills the coil-diameter list and
    ''' selects the first entry only when populateComboD returns True. If that changes the index,
    ''' SelectedIndexChanged runs the coil-diameter lookup.
    ''' </summary>
    Private Sub ComboDWExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDWExtension.Validated
        Dim dW = ComboDWExtension.Text
        Dim strFolder As String = Utils.GetNormeFolder()
        If ComboUOM.SelectedIndex = 0 Then
            If DataUtils.populateComboD(ComboDExtension, strFolder & "\Norme\Springs\Extension.uni", Val(dW.Replace(",", "."))) Then
                ComboDExtension.SelectedIndex = 0
            End If
        Else
            If DataUtils.populateComboD(ComboDExtension, strFolder & "\Norme\Springs\Extension_ENG.dat", Val(dW.Replace(",", "."))) Then
                ComboDExtension.SelectedIndex = 0
            End If
        End If
        m_bUpdateComponent = True
        ' dW is stored and De is redisplayed after the list refresh, so the spring keeps the typed
        ' wire diameter even when the table has no matching coil diameters.
        m_cExtension.dW = Val(dW.Replace(",", "."))
        txtDEExtension.Text = m_cExtension.De.ToString.Replace(",", ".")
    End Sub

    Private Sub ComboDExtension_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDExtension.SelectedIndexChanged
        ' A selection change goes through the same lookup as a typed coil diameter, so both paths
        ' update the spring in the same way.
        ComboDExtension_Validated(Nothing, Nothing)
    End Sub

    Private Sub ComboDExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDExtension.Validated
        ' While the dialog is filled from an edited spring, the spring's own values stay, not the table's.
        If m_bOnInit And m_bOnEdit Then Exit Sub
        Dim D = Val(ComboDExtension.Text.Replace(",", "."))
        Dim dW = Val(ComboDWExtension.Text.Replace(",", "."))
        ' The lookup runs only when the coil diameter is positive and larger than the wire
        ' diameter. For example, D 10 with dW 1.5 goes ahead, while D 1 with dW 1.5 leaves the
        ' spring untouched.
        If (D > 0 And D > dW) Then
            Dim L0, LK, Ln, M As Double
            ' GetExtensionData fills LK, M, L0 and Ln by reference and returns True when the table
            ' holds this dW/D pair. On a hit the unit flag follows the unit combo, so the later
            ' dialogUpdateExtension sets the unit combo back to the same index.
            If DataUtils.GetExtensionData(dW, D, ComboUOM.SelectedIndex, LK, M, L0, Ln) Then
                If ComboUOM.SelectedIndex = 0 Then
                    m_cExtension.IsImperial = False
                Else
                    m_cExtension.IsImperial = True
                End If
                ' The table value LK is shown in the LH combo and stored as Lh; Lk itself is not
                ' set by the lookup.
                ComboL0Extension.Text = L0.ToString.Replace(",", ".")
                ComboLNExtension.Text = Ln.ToString.Replace(",", ".")
                ComboMExtension.Text = M.ToString.Replace(",", ".")
                ComboLHExtension.Text = LK.ToString.Replace(",", ".")
                m_cExtension.dW = dW
                m_cExtension.D = D
                m_cExtension.Lh = LK
                m_cExtension.L0 = L0
                m_cExtension.Ln = Ln
                m_cExtension.m = M
                dialogUpdateExtension()
                m_bUpdateComponent = True
            Else
                ' On a miss only the two diameters are taken; L0, Ln, Lh and m keep their earlier
                ' values, and only De is redrawn.
                m_cExtension.D = D
                m_cExtension.dW = dW
                txtDEExtension.Text = m_cExtension.De.ToString.Replace(",", ".")
                m_bUpdateComponent = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the dimension fields are redrawn, all from the spring object. After one property is
    ''' set, every field shows what the object now holds. Unit, toggles, direction and type combos
    ''' are left alone, unlike dialogUpdateExtension.
    ''' </summary>
    Private Sub updateExtensionValue()
        ComboDExtension.Text = m_cExtension.D.ToString.Replace(",", ".")
        ComboDWExtension.Text = m_cExtension.dW.ToString.Replace(",", ".")
        txtDEExtension.Text = m_cExtension.De.ToString.Replace(",", ".")
        ComboL0Extension.Text = m_cExtension.L0.ToString.Replace(",", ".")
        ComboLNExtension.Text = m_cExtension.Ln.ToString.Replace(",", ".")
        ComboLKExtension.Text = m_cExtension.Lk.ToString.Replace(",", ".")
        ComboLHExtension.Text = m_cExtension.Lh.ToString.Replace(",", ".")
        ComboMExtension.Text = m_cExtension.m.ToString.Replace(",", ".")
    End Sub

    Private Sub txtDEExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDEExtension.Validated
        ' The edited value goes into the object first and every dimension field is then redrawn
        ' from it, so the D and De fields show the values the object now holds.
        m_cExtension.De = Val(txtDEExtension.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateExtensionValue()
    End Sub

    Private Sub ComboL0Extension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboL0Extension.Validated
        m_cExtension.L0 = Val(ComboL0Extension.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateExtensionValue()
    End Sub

    Private Sub ComboLKExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLKExtension.Validated
        m_cExtension.Lk = Val(ComboLKExtension.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateExtensionValue()
    End Sub

    Private Sub ComboLHExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLHExtension.Validated
        m_cExtension.Lh = Val(ComboLHExtension.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateExtensionValue()
    End Sub
    ''' <summary>
    ''' Like the other single-field handlers: parse with a dot decimal, store, flag the update, then
    ''' redraw from the object.
    ''' </summary>
    Private Sub ComboMExtension_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMExtension.Validated
        m_cExtension.m = Val(ComboMExtension.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateExtensionValue()
    End Sub

    ''' <summary>
    ''' Pushes the whole extension state into the controls. Setting SelectedIndex on the unit, type
    ''' and direction combos can raise their change handlers; the type handler then sets Endless
    ''' again from the same index, so the two stay consistent.
    ''' </summary>
    Private Sub dialogUpdateExtension()
        If m_cExtension.IsImperial Then
            ComboUOM.SelectedIndex = 1
        Else
            ComboUOM.SelectedIndex = 0
        End If
        ComboDExtension.Text = m_cExtension.D.ToString.Replace(",", ".")
        ComboDWExtension.Text = m_cExtension.dW.ToString.Replace(",", ".")
        txtDEExtension.Text = m_cExtension.De.ToString.Replace(",", ".")
        ComboL0Extension.Text = m_cExtension.L0.ToString.Replace(",", ".")
        ComboLNExtension.Text = m_cExtension.Ln.ToString.Replace(",", ".")
        ComboLKExtension.Text = m_cExtension.Lk.ToString.Replace(",", ".")
        ComboLHExtension.Text = m_cExtension.Lh.ToString.Replace(",", ".")
        ComboMExtension.Text = m_cExtension.m.ToString.Replace(",", ".")
        ' FindString returns the first item that begins with the Oest text. When nothing matches
        ' (-1), the current loop selection stays as it was.
        Dim idx As Integer = ComboLoopRot.FindString(m_cExtension.Oest.ToString)
        If idx >= 0 Then
            ComboLoopRot.SelectedIndex = idx
        End If
        ToggleFastExtension.Checked = m_cExtension.FastMode
        ToggleAuthoredExtension.Checked = m_cExtension.AuthoredState
        ' PartNumberAuto is used directly as the list index. ComboPNMode is shared with the
        ' torsion side, so whichever spring was loaded last sets it.
        ComboPNMode.SelectedIndex = m_cExtension.PartNumberAuto
        If m_cExtension.LeftDirection Then
            ComboDirExtension.SelectedIndex = 1
        Else
            ComboDirExtension.SelectedIndex = 0
        End If
        If m_cExtension.Endless Then
            ComboTypeExtension.SelectedIndex = 1
        Else
            ComboTypeExtension.SelectedIndex = 0
        End If
        ToggleACISExtension.Checked = m_cExtension.UseACIS
        If m_cExtension.ApplyExtension Then
            TabTypeExtended.Tabs(1).Selected = True
        Else
            TabTypeExtended.Tabs(0).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Replaces the tags &lt;dw&gt;, &lt;D&gt; and &lt;L0&gt; with spring values, and &lt;R&gt;
    ''' with the right- or left-direction resource text. Str always writes a dot decimal with a
    ''' leading space for non-negative values, and Trim removes that space. For example,
    ''' "&lt;D&gt;x&lt;dw&gt;" with D 12.5 and dW 1.6 gives "12.5x1.6". Replace changes every
    ''' occurrence, tags are case-sensitive, and unknown tags stay as they are.
    ''' </summary>
    Private Function EvaluateExtensionExpressionCode(ByVal strExpr) As String
        Dim strEx As String = CStr(strExpr), strValue As String
        Dim idx As Integer
        idx = InStr(1, strEx, "<dw>")
        If idx > 0 Then
            strValue = Trim(Str(m_cExtension.dW))
            strEx = strEx.Replace("<dw>", strValue)
        End If
        idx = InStr(1, strEx, "<D>")
        If idx > 0 Then
            strValue = Trim(Str(m_cExtension.D))
            strEx = strEx.Replace("<D>", strValue)
        End If
        idx = InStr(1, strEx, "<L0>")
        If idx > 0 Then
            strValue = Trim(Str(m_cExtension.L0))
            strEx = strEx.Replace("<L0>", strValue)
        End If
        idx = InStr(1, strEx, "<R>")
        If idx > 0 Then
            If Not m_cExtension.LeftDirection Then
                strValue = My.Resources.SN_RIGHT
            Else
                strValue = My.Resources.SN_LEFT
            End If
            strEx = strEx.Replace("<R>", strValue)
        End If


        Return strEx
    End Function

    '------------------------------------------------------------------------------------------------
    '---------------------------------------     TORSION    ---------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub ComboDWTorsion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDWTorsion.SelectedIndexChanged
        ' Unlike the extension side, the lookup is called directly after selecting index 0, so it
        ' also runs when the index was already 0 and no change event fires. During edit loading
        ' the lookup exits by itself.
        ComboDWTorsion.Text = ComboDWTorsion.SelectedItem
        Dim dW = ComboDWTorsion.Text
        Dim strFolder As String = Utils.GetNormeFolder()
        If ComboUOM.SelectedIndex = 0 Then
            DataUtils.populateComboD(ComboDTorsion, strFolder & "\Norme\Springs\Torsion.uni", Val(dW.Replace(",", ".")))
        Else
            DataUtils.populateComboD(ComboDTorsion, strFolder & "\Norme\Springs\Torsion_ENG.dat", Val(dW.Replace(",", ".")))
        End If
        If ComboDTorsion.Items.Count > 0 Then
            ComboDTorsion.SelectedIndex = 0
            ComboDTorsion_validated(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Typed wire-diameter path: the lookup runs only when populateComboD returns True, so an
    ''' unmatched wire diameter leaves the torsion spring as it was.
    ''' </summary>
    Private Sub ComboDWTorsion_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDWTorsion.Validated
        Dim dW = ComboDWTorsion.Text
        Dim strFolder As String = Utils.GetNormeFolder()
        If ComboUOM.SelectedIndex = 0 Then
            If DataUtils.populateComboD(ComboDTorsion, strFolder & "\Norme\Springs\Torsion.uni", Val(dW.Replace(",", "."))) Then
                ComboDTorsion.SelectedIndex = 0
                ComboDTorsion_validated(Nothing, Nothing)
            End If
        Else
            If DataUtils.populateComboD(ComboDTorsion, strFolder & "\Norme\Springs\Torsion_ENG.dat", Val(dW.Replace(",", "."))) Then
                ComboDTorsion.SelectedIndex = 0
                ComboDTorsion_validated(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub ComboDTorsionn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDTorsion.SelectedIndexChanged
        ComboDTorsion_validated(Nothing, Nothing)
    End Sub

    Private Sub ComboLegRotTorsion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLegRotTorsion.SelectedIndexChanged
        ComboLegRotTorsion.Text = ComboLegRotTorsion.SelectedItem
        ' While the dialog is being filled, a leg-angle change only copies the text. Afterwards it
        ' reruns the table lookup with the new angle.
        If m_bOnInit Then Exit Sub
        ComboDTorsion_validated(Nothing, Nothing)
    End Sub

    Private Sub ComboDTorsion_validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDTorsion.Validated
        ' While the dialog is filled from an edited spring, the spring's own values stay, not the table's.
        If m_bOnInit And m_bOnEdit Then Exit Sub
        ' The angle comes from the selected list item and goes into the lookup together with D and
        ' dW.
        Dim alfa As Double = Val(ComboLegRotTorsion.SelectedItem)
        Dim D = Val(ComboDTorsion.Text.Replace(",", "."))
        Dim dW = Val(ComboDWTorsion.Text.Replace(",", "."))
        If (D > 0 And D > dW) Then
            Dim alfaN, St, L0, LS As Double
            ' GetTorsionData fills St, L0, LS and alfaN by reference. On a hit the table L0 is
            ' stored as LK0 and D as Di, and the whole torsion tab is redrawn. On a miss only
            ' alfa, dW and Di are kept and just the two diameter fields are refreshed.
            If DataUtils.GetTorsionData(dW, D, alfa, ComboUOM.SelectedIndex, St, L0, LS, alfaN) Then
                If ComboUOM.SelectedIndex = 0 Then
                    m_cTorsion.IsImperial = False
                Else
                    m_cTorsion.IsImperial = True
                End If
                m_cTorsion.alfa = alfa
                m_cTorsion.dW = dW
                m_cTorsion.Di = D
                m_cTorsion.LK0 = L0
                m_cTorsion.LS = LS
                m_cTorsion.alfan = alfaN
                m_cTorsion.St = St
                dialogUpdateTorsion()
                m_bUpdateComponent = True
            Else
                m_cTorsion.alfa = alfa
                m_cTorsion.dW = dW
                m_cTorsion.Di = D
                m_bUpdateComponent = True
                UpdateTorsionValues()
            End If

        End If
    End Sub

    Private Sub txtDETorsion_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDETorsion.Validated
        ' De is written into the object, then Di and De are redrawn from it, so both diameter
        ' fields show the values the object holds.
        m_cTorsion.De = Val(txtDETorsion.Text.Replace(",", "."))
        m_bUpdateComponent = True
        UpdateTorsionValues()
    End Sub

    ''' <summary>
    ''' Refreshes only the two diameter fields, because these are the only torsion values that the
    ''' De edit and the lookup miss change.
    ''' </summary>
    Private Sub UpdateTorsionValues()
        ComboDTorsion.Text = m_cTorsion.Di.ToString.Replace(",", ".")
        txtDETorsion.Text = m_cTorsion.De.ToString.Replace(",", ".")
    End Sub

    ''' <summary>
    ''' Pushes the whole torsion state into the controls. The leg angle is written to Text, not
    ''' SelectedIndex, so this does not raise the leg-angle selection handler.
    ''' </summary>
    Private Sub dialogUpdateTorsion()
        If m_cTorsion.IsImperial Then
            ComboUOM.SelectedIndex = 1
        Else
            ComboUOM.SelectedIndex = 0
        End If
        ComboDWTorsion.Text = m_cTorsion.dW.ToString.Replace(",", ".")
        ComboDTorsion.Text = m_cTorsion.Di.ToString.Replace(",", ".")
        txtDETorsion.Text = m_cTorsion.De.ToString.Replace(",", ".")
        ComboLk0Torsion.Text = m_cTorsion.LK0.ToString.Replace(",", ".")
        ComboLSTorsion.Text = m_cTorsion.LS.ToString.Replace(",", ".")
        ComboLegRotTorsion.Text = m_cTorsion.alfa.ToString.Replace(",", ".")
        ComboLegRotAlfaNTorsion.Text = m_cTorsion.alfan.ToString.Replace(",", ".")
        ComboSTorsion.Text = m_cTorsion.St.ToString.Replace(",", ".")

        ToggleFastTorsion.Checked = m_cTorsion.FastMode
        ToggleAuthoredTorsion.Checked = m_cTorsion.AuthoredState
        ComboPNMode.SelectedIndex = m_cTorsion.PartNumberAuto
        If m_cTorsion.LeftDirection Then
            ComboDirTorsion.SelectedIndex = 1
        Else
            ComboDirTorsion.SelectedIndex = 0
        End If
        ToggleACISTorsion.Checked = m_cTorsion.UseACIS
        If m_cTorsion.ApplyTorsion Then
            TabTypeTorsion.Tabs(1).Selected = True
        Else
            TabTypeTorsion.Tabs(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Same tag replacement as the extension version, plus &lt;A&gt; for the leg angle. Here
    ''' &lt;D&gt; takes Di and &lt;L0&gt; takes LK0. For example, "&lt;dw&gt;x&lt;D&gt;-&lt;A&gt;"
    ''' with dW 2, Di 20 and alfa 90 gives "2x20-90".
    ''' </summary>
    Private Function EvaluateTorsionExpressionCode(ByVal strExpr) As String
        Dim strEx As String = CStr(strExpr), strValue As String
        Dim idx As Integer
        idx = InStr(1, strEx, "<dw>")
        If idx > 0 Then
            strValue = Trim(Str(m_cTorsion.dW))
            strEx = strEx.Replace("<dw>", strValue)
        End If
        idx = InStr(1, strEx, "<D>")
        If idx > 0 Then
            strValue = Trim(Str(m_cTorsion.Di))
            strEx = strEx.Replace("<D>", strValue)
        End If
        idx = InStr(1, strEx, "<L0>")
        If idx > 0 Then
            strValue = Trim(Str(m_cTorsion.LK0))
            strEx = strEx.Replace("<L0>", strValue)
        End If
        idx = InStr(1, strEx, "<A>")
        If idx > 0 Then
            strValue = Trim(Str(m_cTorsion.alfa))
            strEx = strEx.Replace("<A>", strValue)
        End If
        idx = InStr(1, strEx, "<R>")
        If idx > 0 Then
            If Not m_cTorsion.LeftDirection Then
                strValue = My.Resources.SN_RIGHT
            Else
                strValue = My.Resources.SN_LEFT
            End If
            strEx = strEx.Replace("<R>", strValue)
        End If

        Return strEx
    End Function

    ''' <summary>
    ''' Does nothing until UpdateDialog has set m_cIZElement. Calling the element's default member
    ''' with True gives the custom-property manager, whose key/value pairs fill the grid row by row.
    ''' </summary>
    Private Sub ShowBOMInformations()
        If m_cIZElement Is Nothing Then
            Exit Sub
        End If
        Try
            Dim cIZPropMgrPart As interop.ICApiIronCAD.IZCustomPropMgr = m_cIZElement(True)
            initGridCustom()
            Dim i As Integer
            Dim key As String = ""
            Dim val As Object = Nothing
            For i = 0 To cIZPropMgrPart.Count - 1
                key = ""
                val = Nothing
                cIZPropMgrPart.GetAt(i, key, val)
                ' The grid starts with 25 rows and grows by 5 whenever the last row is reached.
                ' With 30 properties, 5 rows are added at i 24 (25 rows, 24 >= 24) and again at i
                ' 29 (30 rows), ending with 35 rows.
                If i >= (GridCustom.RowCount - 1) Then
                    GridCustom.Rows.Add(5)
                End If
                GridCustom.Rows(i).Cells(0).Value = key
                GridCustom.Rows(i).Cells(1).Value = val
            Next i
        Catch ex As Exception
            'errore
        End Try
        ' This part is outside the Try, so the part number, description and BOM flag are still
        ' shown when reading the custom properties failed part-way. A failure here is not caught.
        Dim cIZPart As interop.ICApiIronCAD.IZPart = m_cIZElement
        txtPN.Text = cIZPart.BOMPartNumber
        txtDescr.Text = cIZPart.BOMDescription
        ToggleBOM.Checked = cIZPart.IncludedInBOM
    End Sub
    ''' <summary>
    ''' Resets the grid to two fill-width columns and 25 empty rows. AllowUserToAddRows is False, so
    ''' RowCount holds only real rows; the growth check in ShowBOMInformations depends on that.
    ''' </summary>
    Private Sub initGridCustom()
        With GridCustom
            .ColumnCount = 2
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Rows.Clear()
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0
    End Sub
    '------------------------------------------------------------------------------------------------
    '-------------------------------------Common Part ---------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub populateComboMaterial(ByVal cCombo As System.Windows.Forms.ComboBox)
        ' Builds the path to Springs.dat in the material folder, adding the backslash when it is
        ' missing, and notes the current selection before the list is reloaded.
        Dim strFolder As String = Utils.GetMaterialFolder()
        If Not strFolder.EndsWith("\") Then
            strFolder &= "\"
        End If
        strFolder &= "Springs.dat"
        Dim strSelected As String = cCombo.SelectedItem
        If DataUtils.populateComboMaterial(strFolder, cCombo) Then
            If Not strSelected = "" Then
                Dim idx As Integer = cCombo.FindString(strSelected)
                ' A previous selection found at index 0 falls to the Else branch, which also picks
                ' index 0, so the outcome is the same. When populateComboMaterial returns False,
                ' the selection is not touched.
                If idx > 0 Then
                    cCombo.SelectedIndex = idx
                Else
                    cCombo.SelectedIndex = 0
                End If
            Else
                cCombo.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' The family number picks the tab to show and the spring class to build: 0 compression, 1
    ''' extension, 2 torsion. The new object supplies m_cIZElement, type and material before the
    ''' full redraw. For any other number no tab or object changes, but ShowBOMInformations still
    ''' runs with the earlier element.
    ''' </summary>
    Private Sub UpdateDialog()
        Select Case Utils.GetFamilyOfComponent(m_objShapePart)
            Case 0
                TabTypes.Tabs(0).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(0)
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = False
                m_cCompression = Nothing
                m_cCompression = New SpringCompression(m_objShapePart)
                m_cIZElement = m_cCompression.IZElementPart
                ComboTypeCompression.SelectedIndex = m_cCompression.IDTypeComponent
                ComboMaterialCompression.Text = m_cCompression.Material
                dialogUpdateCompression()
            Case 1
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(1)
                TabTypes.Tabs(2).Visible = False
                m_cExtension = Nothing
                m_cExtension = New SpringExtension(m_objShapePart)
                m_cIZElement = m_cExtension.IZElementPart
                ' The type index is set before dialogUpdateExtension, which sets it again from
                ' Endless, so the two agree once loading is done.
                ComboTypeExtension.SelectedIndex = m_cExtension.IDTypeComponent
                ComboMaterialExtension.Text = m_cExtension.Material
                dialogUpdateExtension()
            Case 2
                TabTypes.Tabs(0).Visible = False
                TabTypes.Tabs(1).Visible = False
                TabTypes.Tabs(2).Visible = True
                TabTypes.SelectedTab = TabTypes.Tabs(2)
                m_cTorsion = Nothing
                m_cTorsion = New SpringTorsion(m_objShapePart)
                m_cIZElement = m_cTorsion.IZElementPart
                ComboTypeTorsion.SelectedIndex = m_cTorsion.IDTypeComponent
                ComboMaterialTorsion.Text = m_cTorsion.Material
                dialogUpdateTorsion()
        End Select
        ShowBOMInformations()

    End Sub


End Class
End Namespace
