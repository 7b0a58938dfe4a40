' Sets up the custom-property grid, refills a material combo from a data file while keeping its
' earlier choice, and moves the dialog's choices to and from the per-user VB settings store.
' getSettings reads each stored value back into its control, and saveSettings writes it under the
' same key, so a key must be spelled identically in both for the value to round-trip. Both wrap
' all their work in a single Try that swallows errors, so an exception on one line leaves every
' later control unread or unsaved.
Imports IRONCADLib
Imports IPR_PA

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Fields"

    '0- Spur
    '1- Helical
    '2- Bevel
    '3- Rack
    '4- Sprocket
    '5- Pulley
    '6- Custom

#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Builds a fixed two-column grid (names in column 0, values in column 1) with 25 blank rows
    ''' that the user can fill but not extend, reorder or resize.
    ''' </summary>
    Private Sub initGridCustom()

        With GridCustom

            ' the grid contains a column for the file tag (name displayed to USER) & column for the value associated with the property
            .ColumnCount = 2

            ' set the background color for the TAG to be a light grey - user can not edit this value region!
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke

            ' I want column headers visible
            .ColumnHeadersVisible = True

            'default rows are not visible in the grid
            .RowHeadersVisible = False

            ' user can NOT re-arrange the columns
            .AllowUserToOrderColumns = False

            ' prevent user from resizing columns manually
            .AllowUserToResizeColumns = False

            ' prevent user from resizing rows manually
            .AllowUserToResizeRows = False

            ' prevent user adding rows from interface (bound to array - code handles this)
            .AllowUserToAddRows = False

            ' autosize the columns to fill the width of the grid containing them
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            ' Set the selection background color for all the cells.
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            ' size grid to contain number of properties
            .Rows.Clear()
            ' Clearing first means a repeated call resets the grid to exactly 25 rows instead of
            ' adding to the old ones.
            .Rows.Add(25)

            ' set column headers for the columns
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            ' Column names come from resources, so the grid follows the localized resource
            ' strings.
            .Columns(1).Name = My.Resources.CUSTOM_VALUE

            ' insure no cell selected in the grid
            .ClearSelection()
            .Refresh()

        End With

        ' On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Refills the combo from Gears.dat in the material folder and tries to restore the item that
    ''' was selected before the refill.
    ''' </summary>
    Private Sub populateComboMaterial(ByVal cCombo As ComboBox)

        Dim sFileName As String
        Dim sSelect As String
        Dim iIndex As Integer

        ' The folder string is joined directly to the file name with no separator added.
        sFileName = Utils.GetMaterialFolder() & "Gears.dat"
        ' With nothing selected this is Nothing, which VB string comparison treats as equal to "",
        ' so the first item is chosen below.
        sSelect = CStr(cCombo.SelectedItem)

        ' If the fill fails, the selection is left as it was.
        If DataUtils.populateComboMaterial(sFileName, cCombo) Then
            If sSelect <> "" Then
                iIndex = cCombo.FindString(sSelect)
                ' FindString returns -1 when there is no match; a match at index 0 also falls to
                ' the else branch. For example, a previous item found at index 3 selects 3, and
                ' one that is no longer listed selects 0.
                If iIndex > 0 Then
                    cCombo.SelectedIndex = iIndex
                Else
                    cCombo.SelectedIndex = 0
                End If
            Else
                cCombo.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each value is read as text with a default and turned into a number with Val; non-numeric
    ''' text becomes 0.
    ''' </summary>
    Private Sub getSettings()

        Try

            m_iGearType = Val(GetSetting("IronPROXT-Gears", "Gears", "GearType", "0"))
            ' The stored index picks the tab (0 Spur through 6 Custom in the list above) and must
            ' exist in TabTypes, or the Catch ends loading here.
            TabTypes.Tabs(m_iGearType).Selected = True

            ComboSpurType.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "SpurType", "0"))
            ComboSpurM.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "SpurM", "0"))
            ComboSpurZ.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "SpurZ", "0"))
            ComboRackType.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "RackType", "0"))
            ComboRackM.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "RackM", "0"))
            ComboRackDIM.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "RackDim", "0"))
            ' Val keeps only the leading number, so a stored "1000mm" shows as 1000.
            txtRackLength.Text = Val(GetSetting("IronPROXT-Gears", "Gears", "RackLength", "1000"))
            ComboBevelType.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "BevelType", "0"))
            ComboBevelRate.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "BevelRate", "0"))
            ComboNumCorone.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "ComboNumCorone", "0"))
            ComboSprocketModel.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "SprocketModel", "0"))
            ComboSprocketType.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "SprocketType", "0"))

            ComboPulleyFamily.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PulleyFamily", "0"))
            ComboPulleyType.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PulleyType", "0"))
            ComboPulleyZ.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PulleyZ", "0"))
            ' saveSettings stores CInt(True) = -1; Val gives -1, and any nonzero number converts
            ' to True.
            TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-Gears", "Gears", "AddPrefix", "0"))
            ToggleBOM.Checked = Val(GetSetting("IronPROXT-Gears", "Gears", "AddToBOM", "1"))
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Gears", "Gears", "PNMode", "0"))
            txtBOMPrefix.Text = GetSetting("IronPROXT-Gears", "Gears", "PNPrefix", "")
            ' Without Val, the text itself converts to Boolean: "0" gives False and "-1" gives
            ' True.
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", "0")

        Catch ex As Exception

        End Try
    End Sub

    Private Sub saveSettings()

        ' Declared here so that Catch ex below reuses this variable.
        Dim ex As Exception

        Try

            ' save dialog position
            SaveSetting("IronPROXT-Gears", "Dialog", "Top", Top)
            SaveSetting("IronPROXT-Gears", "Dialog", "Left", Left)

            ' save selected tab
            If TabTypes.SelectedTab.Index >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "GearType", TabTypes.SelectedTab.Index)

            ' Nothing selected gives -1, and the write is skipped, so the previously stored value
            ' stays.
            If ComboSpurType.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "SpurType", ComboSpurType.SelectedIndex)
            If ComboSpurM.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "SpurM", ComboSpurM.SelectedIndex)
            If ComboSpurZ.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "SpurZ", ComboSpurZ.SelectedIndex)


            If ComboRackType.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "RackType", ComboRackType.SelectedIndex)
            If ComboRackM.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "RackM", ComboRackM.SelectedIndex)
            If ComboRackDIM.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "RackDim", ComboRackDIM.SelectedIndex)
            ' A negative length is not stored; non-numeric text has Val 0 and is saved exactly as
            ' typed.
            If Val(txtRackLength.Text) >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "RackLength", txtRackLength.Text)
            If ComboBevelType.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "BevelType", ComboBevelType.SelectedIndex)
            If ComboBevelRate.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "BevelRate", CStr(ComboBevelRate.SelectedIndex))
            If ComboNumCorone.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "ComboNumCorone", ComboNumCorone.SelectedIndex)
            If ComboSprocketModel.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "SprocketModel", ComboSprocketModel.SelectedIndex)
            If ComboSprocketType.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "SprocketType", ComboSprocketType.SelectedIndex)

            If ComboPulleyFamily.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "PulleyFamily", ComboPulleyFamily.SelectedIndex)
            If ComboPulleyType.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "PulleyType", ComboPulleyType.SelectedIndex)
            If ComboPulleyZ.SelectedIndex >= 0 Then SaveSetting("IronPROXT-Gears", "Gears", "PulleyZ", ComboPulleyZ.SelectedIndex)

            ' True is written as -1 and False as 0, matching the Val reads in getSettings.
            SaveSetting("IronPROXT-Gears", "Gears", "AddPrefix", CInt(TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-Gears", "Gears", "AddToBOM", CInt(ToggleBOM.Checked))
            ' No >= 0 check here, so -1 can be stored, and reading it back clears the combo's
            ' selection.
            SaveSetting("IronPROXT-Gears", "Gears", "PNMode", ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-Gears", "Gears", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", CInt(TogglePartNameUsingDescr.Checked))

        Catch ex

        End Try

    End Sub

#End Region

End Class
