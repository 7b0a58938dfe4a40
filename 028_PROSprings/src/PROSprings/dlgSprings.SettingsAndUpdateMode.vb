' Saves and restores the spring dialog's choices in the per-user Visual Basic registry settings
' under "IronPROXT-Springs", and decides how much of the current spring component must be redone
' when the user applies the dialog. getSettings pushes the stored indices, toggles and part number
' prefix back into the controls, and saveSettings writes them out under the same keys, so the two
' must stay in step key by key. GetUpdateMode compares the dialog with m_cCompression,
' m_cExtension or m_cTorsion, chosen by m_iSpringType, and returns 0, 1 or 2. updateComponent acts
' on that code and then moves m_iSpringType and m_bUpdateComponent to the new state.
Imports SolidEdgeFramework
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IronCAD

Namespace PROSprings
Partial Public Class dlgSprings
    Inherits System.Windows.Forms.Form

#Region " Dialog "

    ''' <summary>
    ''' Restores the last saved dialog choices. Each value comes back as a string and is turned into
    ''' a number with Val, and a key that was never saved yields its default: 0, or 1 for AddToBOM.
    ''' One Try covers every read, so an error on any line ends the load there, and the controls
    ''' after it keep whatever they already held.
    ''' </summary>
    Private Sub getSettings()
        Try
            ' User Settings
            m_iSpringType = Val(GetSetting("IronPROXT-Springs", "Springs", "SpringType", 0))
            ' m_iSpringType keeps the stored type, and GetUpdateMode treats any later difference
            ' between it and the selected tab as a full rebuild.
            TabTypes.Tabs(m_iSpringType).Selected = True
            ' Combo choices are stored as item positions, not as the shown text, so they only come
            ' back right while each combo keeps the same item order.
            ComboTypeCompression.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "CompressionType", 0))
            ComboDirCompression.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "CompressionDir", 0))
            ' The DWIndex and DdIndex keys hold positions in these combos' lists, while
            ' GetUpdateMode compares the numbers written in the same combos' text.
            ComboDWCompression.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "CompressionDWIndex", 0))
            ComboDCompression.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "CompressionDdIndex", 0))
            ComboTypeExtension.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "ExtensionType", 0))
            ComboDirExtension.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "ExtensionDir", 0))
            ComboDWExtension.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "ExtensionDWIndex", 0))
            ComboDExtension.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "ExtensionDdIndex", 0))
            ComboLoopRot.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "ExtensionLoopRot", 0))
            ComboTypeTorsion.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "TorsionType", 0))
            ComboDirTorsion.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "TorsionDir", 0))
            ComboDWTorsion.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "TorsionDWIndex", 0))
            ComboLegRotTorsion.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "TorsionAlfaIndex", 0))
            ' Part Numbers Settings
            TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-Springs", "Springs", "AddPrefix", 0))
            ' saveSettings stores booleans with CInt, so True arrives as "-1"; Val gives -1, which
            ' converts to True, and 0 converts to False. AddToBOM is the only toggle here that
            ' starts checked when nothing has been stored.
            ToggleBOM.Checked = Val(GetSetting("IronPROXT-Springs", "Springs", "AddToBOM", 1))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Springs", "Springs", "PNMode", 0))
            txtBOMPrefix.Text = GetSetting("IronPROXT-Springs", "Springs", "PNPrefix", "")
            ' Unlike the lines above, the setting string is converted straight to Boolean, so the
            ' stored "-1" or "0" has to parse as a number for this assignment to succeed.
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-Springs", "Springs", "PartNameUsingDescr", 0)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the dialog state back under the keys getSettings reads, plus the dialog position and
    ''' unit choice in the "Dialog" section. One Try covers every write, so a failure stops the
    ''' remaining saves without telling the user.
    ''' </summary>
    Private Sub saveSettings()
        Try
            ' User Settings
            SaveSetting("IronPROXT-Springs", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-Springs", "Dialog", "Left", Me.Left)

            SaveSetting("IronPROXT-Springs", "Dialog", "UOM", ComboUOM.SelectedIndex)
            ' A SelectedIndex of -1 means nothing is chosen; these guards skip the write, so an
            ' index stored earlier survives instead of being replaced by -1.
            If TabTypes.SelectedTab.Index >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "SpringType", CStr(TabTypes.SelectedTab.Index))
            End If
            If ComboTypeCompression.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "CompressionType", CStr(ComboTypeCompression.SelectedIndex))
            End If
            If ComboDirCompression.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "CompressionDir", CStr(ComboDirCompression.SelectedIndex))
            End If
            If ComboDWCompression.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "CompressionDWIndex", CStr(ComboDWCompression.SelectedIndex))
            End If
            If ComboDCompression.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "CompressionDdIndex", CStr(ComboDCompression.SelectedIndex))
            End If
            If ComboTypeExtension.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "ExtensionType", CStr(ComboTypeExtension.SelectedIndex))
            End If
            If ComboDirExtension.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "ExtensionDir", CStr(ComboDirExtension.SelectedIndex))
            End If
            If ComboDWExtension.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "ExtensionDWIndex", CStr(ComboDWExtension.SelectedIndex))
            End If
            If ComboDExtension.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "ExtensionDdIndex", CStr(ComboDExtension.SelectedIndex))
            End If
            If ComboLoopRot.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "ExtensionLoopRot", CStr(ComboLoopRot.SelectedIndex))
            End If
            If ComboTypeTorsion.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "TorsionType", CStr(ComboTypeTorsion.SelectedIndex))
            End If
            If ComboDirTorsion.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "TorsionDir", CStr(ComboDirTorsion.SelectedIndex))
            End If
            If ComboDWTorsion.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "TorsionDWIndex", CStr(ComboDWTorsion.SelectedIndex))
            End If
            If ComboLegRotTorsion.SelectedIndex >= 0 Then
                SaveSetting("IronPROXT-Springs", "Springs", "TorsionAlfaIndex", CStr(ComboLegRotTorsion.SelectedIndex))
            End If
            ' Part Numbers Settings
            SaveSetting("IronPROXT-Springs", "Springs", "AddPrefix", CInt(TogglePNPrefix.Checked))
            ' CInt(True) is -1 in Visual Basic, so checked toggles are stored as "-1" and
            ' unchecked ones as "0", the values getSettings reads back.
            SaveSetting("IronPROXT-Springs", "Springs", "AddToBOM", CInt(ToggleBOM.Checked))
            SaveSetting("IronPROXT-Springs", "Springs", "PNMode", CStr(ComboPNMode.SelectedIndex))
            SaveSetting("IronPROXT-Springs", "Springs", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-Springs", "Springs", "PartNameUsingDescr", CInt(TogglePartNameUsingDescr.Checked))
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Update modes "
    ''' <summary>
    ''' Returns 0 when the dialog matches the spring object for the current type, 1 when a build
    ''' setting or dimension differs, and 2 when only properties such as material, part number or
    ''' custom data differ. Checks run in order and stop at the first difference, and every check
    ''' that returns 1 comes before those that return 2, so a change of both kinds yields 1.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' m_bUpdateComponent forces a full rebuild whatever the dialog holds; updateComponent
        ' clears it after acting.
        If m_bUpdateComponent = True Then
            GetUpdateMode = 1
            Exit Function
        End If
        ' Switching to another spring tab always means a rebuild, since the values compared below
        ' belong to the type in m_iSpringType.
        If TabTypes.SelectedTab.Index <> m_iSpringType Then
            GetUpdateMode = 1
            Exit Function
        End If
        ' Only the object for m_iSpringType is compared; a value outside 0 to 2 skips every check
        ' and falls through to 0.
        Select Case m_iSpringType
            Case 0 'compression
                '=========================== Type ========================
                If Not m_cCompression.IDTypeComponent = ComboTypeCompression.SelectedIndex Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ACIS
                If Not m_cCompression.UseACIS = ToggleACISCompression.Checked Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                ' The direction combo is compared as a flag: index 1 matches LeftDirection = True,
                ' and any other index matches False.
                If Not m_cCompression.LeftDirection = (ComboDirCompression.SelectedIndex = 1) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'FAST CAD MODE
                If Not ToggleFastCompression.Checked = m_cCompression.FastMode Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ApplyCompression
                If m_cCompression.ApplyCompression And TabTypeCompressed.SelectedTab.Index = 0 Then
                    ' The compressed-state tab encodes the flag: index 1 means applied and index 0
                    ' means not applied, so a mismatch either way rebuilds. Any other tab index is
                    ' not counted as a difference.
                    GetUpdateMode = 1
                    Exit Function
                ElseIf Not m_cCompression.ApplyCompression And TabTypeCompressed.SelectedTab.Index = 1 Then
                    GetUpdateMode = 1
                    Exit Function
                End If

                '========================= Dimensions ====================
                If Not m_cCompression.d = Val(ComboDCompression.Text.Replace(",", ".")) Then
                    ' Val always reads a period as the decimal separator and stops at the first
                    ' character it cannot use, so commas are swapped first: "12,5" becomes 12.5,
                    ' while Val("12,5") alone gives 12. The comparison is exact, so text such as
                    ' "12.50" still matches a stored 12.5.
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.dW = Val(ComboDWCompression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.dD = Val(txtDDCompression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.De = Val(txtDECompression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.L0 = Val(ComboL0Compression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.Ln = Val(ComboLnCompression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cCompression.s = Val(ComboSCompression.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                '========================== Infrmations ===================
                If Not ToggleAuthoredCompression.Checked = m_cCompression.AuthoredState Then
                    ' From here on only descriptive properties are compared, and any difference
                    ' returns 2 instead of 1.
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cCompression.Material <> ComboMaterialCompression.SelectedItem Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                ' Part number, description, BOM toggle, prefix and numbering mode come from
                ' controls shared by all three spring types, so they are compared with whichever
                ' spring object is current.
                If m_cCompression.PartNumber <> txtPN.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cCompression.Description <> txtDescr.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If Not m_cCompression.AddToBOM = ToggleBOM.Checked Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cCompression.PrefixPartNumber <> txtBOMPrefix.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                ' PartNumberAuto is compared with the combo position, the same index saveSettings
                ' stores as PNMode.
                If Not m_cCompression.PartNumberAuto = ComboPNMode.SelectedIndex Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                ' Each grid row is compared with the CustomData entry at the same index; a row past
                ' the stored entries (the grid grows by 5 rows at a time, so a part with 25
                ' properties shows 30 rows for 26 entries) is compared with an empty entry. When no
                ' custom data was stored, the grid is not compared at all.
                If Not m_cCompression.CustomData Is Nothing Then
                    For index As Integer = 0 To GridCustom.Rows.Count - 1
                        Dim cEntry As tCustomData = If(index < m_cCompression.CustomData.Length, m_cCompression.CustomData(index), New tCustomData)
                        ' Or, unlike OrElse, evaluates both cell comparisons on every row; the
                        ' first row whose title or value differs returns 2.
                        If GridCustom.Rows(index).Cells(0).Value <> cEntry.strTitle _
                        Or GridCustom.Rows(index).Cells(1).Value <> cEntry.strValue Then
                            GetUpdateMode = 2
                            Exit Function
                        End If
                    Next
                End If

            ' Extension uses the same order of checks as compression: build settings first, then
            ' dimensions, then properties.
            Case 1 'Extendion
                If Not m_cExtension.IDTypeComponent = ComboTypeExtension.SelectedIndex Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ACIS
                If Not m_cExtension.UseACIS = ToggleACISExtension.Checked Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'FAST CAD MODE
                If Not ToggleFastExtension.Checked = m_cExtension.FastMode Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ApplyExtension
                If m_cExtension.ApplyExtension And TabTypeExtended.SelectedTab.Index = 0 Then
                    ' Tab index 1 on the extended-state tab stands for ApplyExtension being set,
                    ' as with the compression tab.
                    GetUpdateMode = 1
                    Exit Function
                ElseIf Not m_cExtension.ApplyExtension And TabTypeExtended.SelectedTab.Index = 1 Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                '============================ Dimensions ============
                If Not m_cExtension.D = Val(ComboDExtension.Text.Replace(",", ".")) Then
                    ' Dimensions use the same comma-to-period conversion and exact comparison as
                    ' in the compression case.
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.dW = Val(ComboDWExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.De = Val(txtDEExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.L0 = Val(ComboL0Extension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.Ln = Val(ComboLNExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.Lk = Val(ComboLKExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.Lh = Val(ComboLHExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cExtension.m = Val(ComboMExtension.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                ' The loop rotation is compared by the number in ComboLoopRot's text, whereas
                ' saveSettings stores the combo's position under ExtensionLoopRot.
                If Not m_cExtension.Oest = Val(ComboLoopRot.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                '============================ Informations ==========
                If Not ToggleAuthoredExtension.Checked = m_cExtension.AuthoredState Then
                    ' Property differences from here on return 2.
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cExtension.Material <> ComboMaterialExtension.SelectedItem Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cExtension.PartNumber <> txtPN.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cExtension.Description <> txtDescr.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If Not m_cExtension.AddToBOM = ToggleBOM.Checked Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cExtension.PrefixPartNumber <> txtBOMPrefix.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If Not m_cExtension.PartNumberAuto = ComboPNMode.SelectedIndex Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                ' Same row-by-row custom data comparison as for compression, here against
                ' m_cExtension's entries.
                If Not m_cExtension.CustomData Is Nothing Then
                    For index As Integer = 0 To GridCustom.Rows.Count - 1
                        Dim cEntry As tCustomData = If(index < m_cExtension.CustomData.Length, m_cExtension.CustomData(index), New tCustomData)
                        If GridCustom.Rows(index).Cells(0).Value <> cEntry.strTitle _
                        Or GridCustom.Rows(index).Cells(1).Value <> cEntry.strValue Then
                            GetUpdateMode = 2
                            Exit Function
                        End If
                    Next
                End If
            ' Torsion checks fast mode before ACIS, unlike the other two cases; any difference in
            ' either returns 1, so the order does not change the result.
            Case 2 'Torsion
                If Not m_cTorsion.IDTypeComponent = ComboTypeTorsion.SelectedIndex Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'FAST CAD MODE
                If Not ToggleFastTorsion.Checked = m_cTorsion.FastMode Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ACIS
                If Not m_cTorsion.UseACIS = ToggleACISTorsion.Checked Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                'ApplyTorsion
                If m_cTorsion.ApplyTorsion And TabTypeTorsion.SelectedTab.Index = 0 Then
                    GetUpdateMode = 1
                    Exit Function
                ElseIf Not m_cTorsion.ApplyTorsion And TabTypeTorsion.SelectedTab.Index = 1 Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                '============================ Dimensions ============
                If Not m_cTorsion.Di = Val(ComboDTorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.dW = Val(ComboDWTorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.De = Val(txtDETorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.LK0 = Val(ComboLk0Torsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.LS = Val(ComboLSTorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                ' alfa is compared with the number in the leg rotation text, while getSettings and
                ' saveSettings keep this combo's position under TorsionAlfaIndex.
                If Not m_cTorsion.alfa = Val(ComboLegRotTorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.alfan = Val(ComboLegRotAlfaNTorsion.Text.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                If Not m_cTorsion.St = Val(ComboSTorsion.Text.ToString.Replace(",", ".")) Then
                    GetUpdateMode = 1
                    Exit Function
                End If
                ' Property checks for torsion start here; any difference returns 2.
                If Not ToggleAuthoredTorsion.Checked = m_cTorsion.AuthoredState Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cTorsion.Material <> ComboMaterialTorsion.SelectedItem Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cTorsion.PartNumber <> txtPN.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cTorsion.Description <> txtDescr.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If Not m_cTorsion.AddToBOM = ToggleBOM.Checked Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If m_cTorsion.PrefixPartNumber <> txtBOMPrefix.Text Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                If Not m_cTorsion.PartNumberAuto = ComboPNMode.SelectedIndex Then
                    GetUpdateMode = 2
                    Exit Function
                End If
                ' Same custom data comparison again, against m_cTorsion's entries.
                If Not m_cTorsion.CustomData Is Nothing Then
                    For index As Integer = 0 To GridCustom.Rows.Count - 1
                        Dim cEntry As tCustomData = If(index < m_cTorsion.CustomData.Length, m_cTorsion.CustomData(index), New tCustomData)
                        If GridCustom.Rows(index).Cells(0).Value <> cEntry.strTitle _
                        Or GridCustom.Rows(index).Cells(1).Value <> cEntry.strValue Then
                            GetUpdateMode = 2
                            Exit Function
                        End If
                    Next
                End If
        End Select
        ' Reached only when no check found a difference, or when m_iSpringType is not 0, 1 or 2.
        GetUpdateMode = 0
    End Function

    ''' <summary>
    ''' Applies the dialog to the spring component only when GetUpdateMode reports a change, and
    ''' passes the mode to the routine for the selected spring type so it receives 1 or 2.
    ''' </summary>
    Private Sub updateComponent()
        Dim updateMode As Integer
        updateMode = GetUpdateMode()
        ' With no change nothing else runs either: m_iSpringType, the BOM display and
        ' m_bUpdateComponent keep their current values.
        If updateMode = 0 Then
            Exit Sub
        End If
        ' Dispatch follows the selected tab, not m_iSpringType, so after a type switch the new
        ' type's routine runs, with mode 1 from the tab check in GetUpdateMode.
        Select Case TabTypes.SelectedTab.Index
            Case 0
                UpdateCompression(updateMode)
            Case 1
                UpdateExtension(updateMode)
            Case 2
                UpdateTorsion(updateMode)
        End Select
        ' Recording the tab after the update makes later GetUpdateMode calls compare against the
        ' type just applied instead of reporting the switch again.
        m_iSpringType = TabTypes.SelectedTab.Index
        ShowBOMInformations()
        ' Clearing the flag last makes a forced rebuild happen once; the next call goes back to
        ' comparing the dialog with the stored values.
        m_bUpdateComponent = False

    End Sub


#End Region
End Class
End Namespace
