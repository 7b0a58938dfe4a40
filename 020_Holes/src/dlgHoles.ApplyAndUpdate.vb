' Validates the hole dialog's inputs, builds the thread callout text and pushes the edited values
' onto IronCAD hole shapes. Control text is parsed with Val after commas are turned into dots,
' copied into a HoleSimple or HoleCBore object chosen by the hole-type option, and written to
' m_objShapeHole through UpdateShape. btnApply_Click swaps each selected tree hole into
' m_objShapeHole before calling ApplyChanges, restores the original afterwards, then rebuilds the
' tree and saves settings. When the drill-parts toggle is on, ApplyChanges also generates
' multi-part holes for the shape and each of its links, and btnOk_Click closes the form only if
' m_bApplyFailed stayed False.
Imports System.Math
Imports IronCAD.IronCadCOM

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only an exact zero is rejected: Abs turns -2 into 2, so negative angles pass, while
    ''' non-numeric text such as "abc" parses to 0 and fails. e.Cancel is never set, so focus can
    ''' still leave the box; the disabled Apply and OK buttons are what block applying.
    ''' </summary>
    Private Sub ComboTaperAngle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboTaperAngle.Validating

        Dim dblValue As Double = Val(ComboTaperAngle.Text.Replace(",", "."))
        If Abs(dblValue) <= 0 Then
            StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
            ErrorProvider.SetError(ComboTaperAngle, My.Resources.MSG_ValueMustBeGreatherThanZero)
            btnApply.Enabled = False
            btnOk.Enabled = False
        Else
            ' Apply and OK are shared with the pitch validator, so whichever validation runs last
            ' decides whether they are enabled.
            ErrorProvider.SetError(ComboTaperAngle, "")
            btnApply.Enabled = True
            btnOk.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Str gives positive numbers a leading space, which Trim removes. Validating is then called
    ''' directly so the countersink geometry is recalculated at once rather than when focus leaves.
    ''' </summary>
    Private Sub ComboCounterAngle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCounterAngle.SelectedIndexChanged

        ComboCounterAngle.Text = Trim(Str(ComboCounterAngle.SelectedItem))
        ComboCounterAngle_Validating(ComboCounterAngle, New System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub ComboCounterAngle_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboCounterAngle.Validating

        ' Anything outside the open range 0 to 180 becomes "118", e.g. 0 or 200. No comma
        ' replacement is done here, so "90,5" parses as 90.
        If Val(ComboCounterAngle.Text) <= 0 Then
            ComboCounterAngle.Text = "118"
        ElseIf Val(ComboCounterAngle.Text) >= 180 Then
            ComboCounterAngle.Text = "118"
        End If

        ' Only countersink holes are recalculated: CalcCounterDiam runs when ToggleSetC is both
        ' enabled and checked, and CalcCounterDepth runs in every other case, including a disabled
        ' toggle.
        If OptHoleCSink.Checked Then
            If ToggleSetC.Enabled Then
                If ToggleSetC.Checked Then
                    CalcCounterDiam()
                Else
                    CalcCounterDepth()
                End If
            Else
                CalcCounterDepth()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The callout is rebuilt on every keystroke while ToggleCallout is checked.
    ''' </summary>
    Private Sub txtThreadDepth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtThreadDepth.TextChanged
        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    Private Sub txtThreadDepth_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtThreadDepth.Validating

        ' For counter-type holes, a thread depth not beyond the counter depth is replaced by the
        ' full length: counter depth 5, thread depth 4 and length 20 give 20. The Double is
        ' converted implicitly to text.
        If OptHoleCBore.Checked Or OptHoleCSink.Checked Or OptHoleCDrill.Checked Then
            If Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboCounterDepth.Text.Replace(",", ".")) Then
                txtThreadDepth.Text = Val(ComboLength.Text.Replace(",", "."))
            End If
        End If

        ' A thread depth beyond the length is capped by copying the length text, e.g. 25 with
        ' length 20 becomes "20". Setting the text raises TextChanged, which rebuilds the callout
        ' in that case too.
        If Val(txtThreadDepth.Text.Replace(",", ".")) <= Val(ComboLength.Text.Replace(",", ".")) Then
            If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
        Else
            txtThreadDepth.Text = ComboLength.Text
        End If

    End Sub

    Private Sub txtPitch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPitch.TextChanged
        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    Private Sub txtPitch_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPitch.Validating
        Dim dblValue As Double
        ' Empty text only sets the error marker and disables the buttons, whereas a numeric value
        ' of zero or less also shows a message box. A valid pitch clears the error and refreshes
        ' the callout.
        If txtPitch.Text <> "" Then
            dblValue = Val(txtPitch.Text.Replace(",", "."))
            If dblValue <= 0 Then
                MessageBox.Show(My.Resources.MSG_ValueMustBeGreatherThanZero, "IPROHoles", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
                ErrorProvider.SetError(txtPitch, My.Resources.MSG_ValueMustBeGreatherThanZero)
                btnApply.Enabled = False
                btnOk.Enabled = False
            Else
                ErrorProvider.SetError(txtPitch, "")
                btnApply.Enabled = True
                btnOk.Enabled = True
                If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
            End If
        Else
            StatusLabel.Text = My.Resources.MSG_ValueMustBeGreatherThanZero
            ErrorProvider.SetError(txtPitch, My.Resources.MSG_ValueMustBeGreatherThanZero)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim lic As New IPROMain.IPROLic(m_cIZBaseApp)
        ' The version string is built from the major, minor and revision numbers; the build number
        ' is left out.
        lic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        lic = Nothing
    End Sub

    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click

        ' Gives focus to the main IronCAD window via its handle and posts a WM_KEYDOWN with key
        ' code 121 to it.
        Dim hh As Integer = m_objShapeHole.application.HWND
        apiSetFocus(hh)
        apiPostMessage(hh, WM_KEYDOWN, 121, vbNullString)

    End Sub

    ''' <summary>
    ''' Set by btnApply_Click and read by btnOk_Click to decide whether the form may close.
    ''' </summary>
    Private m_bApplyFailed As Boolean

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        m_bApplyFailed = False
        ' Kept so m_objShapeHole can be restored both after the loop and in the Catch block.
        Dim holeObj = m_objShapeHole

        Try

            ' ApplyChanges works only on m_objShapeHole, so each selected hole is swapped into
            ' that field in turn. Without a visible tree or any selection, only the current hole
            ' is changed.
            If PanelTreeView.Visible AndAlso Not IsNothing(Me.TreeViewHoles.SelectedNodes) Then
                Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode

                If Me.TreeViewHoles.SelectedNodes.Count > 0 Then
                    For i = 0 To Me.TreeViewHoles.SelectedNodes.Count - 1
                        'applica a tutti gli elementi selezionati
                        node = Me.TreeViewHoles.SelectedNodes(i)
                        ' The tree node index is used directly as the index into m_HoleArrList, so
                        ' the list order must match the node order. Empty entries are skipped.
                        Dim test = m_HoleArrList(node.Index)
                        If Not test Is Nothing Then
                            m_objShapeHole = test
                            ApplyChanges()
                        End If
                    Next
                Else
                    ApplyChanges()
                End If
            Else
                ApplyChanges()
            End If

            'ripristina l'oggetto
            m_objShapeHole = holeObj

            'aggiorna la treeview
            m_bOnInit = True
            ' m_bOnInit is True only for the duration of this rebuild.
            populateTreeViewHoles()
            m_bOnInit = False

            'salva le modifiche apportate al file
            saveSettings()


        Catch ex As Exception
            ' On any exception the tree is not refreshed and settings are not saved. The failure
            ' flag keeps the form open when the OK button started the apply.
            m_objShapeHole = holeObj
            m_bApplyFailed = True
            MessageBox.Show(ex.Message, "IPROHoles", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try


    End Sub

    ''' <summary>
    ''' Does nothing when m_objShapeHole is Nothing. UpdateHole writes the dialog values to the
    ''' shape first; only after that, and only with the drill-parts toggle on, is the hole split
    ''' into several parts.
    ''' </summary>
    Private Sub ApplyChanges()

        If Not m_objShapeHole Is Nothing Then

            Dim DrillParts As Integer
            UpdateHole()

            m_bOnEdit = True

            ' The combo index is used only for through holes with an index above 0; every other
            ' case passes 100. For example, index 3 on a through hole gives 3, and on a blind hole
            ' gives 100.
            If ComboDrillParts.SelectedIndex > 0 And ToggleThrough.Checked Then
                DrillParts = ComboDrillParts.SelectedIndex
            Else
                DrillParts = 100
            End If

            If ToggleDrillParts.Checked Then

                Utils.ResetInteractor(m_objShapeHole.page)

                Dim diam As Double
                Dim name As String
                Dim Len As Double
                Dim start As Double

                ' A gas hole takes its diameter from the gas table and its name from the gas size;
                ' a standard hole parses the diameter text and passes an empty name.
                If ToggleGas.Checked Then
                    diam = DataUtils.getDiametroGasValue(comboGasDim.SelectedItem.ToString, ComboUOM.SelectedIndex)
                    name = comboGasDim.SelectedItem.ToString
                Else
                    diam = Val(ComboSTDDim.Text.Replace(",", "."))
                    name = ""
                End If

                ' The total length depends on the hole type: simple uses the length; counterbore
                ' adds the counter depth; countersink adds the cone depth; counterdrill adds both.
                If OptHoleSimple.Checked Then
                    Len = Val(ComboLength.Text.Replace(",", "."))
                ElseIf OptHoleCBore.Checked Then
                    Len = Val(ComboLength.Text.Replace(",", ".")) + Val(ComboCounterDepth.Text.Replace(",", "."))
                ElseIf OptHoleCSink.Checked Then
                    ' start is the half-width at which the cone meets the hole. With tolerance,
                    ' diameter 10 and tolerance 0.2 give 4.9; on the threaded tab, diameter 10 and
                    ' pitch 1.5 give 4.25.
                    If TabType.SelectedIndex = 0 Then
                        If ToggleToll.Checked Then
                            start = (diam - DataUtils.getTollValue(diam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2
                        Else
                            start = diam / 2
                        End If
                    Else
                        start = (diam - Val(txtPitch.Text.Replace(",", "."))) / 2
                    End If

                    Dim dblProf As Double
                    ' The cone depth is added to the length. For example, counter diameter 10,
                    ' start 2.5 and angle 90 give (5 - 2.5) / tan(45°) = 2.5, so a length of 20
                    ' becomes 22.5.
                    dblProf = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2 - start) / Tan(PI / 180 * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)
                    Len = Val(ComboLength.Text.Replace(",", ".")) + dblProf
                ElseIf OptHoleCDrill.Checked Then

                    If TabType.SelectedIndex = 0 Then
                        If ToggleToll.Checked Then
                            start = (diam - DataUtils.getTollValue(diam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)) / 2
                        Else
                            start = diam / 2
                        End If
                    Else
                        start = (diam - Val(txtPitch.Text.Replace(",", "."))) / 2
                    End If

                    Dim dblProf As Double
                    ' For example, counter diameter 12, start 4.25 and angle 90 give (6 - 4.25) /
                    ' tan(45°) = 1.75; with length 20 and counter depth 3, Len is 24.75.
                    dblProf = (Val(ComboCounterDiameter.Text.Replace(",", ".")) / 2 - start) / Tan(PI / 180 * Val(ComboCounterAngle.Text.Replace(",", ".")) / 2)
                    Len = Val(ComboLength.Text.Replace(",", ".")) + dblProf + Val(ComboCounterDepth.Text.Replace(",", "."))
                End If


                Dim thread As Double
                ' The same argument carries the pitch on the threaded tab and the tolerance value
                ' otherwise; the preceding Boolean argument tells which one it is.
                If TabType.SelectedIndex = 1 Then
                    thread = Val(txtPitch.Text.Replace(",", "."))
                Else
                    thread = DataUtils.getTollValue(diam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                End If

                ' The bottom angle and the threads-per-inch item are parsed without comma
                ' replacement, and CInt rounds them to whole numbers.
                MultiHoles.generateMultiHoles(m_cICParentMatrix, m_objShapeHole, DrillParts, diam, Len, ToggleThrough.Checked, name, TabType.SelectedIndex <> 0, thread, _
                                              ComboToll.SelectedIndex, CInt(Val(ComboBottomAngle.Text)), txtCallout.Text, ComboUOM.SelectedIndex, CInt(Val(ComboPitch.SelectedItem)))

                Dim o = m_objShapeHole.Links
                ' Links is iterated from 1 to Count, so each linked shape receives the same
                ' multi-part generation as the main hole.
                For i As Integer = 1 To o.Count
                    MultiHoles.generateMultiHoles(m_cICParentMatrix, o.Item(i), DrillParts, diam, Len, ToggleThrough.Checked, name, TabType.SelectedIndex <> 0, thread, _
                                                  ComboToll.SelectedIndex, CInt(Val(ComboBottomAngle.Text)), txtCallout.Text, ComboUOM.SelectedIndex, CInt(Val(ComboPitch.SelectedItem)))
                Next
                ' Clearing the toggle here means that, when btnApply_Click loops over several
                ' selected holes, only the first one passes through this branch; the drill-parts
                ' controls stay hidden afterwards.
                ToggleDrillParts.Checked = False
                lblDrillParts.Visible = False
                ToggleDrillParts.Visible = False
                ComboDrillParts.Visible = False

            End If

        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' The form closes only when applying succeeds; btnApply_Click catches its own
        ' exceptions and reports them.
        btnApply_Click(btnApply, New System.EventArgs)
        If Not m_bApplyFailed Then Me.Close()

    End Sub

    Private Sub updateDialogSize()
        ' The four branches cover the simple or counter hole on tab 0 or 1. Groups are stacked 5
        ' pixels apart below GroupData. With any other tab index, only the tree panel is resized.
        If OptHoleSimple.Checked And TabType.SelectedIndex = 0 Then
            Me.Height = GroupData.Top + GroupData.Height + StatusStrip.Height + 30
        ElseIf Not OptHoleSimple.Checked And TabType.SelectedIndex = 0 Then
            GroupCounter.Visible = True
            Me.Height = GroupData.Top + GroupData.Height + GroupCounter.Height + StatusStrip.Height + 30
            GroupCounter.Top = GroupData.Top + GroupData.Height + 5
            GroupCounter.BringToFront()
        ElseIf OptHoleSimple.Checked And TabType.SelectedIndex = 1 Then
            GroupCounter.Visible = False
            Me.Height = GroupData.Top + GroupData.Height + GroupThread.Height + StatusStrip.Height + 30
            GroupThread.Top = GroupData.Top + GroupData.Height + 5
            GroupThread.BringToFront()
        ElseIf Not OptHoleSimple.Checked And TabType.SelectedIndex = 1 Then
            GroupCounter.Visible = True
            Me.Height = GroupData.Top + GroupData.Height + GroupThread.Height + GroupCounter.Height + StatusStrip.Height + 40
            GroupCounter.Top = GroupData.Top + GroupData.Height + 5
            GroupThread.Top = GroupCounter.Top + GroupCounter.Height + 5
        End If
        PanelTreeView.Height = Me.Height - StatusStrip.Height - 30
    End Sub

    Private Sub UpdateDialogIcons()

        Dim idx As Integer

        ' Tab 0 uses icons 0 to 2 and the threaded tab uses 3 to 5, and through overrides the
        ' bottom check. For example, threaded, not flat and through gives 4. All four type options
        ' show the same index.
        If TabType.SelectedIndex = 0 Then
            idx = 0
            If Not ToggleBottomFlat.Checked Then idx = 2
            If ToggleThrough.Checked Then idx = 1
        Else
            idx = 3
            If Not ToggleBottomFlat.Checked Then idx = 5
            If ToggleThrough.Checked Then idx = 4
        End If

        OptHoleSimple.ImageIndex = idx
        OptHoleCBore.ImageIndex = idx
        OptHoleCSink.ImageIndex = idx
        OptHoleCDrill.ImageIndex = idx

    End Sub

    ''' <summary>
    ''' costruisce la calloutString a partire dagli elementi attivi nel ribbon
    ''' </summary>
    Private Function elaborateCalloutString() As String

        ' Metric holes start with "M" and the standard diameter, or "G" and the gas size; imperial
        ' holes get neither. Optional segments follow in a fixed order: pitch, td, L, d1, c. For
        ' example, metric "10,0", pitch "1,5" and length "20" with pitch and L on give "M10 x 1,5
        ' x L 20". Counter segments also need their toggle to be enabled.
        Dim TextH As String = ""
        Dim Text1 As String = ""
        Dim Text2 As String = ""
        Dim Text3 As String = ""
        Dim Text4 As String = ""
        Dim Text5 As String = ""
        Dim Text6 As String = ""

        If ComboUOM.SelectedIndex = 0 Then
            If Not ToggleGas.Checked Then
                Text1 = getStringValue(ComboSTDDim.Text)
                Text2 = "M"
            Else
                If comboGasDim.SelectedIndex >= 0 Then
                    Text1 = comboGasDim.SelectedItem
                Else
                    Text1 = comboGasDim.Text
                End If
                Text2 = "G"
            End If
        Else
            Text2 = ""
        End If


        If ToggleCalloutH.Checked Then TextH = " x L " & getStringValue(ComboLength.Text)
        If toggleCalloutP.Checked And toggleCalloutP.Checked Then Text3 = " x " & getStringValue(txtPitch.Text)
        If ToggleCalloutTD.Checked Then Text4 = " x td " & getStringValue(txtThreadDepth.Text)
        If ToggleCalloutC.Checked And ToggleCalloutC.Enabled Then Text5 = " x c " & getStringValue(ComboCounterDepth.Text)
        If ToggleCalloutD1.Checked And ToggleCalloutD1.Enabled Then Text6 = " x d1 " & getStringValue(ComboCounterDiameter.Text)

        Return Text2 & Text1 & Text3 & Text4 & TextH & Text6 & Text5

    End Function

    Private Function getStringValue(ByVal strInput As String) As String
        'rimuove i decimali nulli per risparmiare caratteri
        Dim strRet As String
        strRet = strInput
        ' A comma is searched for before a dot, and only that first separator is checked. The
        ' decimals are dropped only when they parse to zero: "12,00" becomes "12", and "12,50"
        ' stays unchanged.
        Dim c As Integer = InStr(1, strInput, ",")
        If c = 0 Then
            c = InStr(1, strInput, ".")
        End If
        If c > 0 Then
            If Val(Mid(strInput, c + 1)) = 0 Then
                strRet = Mid(strInput, 1, c - 1)
            End If
        End If
        Return strRet
    End Function

    Private Sub UpdateHole()

        ' Either flag suppresses every shape update. If no hole-type option is checked, nothing is
        ' written.
        If m_bDontUpdateHole Then Exit Sub
        If m_bOnStartup Then Exit Sub

        If OptHoleSimple.Checked Then
            updateHoleSimple()
        ElseIf OptHoleCBore.Checked Then
            updateHoleCBore()
        ElseIf OptHoleCSink.Checked Then
            updateHoleCSink()
        ElseIf OptHoleCDrill.Checked Then
            updateHoleCDrill()
        End If

    End Sub

    ''' <summary>
    ''' Fills a HoleSimple from the dialog and writes it to m_objShapeHole. For gas holes, the
    ''' threaded tab uses the threaded gas diameter table instead of the plain one.
    ''' </summary>
    Private Sub updateHoleSimple()

        Dim dblDiam As Double
        Dim strKey As String = ""
        Dim oHole As New HoleSimple

        If ToggleGas.Checked Then
            strKey = comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblDiam = DataUtils.getDiametroGasValue(strKey, ComboUOM.SelectedIndex)
            Else
                dblDiam = DataUtils.getDiametroFilettatoGasValue(strKey, ComboUOM.SelectedIndex)
            End If
            oHole.Code = strKey
        Else
            dblDiam = Val(ComboSTDDim.Text.Replace(",", "."))
            oHole.Code = ComboSTDDim.Text
        End If

        If ComboUOM.SelectedIndex = 0 Then
            oHole.IsImperial = False
        Else
            oHole.IsImperial = True
        End If
        oHole.CalloutC = ToggleCalloutC.Checked
        oHole.CalloutD1 = ToggleCalloutD1.Checked
        oHole.CalloutH = ToggleCalloutH.Checked
        oHole.CalloutP = toggleCalloutP.Checked
        oHole.CalloutTD = ToggleCalloutTD.Checked
        oHole.isThrough = ToggleThrough.Checked
        oHole.isTypeGAS = ToggleGas.Checked
        oHole.GASValue = strKey

        oHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then oHole.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))

        If TabType.SelectedIndex = 1 Then

            oHole.isThread = True
            oHole.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
            oHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))
            oHole.isCallout = ToggleCallout.Checked
            If oHole.isCallout Then
                oHole.Callout = txtCallout.Text
            Else
                oHole.Callout = ""
            End If
            oHole.Diameter = dblDiam

            'salva i dati del BASE FORO
            oHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            oHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            oHole.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))
            oHole.ThreadID = ComboPitch.SelectedIndex

            ' A through hole is threaded over its whole depth. A blind hole's thread depth is
            ' capped at the depth and the text box is updated to match; for example, 25 against 20
            ' becomes 20.
            If oHole.isThrough Then
                oHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                oHole.ThreadDepth = oHole.Depth
            Else
                oHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                oHole.Depth = Val(ComboLength.Text.Replace(",", "."))

                If oHole.ThreadDepth > oHole.Depth Then
                    oHole.ThreadDepth = oHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            oHole.isThread = False
            oHole.Diameter = dblDiam
            oHole.Depth = Val(ComboLength.Text.Replace(",", "."))

            oHole.BottomAngle = Val(ComboBottomAngle.Text)

            ' HToll stays 0 without tolerance, and TollID is written only when tolerance is on.
            oHole.HToll = 0
            If ToggleToll.Checked Then
                oHole.HToll = DataUtils.getTollValue(dblDiam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                oHole.TollID = ComboToll.SelectedIndex
            End If
        End If

        ' Drill-parts mode overrides the toggles: the shape is always written as a through hole
        ' with a bottom angle of 0.
        If ToggleDrillParts.Checked Then
            oHole.isThrough = True
            oHole.BottomAngle = 0
        End If

        oHole.UpdateShape(m_objShapeHole)

        oHole = Nothing

    End Sub

#Region "CBORE PROPERTIES"

    ''' <summary>
    ''' Builds a HoleCBore the same way as updateHoleSimple, and also copies the counter diameter
    ''' and counter depth from the dialog before writing the shape.
    ''' </summary>
    Private Sub updateHoleCBore()

        Dim dblDiam As Double
        Dim strKey As String = ""
        Dim oHole As New HoleCBore

        If ToggleGas.Checked Then
            strKey = comboGasDim.SelectedItem
            If TabType.SelectedIndex = 0 Then
                dblDiam = DataUtils.getDiametroGasValue(strKey, ComboUOM.SelectedIndex)
            Else
                dblDiam = DataUtils.getDiametroFilettatoGasValue(strKey, ComboUOM.SelectedIndex)
            End If
            oHole.Code = strKey
        Else
            dblDiam = Val(ComboSTDDim.Text.Replace(",", "."))
            oHole.Code = ComboSTDDim.Text
        End If

        If ComboUOM.SelectedIndex = 0 Then
            oHole.IsImperial = False
        Else
            oHole.IsImperial = True
        End If
        oHole.CalloutC = ToggleCalloutC.Checked
        oHole.CalloutD1 = ToggleCalloutD1.Checked
        oHole.CalloutH = ToggleCalloutH.Checked
        oHole.CalloutP = toggleCalloutP.Checked
        oHole.CalloutTD = ToggleCalloutTD.Checked
        oHole.CounterDiameter = Val(ComboCounterDiameter.Text.Replace(",", "."))
        oHole.CounterDepth = Val(ComboCounterDepth.Text.Replace(",", "."))
        oHole.isThrough = ToggleThrough.Checked
        oHole.isTypeGAS = ToggleGas.Checked
        oHole.GASValue = strKey

        oHole.TaperAngle = 0
        If ToggleApplyTaper.Checked And ComboTaperAngle.Text <> "" Then oHole.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))

        If TabType.SelectedIndex = 1 Then

            oHole.isThread = True
            oHole.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
            oHole.ThreadPerInch = CInt(Val(ComboPitch.SelectedItem))
            oHole.isCallout = ToggleCallout.Checked
            If oHole.isCallout Then
                oHole.Callout = txtCallout.Text
            Else
                oHole.Callout = ""
            End If
            oHole.Diameter = dblDiam

            'salva i dati del BASE FORO
            oHole.Depth = Val(ComboLength.Text.Replace(",", "."))
            oHole.BottomAngle = Val(ComboBottomAngle.Text.Replace(",", "."))
            oHole.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))
            oHole.ThreadID = ComboPitch.SelectedIndex

            If oHole.isThrough Then
                oHole.Depth = Val(ComboLength.Text.Replace(",", "."))
                oHole.ThreadDepth = oHole.Depth
            Else
                oHole.ThreadDepth = Val(txtThreadDepth.Text.Replace(",", "."))
                oHole.Depth = Val(ComboLength.Text.Replace(",", "."))

                If oHole.ThreadDepth > oHole.Depth Then
                    oHole.ThreadDepth = oHole.Depth
                    txtThreadDepth.Text = ComboLength.Text
                End If
            End If
        Else
            oHole.isThread = False
            oHole.Diameter = dblDiam
            oHole.Depth = Val(ComboLength.Text.Replace(",", "."))

            oHole.BottomAngle = Val(ComboBottomAngle.Text)

            oHole.HToll = 0
            If ToggleToll.Checked Then
                oHole.HToll = DataUtils.getTollValue(dblDiam, ComboToll.SelectedIndex, ComboUOM.SelectedIndex)
                oHole.TollID = ComboToll.SelectedIndex
            End If
        End If

        If ToggleDrillParts.Checked Then
            oHole.isThrough = True
            oHole.BottomAngle = 0
        End If

        oHole.UpdateShape(m_objShapeHole)

        oHole = Nothing

    End Sub

#End Region

End Class
