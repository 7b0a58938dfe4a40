' Runs the commands of the dialog that edits custom steel profiles in the 3D scene. It cycles the
' connector pairs used to snap the dragged part onto another, and keeps the scene selection tied
' to the shape being edited. It switches form controls on and off to match their toggles and
' combos, sets up the custom-data grid and the material list, and restores the last session's
' choices from the user settings store. The handlers share m_cPlacement, m_objShapePart,
' m_cCompToEdit, m_cIZElement and the m_bOnEdit and m_bOnInit flags. Apply must run
' updateComponent before saveSettings, and only after Apply does verifySelection let the user
' switch to another steel.
Imports IPROMain
Imports IPROGetICOpenDialogs
Imports Infragistics.Win.UltraWinListView
Imports System.Runtime.InteropServices
Imports interop.ICApiIronCAD

Partial Public Class dlgCustomSteels
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ' indica se è in corso una edit
    ' indica se sono in init

    ' Dichiarazione dell'oggetto "sosta" in una scena 3D

    ' dichiarazione dell'oggetto elemento

    ' API per il Toolbarbutton
#End Region

#Region "Drag Attach"
    '*********************************************************************
    '*          SEZIONE drag&drop punti connettore                 *
    '*********************************************************************
    Private Sub BtnTop1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTop1.Click
        ' Cycles the connector of the element under the drop, while the connector of the dragged
        ' part stays fixed at index 0. Any exception is swallowed, so a failure midway keeps
        ' whatever indices were already written.
        Try
            ' When the part is attached at its start, only connectors named with the "B" series
            ' are cycled; the end branch below does the same with the "T" series.
            If m_cPlacement.AttachedToStart Then
                m_cPlacement.LandingAttachPointIndex = 0
                Dim intSub As Integer
                intSub = 1
                ' The prefix "IPROSteels_N (B" is 15 characters long, so Substring(15) leaves text
                ' such as "2)". Val reads digits up to the first non-digit and gives 2, so the
                ' next name searched is "IPROSteels_N (B3)". A name outside this series starts the
                ' cycle from B1.
                If m_cPlacement.OverDropAttachPointName.StartsWith("IPROSteels_N (B") Then
                    ' N.B.: (-1) indica valore non trovato
                    intSub = (Val(m_cPlacement.OverDropAttachPointName.Substring(15)) + 1)
                End If
                Dim strSearchValue As String
                strSearchValue = "IPROSteels_N (B" & intSub & ")"
                Dim intIndex As Integer
                intIndex = Utils.GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strSearchValue)
                ' Past the last connector of the series the search fails, and the cycle wraps to
                ' B1. For example, B1, B2 and B3 exist and the current one is B3: B4 is not found,
                ' so B1 is used.
                If intIndex < 0 Then
                    intSub = 1
                    strSearchValue = "IPROSteels_N (B" & intSub & ")"
                    intIndex = Utils.GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strSearchValue)
                End If
                ' The chosen index is stored before setConnectorPosition runs, because that call
                ' reads the placement to realign the part.
                m_cPlacement.OverDropAttachPointIndex = intIndex
                ' allineo il drop sul connettore sovrapposto
                m_cCompToEdit.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If
            ' When both the start and the end flag are set, this block runs after the start block,
            ' and the over-drop index it writes is the one kept.
            If m_cPlacement.AttachedToEnd Then
                m_cPlacement.LandingAttachPointIndex = 0
                Dim intSub As Integer
                intSub = 1
                ' Same parsing as the start branch, using the "T" series. For example,
                ' "IPROSteels_N (T1)" leads to a search for T2.
                If m_cPlacement.OverDropAttachPointName.StartsWith("IPROSteels_N (T") Then
                    ' N.B.: (-1) indica valore non trovato
                    intSub = (Val(m_cPlacement.OverDropAttachPointName.Substring(15)) + 1)
                End If
                Dim strSearchValue As String
                strSearchValue = "IPROSteels_N (T" & intSub & ")"
                Dim intIndex As Integer
                intIndex = Utils.GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strSearchValue)
                If intIndex < 0 Then
                    intSub = 1
                    strSearchValue = "IPROSteels_N (T" & intSub & ")"
                    intIndex = Utils.GetConnectorIndexByName(m_cPlacement.IZElementOverDrop, strSearchValue)
                End If
                m_cPlacement.OverDropAttachPointIndex = intIndex
                ' allineo il drop sul connettore sovrapposto
                m_cCompToEdit.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of BtnTop1_Click: here the connector of the over-drop element is fixed and the
    ''' connector of the dragged element (m_cIZElement) is cycled, using LandingAttachPointName as
    ''' the starting point.
    ''' </summary>
    Private Sub BtnTop2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTop2.Click
        Try
            If m_cPlacement.AttachedToStart Then
                ' At the start, the over-drop side is pinned to connector 0; in the end branch
                ' below it is pinned to connector 1.
                m_cPlacement.OverDropAttachPointIndex = 0

                Dim intSub As Integer
                intSub = 1
                ' Reads the number after the 15-character prefix and adds 1. For example, a
                ' landing name of "IPROSteels_N (B1)" leads to a search for B2 on the dragged
                ' element.
                If m_cPlacement.LandingAttachPointName.StartsWith("IPROSteels_N (B") Then
                    ' N.B.: (-1) indica valore non trovato
                    intSub = (Val(m_cPlacement.LandingAttachPointName.Substring(15)) + 1)
                End If
                Dim strSearchValue As String
                strSearchValue = "IPROSteels_N (B" & intSub & ")"
                Dim intIndex As Integer
                intIndex = Utils.GetConnectorIndexByName(m_cIZElement, strSearchValue)
                ' If no connector with the next number exists, the cycle wraps back to B1.
                If intIndex < 0 Then
                    intSub = 1
                    strSearchValue = "IPROSteels_N (B" & intSub & ")"
                    intIndex = Utils.GetConnectorIndexByName(m_cIZElement, strSearchValue)
                End If
                m_cPlacement.LandingAttachPointIndex = intIndex
                ' allineo il drop sul connettore sovrapposto
                m_cCompToEdit.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)

            End If
            If m_cPlacement.AttachedToEnd Then
                m_cPlacement.OverDropAttachPointIndex = 1
                Dim intSub As Integer
                intSub = 1
                ' The end branch also searches the "B" series on the dragged element, with the
                ' same parsing and wrap as the start branch.
                If m_cPlacement.LandingAttachPointName.StartsWith("IPROSteels_N (B") Then
                    ' N.B.: (-1) indica valore non trovato
                    intSub = (Val(m_cPlacement.LandingAttachPointName.Substring(15)) + 1)
                End If
                Dim strSearchValue As String
                strSearchValue = "IPROSteels_N (B" & intSub & ")"
                Dim intIndex As Integer
                intIndex = Utils.GetConnectorIndexByName(m_cIZElement, strSearchValue)
                If intIndex < 0 Then
                    intSub = 1
                    strSearchValue = "IPROSteels_N (B" & intSub & ")"
                    intIndex = Utils.GetConnectorIndexByName(m_cIZElement, strSearchValue)
                End If
                m_cPlacement.LandingAttachPointIndex = intIndex
                ' allineo il drop sul connettore sovrapposto
                m_cCompToEdit.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
            End If
        Catch ex As Exception
        End Try
    End Sub


    '*********************************************************************
    '*          SEZIONE gestione delle selezioni                 *
    '*********************************************************************
    Private Sub verifySelection()
        ' Keeps the scene selection consistent with the dialog. In edit mode the user may pick
        ' another steel shape and the dialog follows it; otherwise the selection is always forced
        ' back to the current shape.
        Dim pag As Object
        Dim shp As Object

        Try
            'verifico che lo shape sia valido
            If m_objShapePart Is Nothing Then Exit Sub

            'cerco il contenitore dello shape
            pag = m_objShapePart.page

            'verifico in che fase sono
            If m_bOnEdit = True Then
                ' faccio la verifica solo se esiste una selezione
                If pag.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
                    ' The selected-items collection is indexed from 1, so Item(1) is the first
                    ' selected shape.
                    shp = pag.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)

                    'controllo che lo shape seleionato sia diverso da quello corrente
                    If shp Is m_objShapePart = False Then
                        ' A non-steel selection is rejected, so the dialog keeps editing only
                        ' shapes that Utils recognises as steels.
                        If Utils.isAnIronPROSteel(shp) Then
                            'setto il nuovo shape corrente
                            m_objShapePart = shp

                            'creo l'oggetto del componente in modo da visualizzare le sue informazioni
                            m_cCompToEdit = Nothing
                            ' The component wrapper is rebuilt from the new shape before
                            ' updateDialog, so the form reads that shape's data and not the old
                            ' one's.
                            m_cCompToEdit = New SelreZo(m_objShapePart)
                            ' rinfresh della form
                            updateDialog()
                        Else
                            'ripristino la selezione
                            Try
                                ' If the previous shape can no longer be selected (for example,
                                ' because it was removed), the dialog closes instead of editing a
                                ' missing shape.
                                Utils.SelectShapeInScene(m_objShapePart)
                            Catch ex As Exception
                                Me.Close()
                            End Try
                        End If
                    End If
                Else
                    'verifico che la selezione corrente non sia stata cancellata
                    Try
                        ' An empty selection is refilled with the current shape; if that fails,
                        ' the dialog closes.
                        Utils.SelectShapeInScene(m_objShapePart)
                    Catch ex As Exception
                        Me.Close()
                    End Try
                End If
            Else
                Try
                    ' Outside edit mode, switching is not allowed: an empty selection, or a
                    ' selection of another shape, is replaced by the current shape.
                    If pag.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count = 0 Then
                        Utils.SelectShapeInScene(m_objShapePart)
                    ElseIf pag.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1) Is m_objShapePart = False Then
                        'seleziono lo shape tornando in edit
                        Utils.SelectShapeInScene(m_objShapePart)
                    End If
                Catch ex As Exception
                    Me.Close()
                End Try
            End If

        Catch ex As Exception
            ' Any failure while reading the page or the selection closes the dialog.
            Me.Close()
        End Try
    End Sub

#End Region

#Region "Comandi form"
    '*****************************************************************************
    '*          SEZIONE CONTROLLI FORM (gestione eventi finestra/pulsanti        *
    '*****************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '*****************************************************************************
    '*          SEZIONE verifica INFO LICENZA E APPLICAZIONE
    '****************************************************************************
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' Shows the license information, passing the license file in the application folder and
        ' the application title.
        Dim LicNFO As New IPROLic(m_cIZElement.Application)
        LicNFO.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        LicNFO = Nothing
    End Sub

#End Region

#Region "Comando ComboGroup"
    '==============================================================================
    '=           SEZIONE MENU GRUPPI
    '==============================================================================
    Private Sub ComboGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboGroup.SelectedIndexChanged
        ' pulisco l'immagine
        If PicPreview.Image Is Nothing = False Then PicPreview.Image.Dispose()
        ' The old image is disposed before the reference is cleared, which frees its resources at
        ' once instead of waiting for collection.
        PicPreview.Image = Nothing

        ' popolo la lista con i valori del gruppo
        DataUtils.populateListView(UltraListViewSteels, ComboGroup.SelectedItem)
        ' Activating the first entry lets the list's own handlers show a profile right away when
        ' the group changes; an empty group leaves no item active.
        If UltraListViewSteels.Items.Count > 0 Then
            Dim itemSelected As UltraListViewItem
            itemSelected = UltraListViewSteels.Items(0)
            itemSelected.Activate()
        End If

        ' Picking a group re-enables the action buttons and clears the error markers on the group
        ' and profile selectors.
        btnTriBall.Enabled = True
        btnApply.Enabled = True
        btnOk.Enabled = True
        ErrorProvider.SetError(ComboGroup, "")
        ErrorProvider.SetError(dropBtnSteels, "")
    End Sub
#End Region

#Region "Comandi sezioni PARTNUMBER"
    '==============================================================================
    '=           SEZIONE SEZIONI INFORMAZIONI PN
    '==============================================================================
    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub
    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' Part-number modes: 0 locks both description and part number, 1 unlocks both, 2 unlocks
        ' only the description and 3 unlocks only the part number. A WhiteSmoke background marks a
        ' locked box. Any other index, such as -1, leaves the boxes as they are.
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub
#End Region

#Region "Comando sezioni TAPER"
    '==============================================================================
    '=           SEZIONE SEZIONI 
    '==============================================================================
    Private Sub ToggleStartSection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleStartSection.CheckedChanged
        ' The label, orientation combo and angle box of the start taper are usable only while the
        ' start taper is switched on.
        lblAngleS.Enabled = ToggleStartSection.Checked
        ComboOrientStart.Enabled = ToggleStartSection.Checked
        txtAngleStart.Enabled = ToggleStartSection.Checked
    End Sub

    '*****************************************************************************
    '*          SEZIONE COMANDO SEZIONI END
    '****************************************************************************
    Private Sub ToggleEndSection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleEndSection.CheckedChanged
        lblAngleE.Enabled = ToggleEndSection.Checked
        ComboOrientEnd.Enabled = ToggleEndSection.Checked
        txtAngleEnd.Enabled = ToggleEndSection.Checked
    End Sub
#End Region

#Region "Comandi Aggiorna e Ok"
    '*****************************************************************************
    '*          SEZIONE COMANDO "OK"
    '****************************************************************************
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Calls the Apply handler directly, so OK writes the component and saves the settings
        ' before the dialog closes.
        btnApply_Click(btnApply, New System.EventArgs)
        Me.Close()
    End Sub

    '*****************************************************************************
    '*          SEZIONE COMANDO "APPLY CHANGES"
    '****************************************************************************
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The component is updated first, then the dialog enters edit mode, and only then are the
        ' settings saved. Edit mode lets verifySelection follow a newly selected steel shape.
        updateComponent()
        ' porta il programma in on Edit
        m_bOnEdit = True
        saveSettings()
    End Sub
#End Region

#Region "Gestione GRIGLIA custom"
    '==============================================================================
    '=           SEZIONE GRIGLIA CUSTOM
    '==============================================================================
    Private Sub ComboCustomValues_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        ' The combo's Tag holds the grid cell being edited. During initialisation, text changes
        ' come from code and are not copied, so loading values does not overwrite cells.
        If m_bOnInit = True Then
        Else
            Dim CurrentCell As DataGridViewCell
            CurrentCell = ComboCustomValues.Tag
            If CurrentCell Is Nothing = False Then
                ' The text is copied on every change, so the cell always matches what the combo
                ' shows.
                CurrentCell.Value = ComboCustomValues.Text
            End If
        End If
    End Sub
    Private Sub ComboCustomTitles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        ' Same as ComboCustomValues_TextChanged, but for the cell tied to the titles combo.
        If m_bOnInit = True Then
        Else
            Dim CurrentCell As DataGridViewCell
            CurrentCell = ComboCustomTitles.Tag
            If CurrentCell Is Nothing = False Then
                CurrentCell.Value = ComboCustomTitles.Text
            End If
        End If
    End Sub
    Private Sub GridCustomData_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCustom.Leave
        ' Clearing the selection on leave stops a cell from staying highlighted when the grid
        ' loses focus.
        GridCustom.ClearSelection()
    End Sub
#End Region

#Region "Comando TriBall"
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        Dim intHwnd As Integer
        ' Gives focus to the host application's main window and then posts an F10 key-down to it.
        ' PostMessage only queues the message, so this handler returns without waiting for the
        ' host to process the key.
        intHwnd = m_objShapePart.application.HWND
        Call apiSetFocus(intHwnd)
        Call apiPostMessage(intHwnd, WM_KEYDOWN, Keys.F10, Nothing)
    End Sub
#End Region

#Region "Gestione GRIGLIA custom"
    '*****************************************************************************
    '*          SEZIONE FUNZIONI GRIGLIA DATI CUSTOM
    '*****************************************************************************

    Private Sub initGridCustom()
        ' Any error jumps to the empty handler at the end, so setup stops silently and the grid
        ' keeps whatever was already applied.
        On Error GoTo ErrorHandler

        Dim grid As DataGridView
        grid = Me.GridCustom
        ' definizione della grid
        grid.ColumnCount = 2
        ' The first column has a grey background; combined with the second column, this gives a
        ' two-column name/value layout.
        grid.Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
        grid.ColumnHeadersVisible = True
        grid.RowHeadersVisible = False

        ' proprieta' delle righe
        grid.AllowUserToOrderColumns = False
        grid.AllowUserToResizeColumns = False
        grid.AllowUserToResizeRows = False
        ' Users cannot add rows, so the 25 rows created below are the full capacity of the custom
        ' data.
        grid.AllowUserToAddRows = False

        ' organizzazione larghezza colonna
        grid.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        grid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' modalità selezione celle
        grid.SelectionMode = DataGridViewSelectionMode.CellSelect

        ' elimino le righe inserite in fase di disegno
        grid.Rows.Clear()
        ' Designer rows are removed first, so the grid always starts with exactly 25 empty rows.
        grid.Rows.Add(25)
        ' carico i titoli delle colonne
        grid.Columns(0).Name = My.Resources.CUSTOM_NAME
        ' Column names are taken from resources, so they follow the resource language.
        grid.Columns(1).Name = My.Resources.CUSTOM_VALUE

        grid.ClearSelection()
        grid.Refresh()
        grid = Nothing
        On Error GoTo 0
        Exit Sub

' Target of On Error: any failure above ends the method here without a message.
ErrorHandler:
    End Sub

#End Region

#Region "Gestione COMBO MATERIAL"
    '*****************************************************************************
    '*          SEZIONE FUNZIONI COMBO MATERIAL
    '*****************************************************************************
    Private Sub populateComboMaterial()
        ' Builds the path of the profile data file inside the material folder and fills the
        ' material combo from it.
        Dim strFileDB As String
        Dim Folder As String
        ' ottengo la folder
        Folder = Utils.GetMaterialFolder()
        ' A trailing backslash is added only when missing, so a folder of "Mat" gives
        ' "Mat\CustomProfiles.dat", and a folder of "Mat\" gives the same path without a double
        ' separator.
        If Folder.EndsWith("\") = False Then Folder = Folder & "\"
        ' ricavo il nome file dalla folder
        strFileDB = Folder & "CustomProfiles.dat"

        ' The first material is selected only when the fill reports success; otherwise the combo's
        ' selection is left unchanged.
        If DataUtils.populateComboMaterial(strFileDB, ComboMaterial) Then ComboMaterial.SelectedIndex = 0
    End Sub

#End Region

#Region "Gestione Settings"
    '==============================================================================
    '=           SEZIONE FUNZIONI SETTINGS
    '==============================================================================
    Private Sub getSettings()
        ' Restores the last session's choices from the "IronPROXT-CustomSteels" settings, section
        ' "Steels". Each read names its own default for a missing key.
        Dim strMaterialName As String

        Dim index As Integer

        Dim strElementName As String
        Dim strGroupName As String
        Dim lu As UltraListViewItem

        '  This function resrieves the current setting values and shows these values in the text
        ' boxes on the form. If no setting are found, the values in the text boxes are kept. Deleting values or
        ' the entire regestry keys can clear a setting.

        Try
            ' leggo il gruppo selezionato in sessioni precedenti
            strGroupName = GetSetting("IronPROXT-CustomSteels", "Steels", "Group", "")

            ' leggo l'elemento selezionato in sessioni precedenti
            strElementName = GetSetting("IronPROXT-CustomSteels", "Steels", "Element", "")

            ' ottengo l'indice del gruppo inserito nei settings
            index = ComboGroup.FindStringExact(strGroupName)
            ' The group is restored first. A change of SelectedIndex raises
            ' ComboGroup_SelectedIndexChanged, which refills the profile list that the element
            ' search below walks. An unknown group falls back to the first entry.
            If index >= 0 Then
                ' impostazione indice combo
                ComboGroup.SelectedIndex = index
            ElseIf ComboGroup.Items.Count > 0 Then
                ' selezione di default sul primo elemento della combo
                ComboGroup.SelectedIndex = 0
            End If

            ' selezione dell'Elemento dal gruppo
            dropBtnSteels.Text = strElementName
            ' The stored element name is shown even when it is not found in the list, and
            ' ComboElement then holds only that single name.
            ComboElement.Items.Clear()
            ComboElement.Items.Add(strElementName)
            ComboElement.SelectedIndex = 0
            ' ottengo la posizione dell'elemento all'interno della listview
            If strElementName <> "" Then
                ' seleziono un PartLine da List View
                For intCnt As Integer = 0 To UltraListViewSteels.Items.Count - 1
                    ' An exact text match selects and activates that profile and stops the search.
                    ' If nothing matches, the list keeps the selection made when the group was
                    ' filled.
                    lu = UltraListViewSteels.Items(intCnt)
                    If lu.Text = strElementName Then
                        UltraListViewSteels.SelectedItems.Clear()
                        UltraListViewSteels.SelectedItems.Add(lu)
                        lu.Activate()
                        Exit For
                    End If
                Next intCnt
            ElseIf UltraListViewSteels.Items.Count > 0 Then
                'se stringElementName è nullo setto un valore di default (primo item della listview, associato al primo file)
                lu = UltraListViewSteels.Items(0)

                ' With no stored element, the first profile is selected, and its name is copied
                ' into the drop-down button and the single-entry ComboElement.
                UltraListViewSteels.SelectedItems.Clear()
                UltraListViewSteels.SelectedItems.Add(lu)
                lu.Activate()

                dropBtnSteels.Text = lu.Text
                ComboElement.Items.Clear()
                ComboElement.Items.Add(lu.Text)
                ComboElement.SelectedIndex = 0
            End If

            ' ottengo l'indice del materiale inserito nei settings
            strMaterialName = GetSetting("IronPROXT-CustomSteels", "Steels", "MaterialName", "")
            ' FindStringExact matches the material whose name equals the stored text,
            ' ignoring case, as for the group above.
            index = ComboMaterial.FindStringExact(strMaterialName)
            ' A material that no longer exists falls back to the first one in the list.
            If index >= 0 Then
                ComboMaterial.SelectedIndex = index
            ElseIf ComboMaterial.Items.Count > 0 Then
                ComboMaterial.SelectedIndex = 0
            End If

            ' Flags are stored as numbers: Val turns "1" into 1, which CBool makes True, and "0"
            ' into False. A missing key takes the default passed in (the prefix off, the BOM on).
            TogglePNPrefix.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddPrefix", 0)))
            ToggleBOM.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Steels", "AddToBOM", 1)))
            ' The stored mode is used directly as the combo index, and setting it raises
            ' ComboPNMode_SelectedIndexChanged, which locks or unlocks the description and
            ' part-number boxes.
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "PNMode", 0))
            txtBOMPrefix.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "PNPrefix", "")

            txtLength.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "Length", "100")
            ' An out-of-range stored index throws, and the catch below then skips every later
            ' restore, so those controls keep their designer values.
            ComboRound.SelectedIndex = GetSetting("IronPROXT-CustomSteels", "Steels", "Decimals", 3)

            ' Steels section
            ToggleStartSection.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperOn", 0)))
            ' Restoring the taper toggles raises their CheckedChanged handlers, which enable or
            ' disable the orientation and angle controls to match.
            ToggleEndSection.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperOn", 0)))
            ComboOrientStart.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDStartTaperOrient", 0))
            ComboOrientEnd.SelectedIndex = Val(GetSetting("IronPROXT-CustomSteels", "Steels", "IDEndTaperOrient", 0))
            ' Missing taper angles default to 45, and a missing length defaults to 100.
            txtAngleStart.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "StartTaperAngle", "45")
            txtAngleEnd.Text = GetSetting("IronPROXT-CustomSteels", "Steels", "EndTaperAngle", "45")

            ToggleCreateJTAttach.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Steels", "CreateJTAttach", 0)))
            ' Unlike the other flags, this value goes to CBool without Val first.
            TogglePartNameUsingDescr.Checked = CBool(GetSetting("IronPROXT-CustomSteels", "Steels", "PartNameUsingDescr", 0))
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
