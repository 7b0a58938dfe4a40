' Handles the hole dialog's form events and control events. On load it restores the saved position
' and options, finds the hole's parent part and page in the scene, and fills the combo boxes. It
' then either loads an existing hole for editing or sets up and builds a new one. m_bOnInit and
' m_bOnStartup are raised while controls are filled, so change handlers can tell code-driven
' changes from user ones, and m_bOnEdit chooses between the edit path and the new-hole path
' throughout. Closing deletes a hole still in new-hole mode, while picking or deleting in the tree
' switches the dialog to edit mode.
Imports ICAOCommon
Imports Infragistics.Win.UltraWinTree

Partial Public Class dlgHoles
    Inherits System.Windows.Forms.Form

#Region "LOADER FORM CHIAMATO DA UPDATEDIALOGCONTENT"

    Private Sub dlgHoles_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim objSU As New SceneUtils

        ' The saved string is parsed with Val and compared with zero, so the default "1" or any
        ' other non-zero value turns the toggle on.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-Holes", "Dialog", "TriBall", "1")) <> 0

        ' When nothing is saved, the current Top and Left are used as defaults, so the window
        ' keeps its designer position on first use.
        Me.Top = Val(GetSetting("IronPROXT-Holes", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-Holes", "Dialog", "Left", CStr(Me.Left)))

        'Fix the dialog within the screen
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        ' A window past the right or bottom edge goes to half the screen size; for example, a
        ' saved Left of 2500 on a 1920-wide screen becomes 960.
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        ' A window left of or above the screen origin is snapped back to the origin.
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' Any failure while finding the scene objects is swallowed, so the controls below are
        ' still filled even if the part, page or part length were not set.
        Try
            ' The hole is looked up among the active page's child shapes to get its tree shape;
            ' the parent of that tree shape gives the part being drilled.
            Dim treeHole As Object = Utils.XFormShapeToTreeShape(m_objShapeHole.application.activePage.shape.ChildShapes, m_objShapeHole)

            ' Exit Sub inside the Try leaves the whole load, so without a tree shape no combo is
            ' filled and the init flags are never raised.
            If treeHole Is Nothing Then
                Exit Sub
            End If

            m_objPartToDrill = treeHole.parent.instanceshape
            m_objPage = m_objShapeHole.application.activepage
            ' The dialog precision is kept for rounding; the through-hole handler uses it to round
            ' the part length.
            m_iPrecision = m_objShapeHole.application.DialogPrecision

            'Helper Assembly Offset (only new holes on custom shapes)
            If isAnIronPROCustomSteel(m_objPartToDrill) = True Then
                ' The Z shift is applied only to new holes, so reopening an existing hole for edit
                ' does not move it again. The shift is 0.0001 inch converted to millimetres for
                ' this page.
                If m_bOnEdit = False Then
                    Dim dblZOffset As Double = (New UnitUtils).ConvertUnits(m_objPage, 0.0001, UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_MILLIMETERS)
                    m_objShapeHole.shift(0, 0, dblZOffset)
                End If
            End If

            ' The through-hole height is stored as the part length before ConvertLenPartToUOM
            ' runs; ToggleThrough later reads m_dblLungPartUOM as the length in the dialog's unit.
            m_dblLungPart = GetThroughHoleHeight(m_objShapeHole)

            ConvertLenPartToUOM()

        Catch ex As Exception

        End Try

        ' Both flags are raised before any combo is filled; handlers such as the tree selection
        ' check m_bOnInit and ignore changes made while it is set.
        m_bOnInit = True
        m_bOnStartup = True

        ' The saved unit index is read first because every populate call below takes it; the value
        ' must convert with CInt and be a valid index into ComboUOM.
        ComboUOM.SelectedIndex = CInt(GetSetting("IronPROXT-Holes", "Holes", "UOM", "0"))


        'Populate the diameter combobox
        DataUtils.populateDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)
        'Populate the Length combobox
        DataUtils.populateLenghtCombo(ComboLength, ComboUOM.SelectedIndex)
        'Populate the gas diameter combobox
        DataUtils.populateDiameterGas(comboGasDim, ComboUOM.SelectedIndex)
        'Populate the D1 (Counter Diameter) combobox
        DataUtils.populateCBoreDiam(ComboCounterDiameter, ComboUOM.SelectedIndex)
        'Populate the C (Counter Depth) combobox
        DataUtils.populateCBoreLen(ComboCounterDepth, ComboUOM.SelectedIndex)
        'Populate the B (Counter Angle) combobox
        DataUtils.populateCounterAngle(ComboCounterAngle)
        'Populate the Settings
        DataUtils.populateComboSettings(ComboSettings, ComboUOM.SelectedIndex)

        ' Drill Options using arrays
        ComboDrillParts.Items.Add(My.Resources.Resources.MSG_AllParts)
        ' Entries 1 to 10 follow the all-parts entry at index 0, which is selected further down;
        ' Str gives each number a leading space.
        For i = 1 To 10
            ComboDrillParts.Items.Add(Str(i))
        Next
        ComboPitch.Items.Clear()
        ComboPitch.Items.Add(My.Resources.Resources.MSG_FinePitch)
        ComboPitch.Items.Add(My.Resources.Resources.MSG_ThickPitch)
        ' Defaults: the second bottom-angle entry and the first taper-angle entry.
        ComboBottomAngle.SelectedIndex = 1
        ComboTaperAngle.SelectedIndex = 0

        ' Combobox Toll
        DataUtils.getTollLabels(ComboToll, ComboUOM.SelectedIndex)
        ' The tolerance list may come back empty, so the first label is selected only when one
        ' exists.
        If ComboToll.Items.Count > 0 Then ComboToll.SelectedIndex = 0

        ComboCounterAngle.SelectedIndex = 0

        ComboDrillParts.SelectedIndex = 0

        'Populate TreeView
        populateTreeViewHoles()

        If m_bOnEdit Then

            'Get Type of Hole
            Dim intHoleType As Integer = GetHoleType(m_objShapeHole)


            ' m_bOnInit is already True here. It stays raised while the init routine writes the
            ' hole's values into the controls and is lowered only after the real-diameter label is
            ' updated.
            m_bOnInit = True
            ' Type codes 1 to 4 each lead to one init routine; any other value leaves the controls
            ' at the defaults set above.
            Select Case intHoleType
                Case 1
                    initEditHoleSimple()
                Case 2
                    initEditHoleCBore()
                Case 3
                    initEditHoleCsink()
                Case 4
                    initEditHoleCDrill()
            End Select

            updateDialogSize()
            ' Drill-parts controls are hidden when editing, so an existing hole is never offered
            ' the option.
            ToggleDrillParts.Visible = False
            ComboDrillParts.Visible = False
            lblDrillParts.Visible = False

            'Reset Errors
            ErrCBore.SetError(ComboCounterDiameter, "")
            ErrCBore.SetError(ComboCounterDepth, "")
            ErrCBore.SetError(ComboCounterAngle, "")

            UpdateLabelRealDiameter()
            m_bOnInit = False

        Else
            ' For a new hole m_bOnInit is lowered before the settings are read, so the handlers
            ' called below run their normal logic.
            m_bOnInit = False
            getSettings()
            ' Index 1 is the second of the two pitch entries added above.
            ComboPitch.SelectedIndex = 1
            toggleCalloutP.Checked = False
            toggleCalloutP.Enabled = False

            ' Handlers are called directly with Nothing arguments to bring the dependent controls
            ' in line with the values just set.
            ToggleCallout_CheckedChanged(Nothing, Nothing)

            ' For unit index 1 the pitch box shows 1 divided by the selected pitch, rounded to
            ' four places; for example, a value of 20 gives 0.05. The Try swallows any conversion
            ' failure.
            If ComboUOM.SelectedIndex = 1 Then
                Try
                    txtPitch.Text = Math.Round(1 / Val(ComboPitch.SelectedItem), 4)
                Catch ex As Exception
                End Try
            End If

            ' Called with Nothing as sender, no sender branch matches, so only the dialog size
            ' and, for unit 1, the error clearing run.
            OptHoleType_CheckedChanged(Nothing, Nothing)
            ' On the new-hole path m_bOnStartup is lowered just before UpdateHole, then the hole
            ' is selected in the scene.
            m_bOnStartup = False
            UpdateHole()
            SelectShapeInScene(m_objShapeHole)

        End If

        ' Lowered again here so both paths end the load with the flag off.
        m_bOnStartup = False

        objSU = Nothing

        ' With an expired license the settings group is replaced by the notice panel, and the
        ' big-dialog and TriBall buttons are disabled. The "%s" placeholder in the notice is
        ' filled with an application name chosen by IsICMechanical.
        If m_bLicenseExpired Then
            GroupSettings.Visible = False
            PanelLicExpired.Left = 0
            PanelLicExpired.Visible = True
            btnBigDialog.Enabled = False
            btnTriBall.Enabled = False
            Dim icName As String = "IronPROXT"
            If IsICMechanical() Then
                icName = "IronCAD-Mechanical"
            End If
            lblLicExpired.Text = lblLicExpired.Text.Replace("%s", icName)
        Else
            ' With a valid license a new hole starts by running the TriBall button's handler.
            If Not m_bOnEdit Then btnTriBall_Click(Nothing, Nothing)
        End If

        StatusLabel.Text = ""
    End Sub

#End Region

#Region "CHIUDE IL FORM"

    'Release the Hole shape selected previoulsly
    Private Sub dlgHoles_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' No hole is held, so there is nothing to release.
        If m_objShapeHole Is Nothing Then
            Exit Sub
        Else
            ' The page is read first because the hole may be deleted and set to Nothing below, and
            ' the page is still needed to reset the interactor and reach the application window.
            Dim objPage As Object = m_objShapeHole.page

            ' A hole still in new-hole mode is suppressed and then deleted on close; holes opened
            ' or picked for editing stay in the scene.
            If m_bOnEdit = False Then

                If Not m_objShapeHole Is Nothing Then
                    Try
                        Dim objSU As New SceneUtils
                        m_objShapeHole.suppressed = True
                        objSU.DeleteShape(m_objShapeHole)
                        m_objShapeHole = Nothing
                        objSU = Nothing
                        ResetInteractor(objPage)
                    Catch ex As Exception

                    End Try

                End If

            End If

            ' Focus returns to the application window given by the page's HWND. The interactor is
            ' reset here only when the TriBall toggle is off.
            Try
                Dim m_lapihWnd As Integer = objPage.application.HWND
                apiSetFocus(m_lapihWnd)
                If ToggleTriBall.Checked = False Then
                    ResetInteractor(objPage)
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

#End Region

#Region "EVENTO DI ATTIVAZIONE DELLA DIALOG"

    Private Sub dlgHoles_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' The hole and the page must both be set before anything is done on activation.
        If m_objShapeHole Is Nothing Then Exit Sub
        If m_objPage Is Nothing Then Exit Sub
        If True Then Exit Sub 'Non rimuovere
        Try

            'Procedura per mostrare le modifiche in vista 3d
            If m_bOnEdit Then

                If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
                    Try

                        Dim objPart As Object = m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Item(1)

                        Dim objHole As Object = objPart.InstanceShape

                        If objHole Is m_objShapeHole Then Exit Sub

                        If (isAnIronPROHole(objHole)) Then

                            ' aggiorna il riferimento a m_objShapeHole
                            m_objShapeHole = objHole
                            m_objPartToDrill = objPart.parent.instanceshape
                            m_objPage = m_objShapeHole.application.activepage
                            m_iPrecision = m_objShapeHole.application.DialogPrecision
                            m_dblLungPart = GetThroughHoleHeight(m_objShapeHole)
                            ConvertLenPartToUOM()
                            populateTreeViewHoles()

                            Dim intHoleType As Integer = GetHoleType(m_objShapeHole)
                            Select Case intHoleType
                                Case 1
                                    initEditHoleSimple()
                                Case 2
                                    initEditHoleCBore()
                                Case 3
                                    initEditHoleCsink()
                                Case 4
                                    initEditHoleCDrill()
                            End Select

                        Else
                            Try

                                objHole.Page.ClearSelectedItems()

                                '' === RIABILITA L'OGGETTO HOLE PRECEDENTEMENTE SELEZIONATO =========================
                                SelectShapeInScene(m_objShapeHole)
                                populateTreeViewHoles()
                            Catch ex As Exception
                                Me.Close()
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        SelectShapeInScene(m_objShapeHole)
                        populateTreeViewHoles()
                    Catch ex As Exception
                        Me.Close()
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dlgHoles_MouseEnter(sender As Object, e As EventArgs) Handles btnApply.MouseEnter, btnOk.MouseEnter, Me.MouseEnter

        ' Same guards as on activation: the hole and the page must both be set.
        If m_objShapeHole Is Nothing Then Exit Sub
        If m_objPage Is Nothing Then Exit Sub

        Try
            ' When editing, hovering the dialog or the Apply or OK button reselects the hole if
            ' nothing is selected in the scene, so the edited shape stays selected.
            If m_bOnEdit Then
                If Not m_objShapeHole Is Nothing Then
                    If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count = 0 Then
                        SelectShapeInScene(m_objShapeHole)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "IMPOSTO IL TRIBALL"

    Private Sub ToggleTriBall_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTriBall.CheckedChanged
        ' The toggle state is saved on every change and read back by the load.
        SaveSetting("IronPROXT-Holes", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

#End Region

#Region "SELEZIONARE HOLE TRAMITE CAMBIO DI STATO SULLA TREEVIEW"

    Private Sub TreeViewHoles_AfterSelect(sender As Object, e As SelectEventArgs) Handles TreeViewHoles.AfterSelect

        ' Selections made while m_bOnInit is raised are ignored; otherwise the chosen node's hole
        ' is selected and the dialog moves to edit mode.
        If Not m_bOnInit Then

            If e.NewSelections.Count > 0 Then
                SelectHoleUsingNode()
                m_bOnEdit = True

            End If

        End If

    End Sub

#End Region

#Region "DELETE HOLE"

    ' === DELETE TOOL ARCHIVE ==============================================
    Private Sub TreeViewHoles_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeViewHoles.KeyDown

        Dim objSU As New SceneUtils
        ' Delete or Backspace removes the current hole only while the tree has more than one node,
        ' so the last node can't be removed this way. After the tree is rebuilt, its last node is
        ' selected and, outside initialisation, loaded for editing.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
            If TreeViewHoles.Nodes.Count > 1 Then
                objSU.DeleteShape(m_objShapeHole)
                populateTreeViewHoles()
                If TreeViewHoles.Nodes.Count > 0 Then
                    TreeViewHoles.Nodes(TreeViewHoles.Nodes.Count - 1).Selected = True
                    If Not m_bOnInit Then
                        SelectHoleUsingNode()
                        m_bOnEdit = True
                    End If
                End If
            End If
        End If
        objSU = Nothing
    End Sub
#End Region

#Region "DIMENSIONE DELLA FINESTRA"


    ' === BIG DIALOG ======================================================
    Private Sub btnBigDialog_Click(sender As Object, e As EventArgs) Handles btnBigDialog.Click
        ' The tree panel sits at the left and is as tall as the form minus the status strip and a
        ' 30-pixel margin; the tree fills the panel below its own top offset. For example, a
        ' 600-high form with a 22-high strip gives a 548-high panel.
        PanelTreeView.Location = New Point(0, 0)
        PanelTreeView.Height = Me.Height - StatusStrip.Height - 30
        TreeViewHoles.Height = (PanelTreeView.Height - TreeViewHoles.Location.Y)

        ' The hole panel starts 5 pixels right of the tree panel, and the form width is both panel
        ' widths plus that 5-pixel gap.
        PanelHole.Location = New Point(PanelTreeView.Size.Width + 5, 0)
        PanelTreeView.Visible = True

        Me.Width = PanelTreeView.Size.Width + PanelHole.Size.Width + 5
        btnBigDialog.Visible = False
    End Sub

    ' === REDOUCE DIALOG ===================================================
    Private Sub btnReduceDialog_Click(sender As Object, e As EventArgs) Handles btnReduceDialog.Click
        ' Hiding the tree moves the hole panel to the origin and shrinks the form to fit it. The
        ' scene selection is then cleared and the current hole selected again.
        PanelTreeView.Visible = False

        PanelHole.Location = New Point(0, 0)
        Me.Width = PanelHole.Size.Width + 5

        btnBigDialog.Visible = True
        m_objShapeHole.Page.ClearSelectedItems()
        SelectShapeInScene(m_objShapeHole)
    End Sub

    ' === RESIZE DIALOG ===================================================
    ' Click Over the tabs 
    Private Sub ClickOnTypeTab(sender As Object, e As EventArgs) Handles TabType.SelectedIndexChanged
        UpdateDialogIcons() : updateDialogSize()
        ' m_bOnInit is raised while the lists are refilled, so other handlers treat the changes as
        ' code-driven; it is lowered at the end.
        m_bOnInit = True
        ' Tab 0 uses the plain diameter lists and the label d; any other tab uses the thread
        ' lists, the label M and the pitch combo.
        If TabType.SelectedIndex = 0 Then
            ComboPitch.Visible = False
            If ToggleToll.Checked Then ComboToll.Visible = True
            lblDiam.Text = "d"
            ' The typed diameter is read before the combo is refilled and written back afterwards,
            ' so the user's value survives the repopulation. Commas become points because Val
            ' reads only a point as the decimal separator; "8,5" is kept as 8.5.
            Dim diameter As Double = Val(ComboSTDDim.Text.Replace(",", "."))

            DataUtils.populateDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)
            'Populate the diameter combobox
            DataUtils.populateDiameterGas(comboGasDim, ComboUOM.SelectedIndex)

            ComboSTDDim.Text = Trim(Str(diameter))
            ToggleGas_CheckedChanged(ToggleGas, New System.EventArgs)

            If ComboUOM.SelectedIndex = 0 Then
                ToggleLoadStandardAuto.Visible = True
            Else
                ToggleLoadStandardAuto.Visible = False
            End If
        Else
            ComboPitch.Visible = True
            ComboToll.Visible = False
            lblDiam.Text = "M"
            Dim diameterMetric As Double = Val(ComboSTDDim.Text.Replace(",", "."))

            DataUtils.populateThreadDiameterCombo(ComboSTDDim, ComboUOM.SelectedIndex)
            'Populate the diameter combobox
            DataUtils.populateThreadDiameterGas(comboGasDim, ComboUOM.SelectedIndex)

            ComboSTDDim.Text = Trim(Str(diameterMetric))

            ' In unit 0 the thread depth copies the length, and the pitch comes from a lookup by
            ' diameter and pitch index. In unit 1 the pitch is 1 over the selected pitch and the
            ' threads-per-inch label is shown.
            If ComboUOM.SelectedIndex = 0 Then
                txtThreadDepth.Text = ComboLength.Text.Replace(",", ".")
                txtPitch.Text = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), ComboPitch.SelectedIndex)
                ToggleGas_CheckedChanged(ToggleGas, New System.EventArgs)
                ToggleLoadStandardAuto.Visible = True
                lblThreadPerInch.Visible = False
            Else
                lblThreadPerInch.Visible = True

                Try
                    txtPitch.Text = Math.Round(1 / Val(ComboPitch.SelectedItem), 4)
                Catch ex As Exception
                End Try
            End If

        End If
        UpdateLabelRealDiameter()
        m_bOnInit = False
    End Sub


#End Region

#Region "DIALOG PER TIPO DI FORO"

    Private Sub OptHoleType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptHoleSimple.CheckedChanged, OptHoleCDrill.CheckedChanged, OptHoleCSink.CheckedChanged, OptHoleCBore.CheckedChanged

        updateDialogSize()

        ' Only the sender decides the layout, so a call with Nothing, as from the load, skips
        ' every branch below.
        If sender Is OptHoleCBore Then
            PicCountertPreview.Image = ImageListHead.Images(0)

            lblCounterAngle.Enabled = False
            lblB.Enabled = False
            ComboCounterAngle.Enabled = False

            ToggleSetC.Visible = False
            lblCouterDiam.Enabled = True
            lblD1.Enabled = True
            ComboCounterDiameter.Enabled = True

            ComboCounterDepth.Enabled = True

        ElseIf sender Is OptHoleCSink Then            ' === Viene selezionato il tipo di foro con lo smusso ====================

            ' For a countersink, the ToggleSetC handler decides the state of the depth and
            ' diameter controls, so it is called after the angle controls are enabled.
            ToggleSetC.Visible = True

            lblCounterAngle.Enabled = True
            lblB.Enabled = True
            ComboCounterAngle.Enabled = True

            ToggleSetC_CheckedChanged(ToggleSetC, New System.EventArgs)

        ElseIf sender Is OptHoleCDrill Then

            ToggleSetC.Visible = False
            lblCounterAngle.Enabled = True
            lblB.Enabled = True
            ComboCounterAngle.Enabled = True

            lblD1.Enabled = True
            lblCouterDiam.Enabled = True
            ComboCounterDiameter.Enabled = True

            ComboCounterDepth.Enabled = True
            lblC.Enabled = True
            lblCounterDepth.Enabled = True
            PicCountertPreview.Image = ImageListHead.Images(1)

        End If

        ' For unit index 1, any error marks on the counter fields are cleared after every type
        ' change.
        If ComboUOM.SelectedIndex = 1 Then
            ErrCBore.SetError(ComboCounterDiameter, "")
            ErrCBore.SetError(ComboCounterDepth, "")
            ErrCBore.SetError(ComboCounterAngle, "")
        End If

    End Sub

#End Region

#Region "Cambia stato del foro attraversa il pezzo"

    Private Sub ToggleThrough_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleThrough.CheckedChanged

        UpdateDialogIcons()

        ' A through hole forces a flat bottom and disables the bottom angle. The length is set to
        ' the part length, rounded to the dialog precision with a point as separator, and copied
        ' into the thread depth; both fields are then locked, and drill-parts is reset and shown.
        If ToggleThrough.Checked = True Then
            ErrorProvider.SetError(ComboLength, "")
            ToggleBottomFlat.Checked = True
            ToggleBottomFlat.Enabled = False
            ComboBottomAngle.Enabled = False
            ToggleDrillParts.Checked = False
            ComboDrillParts.Visible = True
            ToggleDrillParts.Enabled = True
            lblDrillParts.Visible = True
            lblThreadDepth.Enabled = False
            lblTD.Enabled = False
            txtThreadDepth.Enabled = False
            ComboLength.Text = Math.Round(m_dblLungPartUOM, m_iPrecision).ToString().Replace(",", ".")
            txtThreadDepth.Text = ComboLength.Text
            ComboLength.Enabled = False
        Else
            ToggleBottomFlat.Enabled = True
            ComboBottomAngle.Enabled = True
            ComboLength.Enabled = True
            ComboDrillParts.Visible = False
            lblDrillParts.Visible = False

            ' With through off, drill-parts is enabled when the length exceeds the part length by
            ' more than the converted 0.5, or equals it exactly with a non-zero bottom angle. For
            ' example, a length of 20 on a 19 part gives 1, which passes if ConvertValToUOM(0.5)
            ' returns 0.5. Otherwise its enabled state stays as it was.
            If (Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM) > ConvertValToUOM(0.5) Then
                ToggleDrillParts.Enabled = True
            ElseIf ((Val(ComboLength.Text.Replace(",", ".")) - m_dblLungPartUOM) = 0) And (Val(ComboBottomAngle.Text) > 0) Then
                ToggleDrillParts.Enabled = True
            End If
            ' The thread-depth fields are re-enabled only on tab 1.
            If Me.TabType.SelectedIndex = 1 Then
                lblThreadDepth.Enabled = True
                lblTD.Enabled = True
                txtThreadDepth.Enabled = True
            End If
        End If

    End Sub

#End Region

End Class
