' Provides a dialog for choosing a library component (a standard folder, a type, a primary key and
' up to three sub-key values) and applying the result as parameters, material, part number and
' custom data to a shape held by an IPROLibraryActions object. Selections cascade through change
' handlers: the standard fills ComboType, the type loads GridData and the materials, the key fills
' the sub-key combos, and the sub-keys feed GridParams. While m_bOnInit is set during Load, the
' key and list-only sub-key handlers skip rebuilding GridParams, so Load can build the grid once
' at the end. Apply and OK push every control into the actions object through UpdateComponent and
' save per-user settings. Closing a new placement without Apply or OK deletes the placed shape.
Imports System.IO
Imports System.Resources
Imports System.Runtime.InteropServices
Imports ICAOCommon

''' <summary>
''' The caller sets IPROActions, and OnEdit if editing an existing component, before the form loads,
''' because Load and almost every handler dereference m_cLibActions.
''' </summary>
Public Class dlgSelectComponent
    ''' <summary>
    ''' Win32 SetFocus, used to hand keyboard focus back to the host application window when the
    ''' dialog closes and before a key message is posted to it.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Win32 PostMessage queues the message to the host window and returns without waiting for it
    ''' to be handled.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    '
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Guards the combo cascade during Load: ComboKey and list-only sub-key changes skip
    ''' PopulateGridParams while it is True. It is cleared just before getSettings, so the
    ''' selections restored there do rebuild the grid.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Mirrors TogglePreview.Checked and is written back by saveSettings as the "ShowPreview"
    ''' state.
    ''' </summary>
    Private m_bPreviewVisible As Boolean
    Private m_strErrors As String
    ''' <summary>
    ''' Component state shared with the caller; the dialog reads its stored choices on load and
    ''' writes every selection back in UpdateComponent.
    ''' </summary>
    Private m_cLibActions As IPROLibraryActions

    ''' <summary>
    ''' Utils.setActiveLanguage is called before InitializeComponent, so whatever it configures is
    ''' already in place when the controls are built.
    ''' </summary>
    Public Sub New()
        Utils.setActiveLanguage()
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' Write-only; it must be assigned before the form is shown, because nothing in the dialog
    ''' checks it for Nothing except FormClosed, Activated and ComboRound.
    ''' </summary>
    Public WriteOnly Property IPROActions() As IPROLibraryActions
        Set(value As IPROLibraryActions)
            m_cLibActions = value
        End Set
    End Property
    ''' <summary>
    ''' Read by Load to choose between new-placement and edit behaviour; Apply and OK also set it to
    ''' True so that a later close keeps the shape.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(value As Boolean)
            m_bOnEdit = value
        End Set
    End Property
    Public WriteOnly Property Errors() As String
        Set(ByVal Value As String)
            m_strErrors = Value
        End Set
    End Property

#Region "Form"
    ''' <summary>
    ''' Restores geometry and toggles, fills the standards, then runs the combo cascade. In
    ''' new-placement mode it restores the last selections for this data file and applies them to
    ''' the shape at once; in edit mode it shows the shape's own parameter values.
    ''' </summary>
    Private Sub dlgSelectComponent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lMode As ICAOCommon.UnitUtils.ICUnit
        Dim sNormativeSelected As String
        Dim sMess As String
        Dim sFolderMat As String
        Dim sDataFile As String
        Dim sFileData As String
        Dim sFolderData As String
        Dim sPathData As String
        Dim cMaterial As MaterialData
        Dim idx As Object
        Dim strNamePartFamily As String

        ' GetSetting returns the stored string, or the given default when the key is absent; Val
        ' turns it into a number. Window geometry lives under the "Dialog" section.
        Me.Top = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Left", Me.Left))
        Me.Height = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Height", Me.Height))
        ' The value is saved as Val(Checked), so True is stored as "-1"; Val reads it back as -1,
        ' which converts to Checked = True, and any nonzero value does the same.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "TriBall", 1))

        'set location
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            ' A stored position past the primary screen's right edge is reset to the middle; for
            ' example, Left 3000 on a 1920-pixel-wide screen becomes 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' Positions left of or above the screen origin snap to the origin, so the title bar stays
        ' reachable.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If
        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If

        ' Partenza
        m_bOnInit = True

        ' The order of these four entries is part of the contract: index 0 means automatic, 1
        ' means both part number and description are custom, 2 means only the description is
        ' custom and 3 means only the part number is custom. ComboPNMode_SelectedIndexChanged and
        ' UpdateComponent both branch on these indexes.
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ' Setting the index fires ComboPNMode_SelectedIndexChanged, which locks both text boxes
        ' for automatic mode.
        ComboPNMode.SelectedIndex = 0   ' Automatic

        ' The params grid must have its two columns before any later step in the cascade writes
        ' rows into it.
        initGridParams()

        ' The default 1 converts to True, so the preview is shown on first use. The next statement
        ' sets ComboRound's index, which fires ComboRound_SelectedIndexChanged and stores that
        ' decimal count on the shape.
        m_bPreviewVisible = GetSetting("IronPROXT-IPROLibrary", "ShowPreview", "State", 1)

        'Unità di misura
        ComboRound.SelectedIndex = GetSetting("IronPROXT-IPROLibrary", "Length", "Decimals", 0)
        '
        TogglePreview.Checked = m_bPreviewVisible
        '
        '----------------------------------------------------------------
        ' Normativa 
        ' 1) Se esiste cartella in Registry si cerca quella
        ' 2) Se non esiste cartella::
        '       si usa la prima, impostata dell'ambiente...
        '       verificare se è in sviluppo una finestra con combo delle normativee in tal caso consentire open
        '           se cancella CANCEL
        If Not populateComboNorme() Then
            ' When the library folder has no subfolders or cannot be read, the buttons are
            ' disabled and the whole setup below is skipped; only the preview layout still runs.
            btnApply.Enabled = False
            btnOK.Enabled = False
        Else
            '
            If Not m_bOnEdit Then
                '
                sNormativeSelected = ""
                ' For a new placement, a standard already held by the actions object wins over the
                ' last one saved. When both are blank, the first folder is used.
                If m_cLibActions.NormativeDir = "" Then
                    sNormativeSelected = GetSetting("IronPROXT-IPROLibrary", "Norma", "Name", "")
                Else
                    sNormativeSelected = m_cLibActions.NormativeDir
                End If
                If sNormativeSelected <> "" Then
                    ' FindStringExact does a case-insensitive whole-string match and returns -1
                    ' when nothing matches. Changing SelectedIndex fires
                    ' ComboNorma_SelectedIndexChanged, which reloads the types for that standard.
                    idx = ComboNorma.FindStringExact(sNormativeSelected)
                    If idx >= 0 Then
                        ComboNorma.SelectedIndex = idx
                    Else
                        ComboNorma.SelectedIndex = 0
                    End If
                Else
                    ComboNorma.SelectedIndex = 0
                End If
                ' 
                m_cLibActions.NormativeDir = ComboNorma.SelectedItem
                '
                ToggleAuthored.Checked = GetSetting("IronPROXT-IPROLibrary", "AuthoredState", "State", 1)
            Else
                ' edit : An index is resets after that is selected the shape...
                sNormativeSelected = m_cLibActions.NormativeDir
                ' In edit mode the shape's stored standard must still exist as a folder; if it
                ' does not, the user is warned before the first standard is used instead.
                If sNormativeSelected <> "" Then
                    idx = ComboNorma.FindStringExact(sNormativeSelected)
                    If idx >= 0 Then
                        ComboNorma.SelectedIndex = idx
                    Else
                        ' The message names both the missing folder and the fallback folder, which
                        ' is Items(0).
                        sMess = "Normative Folder: " & sNormativeSelected & " not found!" & vbCrLf
                        sMess = sMess & "It will be used Normative : " & ComboNorma.Items(0)
                        MessageBox.Show(sMess, "IPROLibrary", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ComboNorma.SelectedIndex = 0
                    End If
                Else
                    ComboNorma.SelectedIndex = 0
                End If
                '
                ToggleAuthored.Checked = m_cLibActions.AuthoredState
                '
                TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-IPROLibrary", "Dialog", "PartNameUsingDescr", 0)
                ' The saved preference is copied into the actions object here. UpdateDialogItems
                ' later reads it back from that object, so the toggle ends up with the saved
                ' value.
                m_cLibActions.PartNameUsingDescr = TogglePartNameUsingDescr.Checked
            End If
            '
            '
            sFileData = Utils.GetDataFile(m_cLibActions.Shape)
            ' Relative path of the shape's data file inside the chosen standard, for example
            ' standard "A" and file "b.txt" give "A\b.txt"; it is shown in the status bar.
            sDataFile = ComboNorma.SelectedItem & "\" & sFileData
            StatusLabel.Text = sDataFile
            '
            ' ToolTip = FileName
            sFolderData = Utils.GetLibraryFolder
            ' The library folder may be configured without a trailing backslash, and the separator
            ' is needed so the concatenation below forms a valid full path.
            If Not sFolderData.EndsWith("\") Then sFolderData = sFolderData & "\"
            '
            sPathData = sFolderData & sDataFile
            StatusLabel.ToolTipText = sPathData
            '
            ' 
            If DataUtils.populateComboNormative(sDataFile, ComboType) Then
                UpdateDialogItems()
                '
                PopulateGridParams()
                updateDialogGridByShapeParameters()
                '
            End If
            '
            ' MATERIALI
            cMaterial = ComboMaterial.SelectedItem
            If cMaterial IsNot Nothing Then
                m_cLibActions.Material = cMaterial.Name
                m_cLibActions.Density = cMaterial.Density
            End If
            '
            ' CUSTOM INFORMATIONS
            initGridCustom()
            PopulateGridCustom()
            '
            ' Settings
            If Not m_bOnEdit And m_cLibActions.HitShape Is Nothing Then
                ' Only a fresh placement that is not attached to a hit shape restores the last
                ' choices made for this data file and applies them straight away, so the new shape
                ' matches the dialog before the user changes anything.
                m_bOnInit = False
                getSettings(sFileData)
                UpdateComponent()
            End If
            '
            If Not m_bOnEdit And Not m_cLibActions.HitShape Is Nothing Then
                ' Placing onto an existing shape offers the button that copies parameters and
                ' creates the connector; the assembly toggle decides whether the target is the hit
                ' shape or its parent.
                btnSetParamsAndAttachment.Visible = True
                ToggleUseAssembly.Visible = True
            End If
        End If
        '
        TogglePreview_CheckedChanged(Nothing, Nothing)
        ' The preview handler has just been called directly with Nothing arguments to size
        ' GridParams for the saved preview state; only after that are normal change handlers
        ' allowed to rebuild the grid.
        m_bOnInit = False
        '
        GridData.Focus()
    End Sub
    ''' <summary>
    ''' A close while m_bOnEdit is still False, meaning neither Apply nor OK was used, treats the
    ''' dialog as cancelled and deletes the placed shape. Focus then goes back to the host window,
    ''' and the interactor is reset unless the TriBall toggle is on.
    ''' </summary>
    Private Sub dlgSelectComponent_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Dim shp As Object = Nothing
        '
        If Not m_cLibActions Is Nothing Then
            '--- hide window - on cancel
            Try
                ' The page is read before the shape is deleted, so ResetInteractor and the focus
                ' call below still have an object to use. Any failure leaves shp as Nothing.
                shp = m_cLibActions.Shape.page
            Catch ex As Exception
            End Try
            '
            If Not m_bOnEdit Then
                Try
                    ' Errors while deleting or resetting are swallowed, so the close always
                    ' completes.
                    Dim oSceneUtils As New SceneUtils
                    oSceneUtils.DeleteShape(m_cLibActions.Shape)
                    oSceneUtils = Nothing
                    Utils.ResetInteractor(shp)
                Catch ex As Exception
                End Try
            End If
            Try
                ' Late-bound call through the page object; when shp is Nothing the exception is
                ' caught, and neither focus nor interactor is touched.
                Dim hWin As Integer = shp.application.HWND
                apiSetFocus(hWin)

                If Not ToggleTriBall.Checked Then Utils.ResetInteractor(shp)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each time the dialog is activated, the placed component becomes the scene selection again,
    ''' unless it is already the first selected shape.
    ''' </summary>
    Private Sub dlgSelectComponent_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If Not m_cLibActions Is Nothing Then
            Try
                Dim doc = m_cLibActions.Shape.page
                ' The selected-items collection is 1-based, so Item(1) is the first selected
                ' shape.
                If doc.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
                    Dim shape = doc.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
                    If shape IsNot m_cLibActions.Shape Then Utils.SelectShapeInScene(m_cLibActions.Shape)
                Else
                    Utils.SelectShapeInScene(m_cLibActions.Shape)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region
#Region "Utility"
    Private Sub ToggleTriBall_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Val(True) is -1, so "-1" is stored; Load reads it back with Val.
        SaveSetting("IronPROXT-IPROLibrary", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub
    ''' <summary>
    ''' Returns the index of the first item whose numeric value equals dValue after both are rounded
    ''' to 5 decimals. For example, item "10" matches 10.000001. When nothing matches it returns 0,
    ''' never a negative number, so callers fall back to the first item.
    ''' </summary>
    Private Function SynchCombo(ByVal cCombo As ComboBox, ByVal dValue As Double) As Integer
        Dim i As Integer = 0
        '
        For i = 0 To cCombo.Items.Count - 1
            ' Val reads only the leading number and always uses '.' as the decimal point, whatever
            ' the culture: "12.5" gives 12.5, while "M12" gives 0.
            If Math.Round(Val(cCombo.Items(i)), 5) = Math.Round(dValue, 5) Then Return i
        Next
        Return 0
    End Function

#End Region
#Region "Dialog Items"
    ''' <summary>
    ''' Copies the actions object's stored state into the controls. Any exception inside the Try
    ''' stops at that point and leaves the remaining controls untouched, but the unit label below is
    ''' always updated.
    ''' </summary>
    Private Sub UpdateDialogItems()
        Dim strSel_KEY As String = ""
        Dim strSel_SUBKEY As String = ""
        Dim strTMP As String = ""
        Dim i As Integer
        Dim dValue As Double
        Dim index As Integer

        Try
            '
            If ComboType.Items.Count - 1 >= m_cLibActions.IDType Then
                ComboType.SelectedIndex = m_cLibActions.IDType
            Else
                ComboType.SelectedIndex = 0
            End If

            ComboKey.SelectedItem = m_cLibActions.KeyCode

            If m_cLibActions.SubKeyCode1 <> "" Then
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then
                        '
                        '-- sinc
                        dValue = Val(m_cLibActions.SubKeyCode1.Replace(",", "."))
                        ' The stored sub-key may use a comma decimal; after it is replaced with a
                        ' point, Val parses "12,5" as 12.5. The value is then converted from page
                        ' units to the dialog's unit so that SynchCombo can compare it with the
                        ' combo items.
                        dValue = (New UnitUtils).ConvertUnits(m_cLibActions.Shape.page, dValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, m_cLibActions.UnitOfMeasure)
                        i = SynchCombo(ComboSubKey1, dValue)
                        If i >= 0 Then ComboSubKey1.SelectedIndex = i
                    End If
                Else
                    ' Editable combos take the stored text as it is, even if it is not one of the
                    ' list items.
                    ComboSubKey1.Text = m_cLibActions.SubKeyCode1
                End If
            End If
            '
            If m_cLibActions.SubKeyCode2 <> "" Then
                ' Same synchronisation as the first sub-key: comma to point, page units to the
                ' dialog's unit, then a numeric match against the items.
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then
                        '-- sinc
                        dValue = Val(m_cLibActions.SubKeyCode2.Replace(",", "."))
                        dValue = (New UnitUtils).ConvertUnits(m_cLibActions.Shape.page, dValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, m_cLibActions.UnitOfMeasure)
                        i = SynchCombo(ComboSubKey2, dValue)
                        If i >= 0 Then ComboSubKey2.SelectedIndex = i
                    End If
                Else
                    ComboSubKey2.Text = m_cLibActions.SubKeyCode2
                End If
            End If
            '
            If m_cLibActions.SubKeyCode3 <> "" Then
                ' Same synchronisation as the first sub-key, applied to the third combo.
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then
                        '-- sinc
                        dValue = Val(m_cLibActions.SubKeyCode3.Replace(",", "."))
                        dValue = (New UnitUtils).ConvertUnits(m_cLibActions.Shape.page, dValue, UnitUtils.ICUnit.UNIT_PAGEUNITS, m_cLibActions.UnitOfMeasure)
                        i = SynchCombo(ComboSubKey3, dValue)
                        If i >= 0 Then ComboSubKey3.SelectedIndex = i
                    End If
                Else
                    ComboSubKey3.Text = m_cLibActions.SubKeyCode3
                End If
            End If
            '
            txtPN.Text = m_cLibActions.PartNumber
            ' The index set next fires ComboPNMode_SelectedIndexChanged, which enables or locks
            ' these two text boxes to match the stored mode.
            txtDescr.Text = m_cLibActions.Description
            '
            ComboPNMode.SelectedIndex = m_cLibActions.PartNumberAuto
            '
            ToggleBOM.Checked = m_cLibActions.AddToBOM
            TogglePartNameUsingDescr.Checked = m_cLibActions.PartNameUsingDescr
            '
            ' Material
            If m_cLibActions.Material <> "" Then
                ' Materials are matched by their display text; when no match is found, the
                ' selection made by the type handler stays as it is.
                If ComboMaterial.Items.Count > 0 Then
                    For i = 0 To ComboMaterial.Items.Count - 1
                        If ComboMaterial.Items(i).ToString = m_cLibActions.Material Then
                            ComboMaterial.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
        End Try

        '
        '-------------------------------------------------------------------
        If m_cLibActions.UnitOfMeasure = UnitUtils.ICUnit.UNIT_MILLIMETERS Then
            ' Only millimetres and inches change the label; any other unit leaves whatever text it
            ' already had.
            lblUOM.Text = My.Resources.SN_UNITMM
        ElseIf m_cLibActions.UnitOfMeasure = UnitUtils.ICUnit.UNIT_INCHES Then
            lblUOM.Text = My.Resources.SN_UNITICHES
        End If
    End Sub
#End Region
#Region "ComboNormativo"
    ''' <summary>
    ''' Reloads the type list for the newly chosen standard. When that standard has no copy of the
    ''' shape's data file, the selection reverts to the first standard and nothing else changes.
    ''' </summary>
    Private Sub ComboNorma_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboNorma.SelectedIndexChanged
        Dim sDataFile As String
        Dim sFolderData As String
        Dim sFileData As String

        sFileData = Utils.GetDataFile(m_cLibActions.Shape)
        sDataFile = ComboNorma.SelectedItem & "\" & sFileData
        StatusLabel.Text = sDataFile
        '
        ' ToolTip = FileName
        sFolderData = Utils.GetLibraryFolder
        If Not sFolderData.EndsWith("\") Then sFolderData = sFolderData & "\"
        '
        sFileData = sFolderData & sDataFile
        '
        ' Check after change.
        If Not IO.File.Exists(sFileData) Then
            ' This assignment re-enters the handler for the first standard. If that standard also
            ' lacks the file, the second pass assigns index 0 again, which is no change and raises
            ' no event, so the recursion stops.
            ComboNorma.SelectedIndex = 0    ' best effort
            Exit Sub
        End If
        StatusLabel.ToolTipText = sFileData
        '
        ' 
        If DataUtils.populateComboNormative(sDataFile, ComboType) Then
            ' Selecting the first type fires ComboType_SelectedIndexChanged. The buttons are
            ' re-enabled here because a readable standard is now loaded.
            ComboType.SelectedIndex = 0
            btnApply.Enabled = True
            btnOK.Enabled = True
        End If
        '
    End Sub
#End Region
#Region "Combos"
    ''' <summary>
    ''' Loads the selected type's parameter table into GridData, reloads the materials while keeping
    ''' the previous one by name, and refills ComboKey while keeping the previous key by prefix
    ''' match. The parameters grid is cleared so that the key handler rebuilds it.
    ''' </summary>
    Private Sub ComboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboType.SelectedIndexChanged
        Dim oLibraryData As LibraryData = ComboType.SelectedItem
        ' SelectedItem is a LibraryData object whose FileParameters is relative to the standard's
        ' folder.
        Dim sDataFile As String = ComboNorma.SelectedItem & "\" & oLibraryData.FileParameters
        Dim sFolderData As String
        Dim sFileData As String
        Dim strMatSel As String
        Dim idx As Integer
        Dim strTmp As String
        '
        sFileData = Utils.GetLibraryFolder
        If Not sFileData.EndsWith("\") Then sFileData = sFileData & "\"
        '
        sFolderData = sFileData & sDataFile
        StatusLabelDatFile.Text = sDataFile
        ' The tooltip holds the full path, which StatusLabelDatFile_Click opens for editing.
        StatusLabelDatFile.ToolTipText = sFolderData
        '
        ' Copy the image...
        updatePicturePreview(sDataFile)
        '
        ' Chiave
        strTmp = ComboKey.SelectedItem
        '
        ' Pulisci
        GridParams.Rows.Clear()
        ' The grid is reset to one blank row; PopulateGridParams adds more rows as it needs them.
        GridParams.Rows.Add(1)
        GridData.Rows.Clear()
        '
        If (DataUtils.populateGridData(sDataFile, GridData, m_cLibActions.UnitOfMeasure)) Then
            '
            strMatSel = ""
            ' The current material name is captured before the list is reloaded for the new type,
            ' so the same material can be selected again if the new list contains it.
            If Not ComboMaterial.SelectedItem Is Nothing Then strMatSel = ComboMaterial.SelectedItem.ToString
            Dim sFolderMat As String = Utils.GetMaterialFolder
            '
            DataUtils.populateComboMaterial((sFolderMat & oLibraryData.FileMaterial), ComboMaterial)
            '
            If strMatSel <> "" Then
                idx = ComboMaterial.FindStringExact(strMatSel)
                If idx >= 0 Then
                    ComboMaterial.SelectedIndex = idx
                Else
                    ' When the previous material does not exist for this type, the first material
                    ' is used.
                    If ComboMaterial.Items.Count > 0 Then ComboMaterial.SelectedIndex = 0
                End If
            Else
                '
                If ComboMaterial.Items.Count > 0 Then ComboMaterial.SelectedIndex = 0
            End If
            '
            ' Metti il code selezionato per primo
            lblKey.Text = GridData.Columns(0).Name
            ' ComboKey receives the first-column value of every GridData row, and lblKey has just
            ' taken that column's header.
            populateComboKey()
            If ComboKey.Items.Count > 0 Then
                If strTmp <> "" Then
                    ' FindString is a case-insensitive prefix match, so a previous key "M1" also
                    ' matches "M10" if that entry comes first in the list.
                    idx = ComboKey.FindString(strTmp)
                    If idx >= 0 Then
                        ComboKey.SelectedIndex = idx
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If
        Else
            ' populateGridData reported failure; the type, key and material combos keep their
            ' previous contents.
            MessageBox.Show("Error reading file: " & sDataFile, "IPROLibrary", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        '
    End Sub
    ''' <summary>
    ''' Rebuilds the sub-key lists for the newly selected key row and keeps each previous sub-key
    ''' choice when a prefix match exists, otherwise using the first item. GridParams is rebuilt
    ''' afterwards unless Load is still initialising.
    ''' </summary>
    Private Sub ComboKey_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboKey.SelectedIndexChanged
        Dim strSel_SUBKEY1 As String = ""
        Dim strSel_SUBKEY2 As String = ""
        Dim strSel_SUBKEY3 As String = ""
        Dim idx As Integer
        Dim strTmp As String

        ' Previous choices are read before populateComboSubKey clears the three lists.
        If Not ComboSubKey1.SelectedItem Is Nothing Then strSel_SUBKEY1 = ComboSubKey1.SelectedItem
        If Not ComboSubKey2.SelectedItem Is Nothing Then strSel_SUBKEY2 = ComboSubKey2.SelectedItem
        If Not ComboSubKey3.SelectedItem Is Nothing Then strSel_SUBKEY3 = ComboSubKey3.SelectedItem

        '
        If populateComboSubKey() Then
            ' Update selection
            '
            If strSel_SUBKEY1 <> "" Then
                idx = ComboSubKey1.FindString(strSel_SUBKEY1)
                If idx >= 0 Then
                    ComboSubKey1.SelectedIndex = idx
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If
                End If
            Else
                ' With no previous choice, a list-only combo selects its first item, while an
                ' editable combo gets the first item's text without a selected index.
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then ComboSubKey1.SelectedIndex = 0
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.Text = ComboSubKey1.Items(0)
                    End If
                End If
            End If
            '
            If strSel_SUBKEY2 <> "" Then
                idx = ComboSubKey2.FindString(strSel_SUBKEY2)
                If idx >= 0 Then
                    ComboSubKey2.SelectedIndex = idx
                Else
                    If ComboSubKey2.Items.Count > 0 Then ComboSubKey2.SelectedIndex = 0
                End If
            Else
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then ComboSubKey2.SelectedIndex = 0
                Else
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.Text = ComboSubKey2.Items(0)
                    End If
                End If
            End If
            '
            If strSel_SUBKEY3 <> "" Then
                idx = ComboSubKey3.FindString(strSel_SUBKEY3)
                If idx >= 0 Then
                    ComboSubKey3.SelectedIndex = idx
                Else
                    If ComboSubKey3.Items.Count > 0 Then ComboSubKey3.SelectedIndex = 0
                End If
            Else
                ' upd on si
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then ComboSubKey3.SelectedIndex = 0
                Else
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.Text = ComboSubKey3.Items(0)
                    End If
                End If
            End If

            '
        End If
        '
        If m_bOnInit Then Exit Sub

        ' Runs after the sub-key combos are set, because PopulateGridParams reads their Text for
        ' bracketed columns.
        PopulateGridParams()
    End Sub
    ''' <summary>
    ''' Shared by all three sub-key combos. Only list-only combos act here: their Text is set from
    ''' the chosen item, because PopulateGridParams reads Text. Editable combos are handled on
    ''' Validating instead, once typing is finished.
    ''' </summary>
    Private Sub ComboSubKeys_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboSubKey2.SelectedIndexChanged, ComboSubKey3.SelectedIndexChanged, ComboSubKey1.SelectedIndexChanged
        Dim cComboBox As ComboBox
        '
        Try
            cComboBox = CType(sender, ComboBox)
            '
            If cComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
                cComboBox.Text = cComboBox.SelectedItem
                '
                If m_bOnInit Then Exit Sub
                PopulateGridParams()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For an editable sub-key combo, the typed text is pushed into SelectedItem and the grid is
    ''' rebuilt when focus leaves, so a typed value reaches GridParams. Cancel is never set, so
    ''' focus always moves on, and errors are swallowed.
    ''' </summary>
    Private Sub ComboSubKeys_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ComboSubKey2.Validating, ComboSubKey3.Validating, ComboSubKey1.Validating
        Dim cComboBox As ComboBox
        '
        Try
            cComboBox = CType(sender, ComboBox)
            '
            If cComboBox.DropDownStyle = ComboBoxStyle.DropDown Then
                cComboBox.SelectedItem = cComboBox.Text
                PopulateGridParams()
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Utilities Dialog"
    ''' <summary>
    ''' Index 0 locks both fields, 1 unlocks both, 2 unlocks only the description and 3 unlocks only
    ''' the part number. The WhiteSmoke background marks a locked field.
    ''' </summary>
    Private Sub ComboPNMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboPNMode.SelectedIndexChanged
        If ComboPNMode.SelectedIndex = 0 Then
            txtDescr.Enabled = False
            txtPN.Enabled = False
            '
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then
            txtDescr.Enabled = True
            txtPN.Enabled = True
            '
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            txtDescr.Enabled = True
            txtPN.Enabled = False
            '
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            txtDescr.Enabled = False
            txtPN.Enabled = True
            '
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub
#End Region
#Region "Buttons"
    ' ------------------------------------------------------------------
    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim IPROLic As New IPROMain.IPROLic(m_cLibActions.Element.Application)
        IPROLic.showInformations(Utils.GetAppFolder & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        IPROLic = Nothing
    End Sub
    '------------------------------------------------------------------------------
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing raises FormClosed, which deletes the shape when neither Apply nor OK has been
        ' used.
        Me.Close()
    End Sub
    Private Sub btnTriBall_Click(sender As Object, e As EventArgs) Handles btnTriBall.Click
        ' Focus goes to the host window first so that the posted key-down, with key code 121, is
        ' handled there. PostMessage returns immediately.
        Dim hWin As Integer = m_cLibActions.Shape.application.HWND
        apiSetFocus(hWin)
        apiPostMessage(hWin, WM_KEYDOWN, 121, Nothing)
    End Sub
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' After Apply, m_bOnEdit becomes True, so a later Cancel or close keeps the shape. The
        ' settings are stored in a section named after the shape's data file.
        UpdateComponent()
        Me.m_bOnEdit = True
        Dim sFileData As String = Utils.GetDataFile(m_cLibActions.Shape)
        saveSettings(sFileData)
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Same steps as Apply, followed by closing the form; because m_bOnEdit is now True,
        ' FormClosed does not delete the shape.
        UpdateComponent()
        Me.m_bOnEdit = True
        Dim sFileData As String = Utils.GetDataFile(m_cLibActions.Shape)
        saveSettings(sFileData)
        Me.Close()
    End Sub

#End Region
#Region "Update Component Shape Params"
    ''' <summary>
    ''' Applies the params grid to the shape, copies every dialog control into the actions object,
    ''' builds the custom-data array from GridCustom, recomputes the BOM fields, then shows the
    ''' resulting part number and description and redraws the shape and page.
    ''' </summary>
    Private Sub UpdateComponent()
        Dim oArray() As tCustomData
        Dim i As Integer

        ' The grid parameters are written into the shape first, so that everything computed below
        ' is based on the updated geometry.
        m_cLibActions.ApplyParameterUsingGrid(GridParams, Nothing)
        ' This refresh writes the element's existing custom properties back into the rows at the
        ' same indexes, so a value typed in such a row is replaced by the element's value before
        ' the array is read below.
        PopulateGridCustom()
        Dim oLibraryData As LibraryData = ComboType.SelectedItem
        Dim oMaterialData As MaterialData = ComboMaterial.SelectedItem
        '
        m_cLibActions.NormativeDir = ComboNorma.SelectedItem
        m_cLibActions.KeyCode = ComboKey.SelectedItem
        m_cLibActions.SubKeyCode1 = ComboSubKey1.Text
        m_cLibActions.SubKeyCode2 = ComboSubKey2.Text
        '
        m_cLibActions.SubKeyCode3 = ComboSubKey3.Text
        m_cLibActions.TypeDescr = oLibraryData.Name
        m_cLibActions.PartNumberAuto = ComboPNMode.SelectedIndex
        m_cLibActions.AddToBOM = ToggleBOM.Checked
        m_cLibActions.FileData = oLibraryData.FileParameters
        m_cLibActions.FileMaterial = oLibraryData.FileMaterial
        m_cLibActions.IDType = ComboType.SelectedIndex
        m_cLibActions.AuthoredState = ToggleAuthored.Checked
        '
        If Not oMaterialData Is Nothing Then
            m_cLibActions.Material = oMaterialData.Name
            m_cLibActions.Density = oMaterialData.Density
        End If

        m_cLibActions.PartNameUsingDescr = TogglePartNameUsingDescr.Checked
        m_cLibActions.SchemaPN = oLibraryData.CodeSchema
        ' In mode 0 neither field is copied from the text boxes; modes 1 to 3 copy only the fields
        ' that ComboPNMode_SelectedIndexChanged left editable.
        m_cLibActions.SchemaDescr = oLibraryData.DescrSchema
        '
        If ComboPNMode.SelectedIndex = 1 Then
            ' PN and Descr are customized
            m_cLibActions.PartNumber = txtPN.Text
            m_cLibActions.Description = txtDescr.Text
        ElseIf ComboPNMode.SelectedIndex = 2 Then
            m_cLibActions.Description = txtDescr.Text
        ElseIf ComboPNMode.SelectedIndex = 3 Then
            m_cLibActions.PartNumber = txtPN.Text
        End If
        '
        m_cLibActions.Shape.AuthoredState = m_cLibActions.AuthoredState

        ' ReDim takes an upper bound, so 25 rows produce 26 elements; the extra last element keeps
        ' its default value.
        ReDim oArray(GridCustom.RowCount)
        '
        If Not oArray Is Nothing Then
            For i = 0 To GridCustom.Rows.Count - 1
                oArray(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                oArray(i).strValue = GridCustom.Rows(i).Cells(1).Value
            Next
        End If
        m_cLibActions.CustomData = oArray

        m_cLibActions.SetBOMInformations(True)  ' UPPER Case
        '
        ' In any case it adjust Description and PN
        txtPN.Text = m_cLibActions.PartNumber
        txtDescr.Text = m_cLibActions.Description

        ' The shape is updated first and then its page, so the view is redrawn with the new
        ' parameters.
        m_cLibActions.Shape.update()
        m_cLibActions.Shape.page.update()
    End Sub
#End Region
#Region "Utilities Dialog"
    ''' <summary>
    ''' Adds every subfolder of the library folder as a standard. It returns True only when at least
    ''' one folder was added; it returns False for an empty folder, or after showing the error when
    ''' the folder cannot be read.
    ''' </summary>
    Private Function populateComboNorme() As Boolean
        Dim dirInfo As DirectoryInfo
        Dim dirInfoArray As DirectoryInfo()
        Dim p As Integer
        Dim sFolder As String

        sFolder = Utils.GetLibraryFolder
        '
        dirInfo = New DirectoryInfo(sFolder)
        '
        If Not dirInfo Is Nothing Then
            Try
                ComboNorma.Items.Clear()
                ' GetDirectories throws when the folder does not exist; the Catch shows the
                ' message and returns False.
                dirInfoArray = dirInfo.GetDirectories()
                For p = 0 To dirInfoArray.Length - 1
                    ComboNorma.Items.Add(dirInfoArray(p).Name)
                    ' The result is set inside the loop, so with zero subfolders the function
                    ' keeps its default of False.
                    populateComboNorme = True
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "IPROLibrary", MessageBoxButtons.OK, MessageBoxIcon.Error)
                populateComboNorme = False
            End Try
        End If
        '
    End Function
    '
    Private Sub updatePicturePreview(ByVal strFileData As String)
        ' Shows the .jpg image that has the same path and name as the given data file, relative to
        ' the library folder, and leaves the preview empty when no such image exists.
        Dim sFileData As String
        Dim sFileImg As String
        Dim sFolder As String
        '
        If PicPreview.Image IsNot Nothing Then PicPreview.Image.Dispose()
        ' The old image is disposed first, because Image.FromFile keeps its file open until the
        ' image is disposed.
        PicPreview.Image = Nothing
        '
        sFolder = Utils.GetLibraryFolder
        sFileData = sFolder & "\" & strFileData
        '
        sFileImg = IO.Path.ChangeExtension(sFileData, ".jpg")
        If My.Computer.FileSystem.FileExists(sFileImg) Then
            PicPreview.Image = Image.FromFile(sFileImg)
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' One item per GridData row, taken from its first cell, in row order; later lookups match on
    ''' this first-cell value.
    ''' </summary>
    Private Sub populateComboKey()
        Dim i As Integer
        ComboKey.Items.Clear()
        If GridData.Rows.Count > 0 Then
            For i = 0 To GridData.Rows.Count - 1
                ComboKey.Items.Add(GridData.Rows(i).Cells(0).Value)
                '
            Next
        End If
    End Sub
    ''' <summary>
    ''' Finds the GridData row of the selected key and scans its cells from left to right. Each cell
    ''' starting with "[" fills the next sub-key combo in order, and bracketed cells beyond the
    ''' third are ignored. It returns True only if an item was added, then arranges the layout for
    ''' however many combos are filled.
    ''' </summary>
    Private Function populateComboSubKey() As Boolean
        Dim strSearch As String
        Dim strSearchIDX As Integer
        Dim strTMP As String
        Dim aSplit() As String
        Dim delimiterChars As Char()
        Dim h As Integer
        Dim i As Integer
        Dim c As Integer
        Dim nIndex As Integer

        ComboSubKey1.Items.Clear()
        ComboSubKey2.Items.Clear()
        ComboSubKey3.Items.Clear()

        strSearch = ComboKey.SelectedItem
        If strSearch <> "" Then
            '--------------------------------------------------
            '-- Get the row index
            strSearchIDX = -1
            For i = 0 To GridData.Rows.Count - 1
                If GridData.Rows(i).Cells(0).Value = strSearch Then
                    strSearchIDX = i
                    Exit For
                End If
            Next
            '
            If strSearchIDX >= 0 Then
                ' c counts bracketed cells; the first one found fills ComboSubKey1.
                ' PopulateGridParams counts its bracketed cells in the same order.
                c = 1 '-- 1-based 
                '-- Get Array
                delimiterChars = {";"c}
                For i = 0 To GridData.Columns.Count - 1
                    ' Convert.ToString turns an empty (Nothing) cell into "", so it is simply
                    ' skipped.
                    If Convert.ToString(GridData.Rows(strSearchIDX).Cells(i).Value).StartsWith("[") Then
                        strTMP = GridData.Rows(strSearchIDX).Cells(i).Value
                        strTMP = strTMP.Replace("[", "")
                        strTMP = strTMP.Replace("]", "")
                        'upd
                        aSplit = strTMP.Split(delimiterChars, StringSplitOptions.None)
                        '
                        ' update a seconda di c
                        Select Case c
                            Case 1
                                '--
                                lblSubKey1.Text = GridData.Columns(i).Name
                                '
                                For nIndex = 0 To aSplit.Length - 1
                                    ComboSubKey1.Items.Add(aSplit(nIndex).Trim)
                                    populateComboSubKey = True
                                Next

                                ' A column tagged "@" is a variable parameter, so its combo
                                ' becomes editable; otherwise the user must pick from the list.
                                If GridData.Columns(i).Tag = "@" Then
                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                                '
                            Case 2
                                '--
                                lblSubKey2.Text = GridData.Columns(i).Name
                                '
                                For nIndex = 0 To aSplit.Length - 1
                                    ComboSubKey2.Items.Add(aSplit(nIndex).Trim)
                                    populateComboSubKey = True
                                Next
                                '
                                If GridData.Columns(i).Tag = "@" Then
                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                                '
                            Case 3
                                '--
                                lblSubKey3.Text = GridData.Columns(i).Name
                                '
                                For nIndex = 0 To aSplit.Length - 1
                                    ComboSubKey3.Items.Add(aSplit(nIndex).Trim)
                                    populateComboSubKey = True
                                Next
                                '
                                If GridData.Columns(i).Tag = "@" Then
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                                ''
                        End Select
                        '------------------------------
                        c = c + 1
                        '
                    End If
                Next
                '
                ' Ajudst Windows...
                If ComboSubKey1.Items.Count = 0 Then
                    ' With no sub-keys, every sub-key control is hidden and the material row moves
                    ' up to the second sub-key row. GridParams starts 25 px below the material
                    ' combo, the unit and decimal labels sit 18 px above it and ComboRound 22 px
                    ' above it, and the grid's height reaches 5 px above the preview or, when the
                    ' preview is hidden, above the tab.
                    lblSubKey1.Visible = False
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey1.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    ComboSubKey1.Visible = False

                    ComboMaterial.Top = ComboSubKey2.Top
                    lblMaterial.Top = lblSubKey2.Top

                    GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                    lblUOM.Top = GridParams.Top - 18
                    lblDec.Top = GridParams.Top - 18
                    ComboRound.Top = GridParams.Top - 22

                    If TogglePreview.Checked Then
                        GridParams.Height = PicPreview.Top - GridParams.Top - 5
                    Else
                        GridParams.Height = TabData.Top - GridParams.Top - 5
                    End If
                Else
                    ' With one sub-key, the material takes the second sub-key's row; the blocks
                    ' below move it further down when a second or third sub-key exists.
                    ComboMaterial.Top = ComboSubKey2.Top
                    lblMaterial.Top = lblSubKey2.Top

                    GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                    lblUOM.Top = GridParams.Top - 18
                    lblDec.Top = GridParams.Top - 18
                    ComboRound.Top = GridParams.Top - 22

                    If TogglePreview.Checked Then
                        GridParams.Height = PicPreview.Top - GridParams.Top - 5
                    Else
                        GridParams.Height = TabData.Top - GridParams.Top - 5
                    End If

                    lblSubKey1.Visible = True
                    ComboSubKey1.Visible = True
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False

                    If ComboSubKey2.Items.Count > 0 Then
                        ' With two sub-keys, the material moves to the third sub-key's row and the
                        ' grid is laid out again under it.
                        ComboMaterial.Top = ComboSubKey3.Top
                        lblMaterial.Top = lblSubKey3.Top

                        GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                        lblUOM.Top = GridParams.Top - 18
                        lblDec.Top = GridParams.Top - 18
                        ComboRound.Top = GridParams.Top - 22

                        If TogglePreview.Checked Then
                            GridParams.Height = PicPreview.Top - GridParams.Top - 5
                        Else
                            GridParams.Height = TabData.Top - GridParams.Top - 5
                        End If

                        lblSubKey2.Visible = True
                        ComboSubKey2.Visible = True

                        If ComboSubKey3.Items.Count > 0 Then
                            ' With three sub-keys, the material sits 5 px below the third combo
                            ' and its label 2 px lower than the combo, followed by the same grid
                            ' layout.
                            ComboMaterial.Top = ComboSubKey3.Top + ComboSubKey3.Height + 5
                            lblMaterial.Top = ComboMaterial.Top + 2
                            GridParams.Top = ComboMaterial.Top + ComboMaterial.Height + 25
                            lblUOM.Top = GridParams.Top - 18
                            lblDec.Top = GridParams.Top - 18
                            ComboRound.Top = GridParams.Top - 22

                            If TogglePreview.Checked Then
                                GridParams.Height = PicPreview.Top - GridParams.Top - 5
                            Else
                                GridParams.Height = TabData.Top - GridParams.Top - 5
                            End If

                            lblSubKey3.Visible = True
                            ComboSubKey3.Visible = True
                        End If
                    End If
                End If
            End If
        End If
        '
    End Function
    ''' <summary>
    ''' Builds one GridParams row per GridData column tagged "" (constant) or "@" (variable) for the
    ''' selected key's row; other tags are skipped. Bracketed cells take their values from the
    ''' sub-key combos in order. Constant and bracketed rows are read-only, while plain variable
    ''' rows stay editable, shown in bold, and keep any nonzero value already in the grid.
    ''' </summary>
    Private Sub PopulateGridParams()
        Dim idxRowDATA As Integer
        Dim strSearch As String
        Dim i As Integer
        Dim idxRowParamsToUpDate As Integer
        Dim strCaseOfValueNotFixed As String
        '
        With GridParams
            ' Find the row corresponding to the selected KEY
            strSearch = ComboKey.SelectedItem
            idxRowDATA = -1
            For i = 0 To GridData.Rows.Count - 1
                If GridData.Rows(i).Cells(0).Value = strSearch Then
                    idxRowDATA = i
                    Exit For
                End If
            Next
            '
            If idxRowDATA >= 0 Then
                '
                ' Populate GRID starting from GridData.rowDATA
                '
                idxRowParamsToUpDate = 0    ' Inizio scrittura dati da tabella Params Grid
                ' Counts the bracketed cells met so far, so that the nth bracketed column shows
                ' the text of the nth sub-key combo, in the same order populateComboSubKey used to
                ' fill them.
                strCaseOfValueNotFixed = 1 ' positionSubCombo 
                '
                For i = 0 To GridData.Columns.Count - 1
                    ' An untagged column, whose Tag is Nothing, compares equal to "" in VB, so it
                    ' is treated as constant.
                    If GridData.Columns(i).Tag = "" Then
                        ' Constant Parameters,
                        If idxRowParamsToUpDate >= .Rows.Count Then
                            .Rows.Add(1)
                        End If
                        .Rows(idxRowParamsToUpDate).Cells(0).Value = GridData.Columns(i).Name
                        '
                        Dim strTmp As String = GridData.Rows(idxRowDATA).Cells(i).Value
                        ' An empty data cell adds no row and does not advance the row index, so
                        ' the next parameter uses that row.
                        If Not strTmp Is Nothing Then
                            If strTmp.StartsWith("[") Then
                                Select Case strCaseOfValueNotFixed
                                    Case 1 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey1.Text
                                    Case 2 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey2.Text
                                    Case 3 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey3.Text
                                End Select
                                strCaseOfValueNotFixed = strCaseOfValueNotFixed + 1
                            Else
                                .Rows(idxRowParamsToUpDate).Cells(1).Value = GridData.Rows(idxRowDATA).Cells(i).Value
                            End If
                            .Rows(idxRowParamsToUpDate).Cells(1).ReadOnly = True                          ' Constant parameters cannot be modified!
                            idxRowParamsToUpDate = idxRowParamsToUpDate + 1           ' Incremento indice da aggiornare PARAMS
                        End If
                        '
                    ElseIf GridData.Columns(i).Tag = "@" Then
                        ' Variable Parameters,
                        If idxRowParamsToUpDate >= .Rows.Count Then
                            .Rows.Add(1)
                        End If
                        .Rows(idxRowParamsToUpDate).Cells(0).Value = GridData.Columns(i).Name                   'Aggiornamento Nome Parametro
                        '
                        Dim strTmp As String = GridData.Rows(idxRowDATA).Cells(i).Value
                        If Not strTmp Is Nothing Then
                            If strTmp.StartsWith("[") Then
                                Select Case strCaseOfValueNotFixed
                                    Case 1 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey1.Text
                                    Case 2 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey2.Text
                                    Case 3 : .Rows(idxRowParamsToUpDate).Cells(1).Value = ComboSubKey3.Text
                                End Select
                                strCaseOfValueNotFixed = strCaseOfValueNotFixed + 1
                                ' A bracketed variable is locked in the grid because its value is
                                ' chosen through the sub-key combo instead.
                                .Rows(idxRowParamsToUpDate).Cells(1).ReadOnly = True
                                idxRowParamsToUpDate = idxRowParamsToUpDate + 1           ' Incremento indice da aggiornare PARAMS
                            Else
                                ' upd
                                If idxRowParamsToUpDate >= .Rows.Count Then
                                    .Rows.Add(1)
                                End If
                                .Rows(idxRowParamsToUpDate).Cells(0).Value = GridData.Columns(i).Name                   'Aggiornamento Nome Parametro
                                '
                                ' Recupero valore in shape se non c'era.
                                If Val(.Rows(idxRowParamsToUpDate).Cells(1).Value) = 0 Then
                                    .Rows(idxRowParamsToUpDate).Cells(1).Value = GridData.Rows(idxRowDATA).Cells(i).Value
                                End If
                                '
                                .Rows(idxRowParamsToUpDate).Cells(1).ReadOnly = False
                                ' The bold font marks the values the user may edit.
                                .Rows(idxRowParamsToUpDate).Cells(1).Style.Font = New Font(.Font, FontStyle.Bold)

                                idxRowParamsToUpDate = idxRowParamsToUpDate + 1
                            End If
                        End If
                    End If

                Next
                '
                .Refresh()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Copies the element's custom properties into GridCustom, each pair into the row at the same
    ''' index. Pairs with an empty name or value leave their row untouched, and a failure on one
    ''' property skips only that property.
    ''' </summary>
    Private Sub PopulateGridCustom()
        Dim oCusData As interop.ICApiIronCAD.IZCustomPropMgr
        Dim i As Integer
        Dim strName As String
        Dim strValue As String
        Dim obj As Object

        Try
            oCusData = m_cLibActions.Element.CustomPropMgr(True)
            For i = 0 To oCusData.Count - 1
                strName = ""
                strValue = ""
                Try
                    ' The value comes back through an Object argument and is then converted to a
                    ' String.
                    obj = strValue
                    oCusData.GetAt(i, strName, obj)
                    strValue = obj

                    If strName <> "" And strValue <> "" Then
                        '
                        If i >= GridCustom.RowCount - 1 Then
                            GridCustom.Rows.Add(5)
                            '
                        End If
                        GridCustom.Rows(i).Cells(0).Value = strName
                        GridCustom.Rows(i).Cells(1).Value = strValue
                    End If
                Catch ex As Exception
                End Try
            Next
            '
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gives GridCustom two fill-width columns with localized headers and 25 blank rows. Users
    ''' cannot add rows, so those rows, plus the ones PopulateGridCustom adds, are the only ones
    ''' that UpdateComponent can store. Calling it again clears all existing rows.
    ''' </summary>
    Private Sub initGridCustom()
        Dim cGridData As DataGridView = GridCustom

        With cGridData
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
        cGridData = Nothing
        '
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Sets up GridParams with two fill-width columns and localized headers; both columns start
    ''' read-only, and PopulateGridParams sets the ReadOnly flag of each value cell.
    ''' </summary>
    Private Sub initGridParams()
        Dim cGridData As DataGridView = GridParams

        With cGridData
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

            .Columns(0).Name = My.Resources.SN_PARAMETERS
            .Columns(1).Name = My.Resources.SN_VALUES
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .ClearSelection()
            .Refresh()
        End With
        cGridData = Nothing
        '
        Exit Sub
    End Sub
    '
    Private Sub getSettings(ByVal strFileIni As String)
        ' Restores the last choices for one data file in cascade order (type, key, sub-keys,
        ' material), because each selection repopulates the next combo. A stored index that is out
        ' of range throws, and the Try then skips every later setting.
        Dim i As Integer

        Try
            ' The default 0 means a data file with no saved section starts on its first type and
            ' first key.
            ComboType.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxType", 0))
            ComboKey.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxPrimaryKey", 0))
            '
            If ComboSubKey1.Items.Count > 0 Then ComboSubKey1.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey1", 0))
            If ComboSubKey2.Items.Count > 0 Then ComboSubKey2.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey2", 0))
            If ComboSubKey3.Items.Count > 0 Then ComboSubKey3.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey3", 0))
            '
            If ComboMaterial.Items.Count > 0 Then ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", strFileIni, "IdxMaterial", 0))
            '
            ToggleBOM.Checked = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "AddToBOM", 1))
            '
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "PNMode", 0))
            ' The part-number mode and the toggles are shared across all data files because they
            ' are stored under "Dialog".
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-IPROLibrary", "Dialog", "PartNameUsingDescr", 0)
            '
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the window geometry and global toggles, and writes the combo indexes into a section
    ''' named after the data file, which getSettings reads back. Sub-key and material indexes are
    ''' written only when something is selected, so -1 is never stored.
    ''' </summary>
    Private Sub saveSettings(ByVal strFileIni As String)
        Try
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "Left", Me.Left)
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "Height", Me.Height)
            SaveSetting("IronPROXT-IPROLibrary", "Norma", "Name", ComboNorma.SelectedItem)
            ' CInt(True) is -1, which reads back as a nonzero value and therefore as checked.
            SaveSetting("IronPROXT-IPROLibrary", "AuthoredState", "State", CInt(ToggleAuthored.Checked))
            ' The Boolean is stored as text, and Load converts it back implicitly.
            SaveSetting("IronPROXT-IPROLibrary", "ShowPreview", "State", m_bPreviewVisible)
            SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxType", ComboType.SelectedIndex)
            SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxPrimaryKey", ComboKey.SelectedIndex)

            If ComboSubKey1.Items.Count > 0 And ComboSubKey1.SelectedIndex >= 0 Then SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey1", ComboSubKey1.SelectedIndex)
            If ComboSubKey2.Items.Count > 0 And ComboSubKey2.SelectedIndex >= 0 Then SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey2", ComboSubKey2.SelectedIndex)
            If ComboSubKey3.Items.Count > 0 And ComboSubKey3.SelectedIndex >= 0 Then SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxSubKey3", ComboSubKey3.SelectedIndex)
            '
            If ComboMaterial.Items.Count > 0 And ComboMaterial.SelectedIndex >= 0 Then SaveSetting("IronPROXT-IPROLibrary", strFileIni, "IdxMaterial", ComboMaterial.SelectedIndex)
            '
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "AddToBOM", CInt(ToggleBOM.Checked))
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "PNMode", ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-IPROLibrary", "Dialog", "PartNameUsingDescr", CInt(TogglePartNameUsingDescr.Checked))
            ' The rounding index is global, not per data file; Load reads it from the "Length"
            ' section.
            SaveSetting("IronPROXT-IPROLibrary", "Length", "Decimals", ComboRound.SelectedIndex)
            '
        Catch ex As Exception
        End Try
    End Sub
    ''
#End Region
    ' --------------------------------------------------------------------------------
    Private Function updateDialogGridByShapeParameters() As Boolean
        ' Overwrites GridParams values with the shape's own parameter values, matched by name.
        ' Lengths are converted from page units to the dialog's unit, and every value is rounded
        ' to the application's dialog precision. It returns True when at least one parameter
        ' matched, and False when there is no shape or no parameter matched.
        Dim ic As interop.ICApiIronCAD.IZBaseAppOptions
        Dim oParam
        Dim NumOfPramsInShape As Integer
        Dim i, j, h As Integer
        Dim ParamIndexInShape As Long
        Dim strParamName As String
        Dim oParamValue As Double
        Dim idxInGrid As Integer
        Dim idxColumn As Integer
        Dim dVal As Double
        Dim oUnit As UnitUtils

        ' Without a shape, the table values already in the grid are left as they are.
        If m_cLibActions.Shape Is Nothing Then Exit Function

        ic = CType(m_cLibActions.ICBaseApp, interop.ICApiIronCAD.IZBaseAppOptions)
        '
        Dim _DIALOG_PRECISION As Integer = ic.General.DialogPrecision
        '
        Dim oParamsArray As New ArrayList

        '-- get params in shape
        If ParamUtils.GetParamsInShape(m_cLibActions.Shape, oParamsArray, True) Then
            ' recupero parametri nella shape
            ' li confronto con i parametri nella tabella e li popolo con i valori nella shape
            idxInGrid = 0
            idxColumn = 0

            For h = 0 To oParamsArray.Count - 1
                oParam = oParamsArray(h)
                ' Parameters are enumerated from 1; GetParameterAt maps that position to the index
                ' used by the name and value lookups.
                For j = 1 To oParam.NumberOfParameters
                    ParamIndexInShape = oParam.GetParameterAt(j)
                    strParamName = oParam.ParameterName(ParamIndexInShape)
                    '
                    ' Ciclo su parametri che sono nella tabella della shape estratto dalla shape
                    For i = 0 To GridParams.Rows.Count - 1
                        ' Column 0 holds names and column 1 holds values; only the first row with
                        ' a matching name is updated.
                        If strParamName = GridParams.Rows(i).Cells(idxColumn).Value Then
                            ' leggo valore numerico parametro
                            oParamValue = oParam.Parametervalue(ParamIndexInShape)
                            ' valuto il tipo del parametro (linear, angular, mass...)
                            If oParam.ParameterType(ParamIndexInShape) = DordaTra.EyeParameterTypes.triParameterTypeLength Then
                                'Se è una distanza(length) effettuo la conversione nell'unità di misura della pagina
                                oUnit = New UnitUtils
                                oParamValue = oUnit.ConvertUnits(m_cLibActions.Shape.page, oParam.Parametervalue(ParamIndexInShape), ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, m_cLibActions.UnitOfMeasure)
                            End If
                            GridParams.Rows(i).Cells(idxColumn + 1).Value = Math.Round(oParamValue, _DIALOG_PRECISION)
                            idxInGrid = idxInGrid + 1
                            updateDialogGridByShapeParameters = True
                            '
                            Exit For
                        End If
                    Next i
                Next j
            Next h
        End If
    End Function
    '
    Private Sub TogglePreview_CheckedChanged(sender As Object, e As EventArgs) Handles TogglePreview.CheckedChanged
        ' Ignored until the checkbox has been created, so early Checked assignments do not resize
        ' anything; Load calls this handler directly at the end to apply the layout once.
        If Not TogglePreview.Created Then Exit Sub
        '
        m_bPreviewVisible = TogglePreview.Checked
        '
        If TogglePreview.Checked Then
            ' The grid stretches to 5 px above the preview, or to 5 px above the tab when the
            ' preview is hidden, the same rule populateComboSubKey uses.
            GridParams.Height = PicPreview.Top - GridParams.Top - 5
            PicPreview.Visible = True
        Else
            PicPreview.Visible = False
            GridParams.Height = TabData.Top - GridParams.Top - 5
        End If
    End Sub
    '
    Private Sub StatusLabelDatFile_Click(sender As Object, e As EventArgs) Handles StatusLabelDatFile.Click
        ' Opens the type's data file in Notepad with the "runas" verb, which asks for elevation. A
        ' refused prompt or any other failure is swallowed.
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
            Try
                Dim myInfo As New ProcessStartInfo("notepad.exe")
                myInfo.Arguments = StatusLabelDatFile.ToolTipText
                myInfo.Verb = "runas"
                Process.Start(myInfo)
            Catch ex As Exception
            End Try
        End If
    End Sub
    '
    Private Sub StatusLabel_Click(sender As Object, e As EventArgs) Handles StatusLabel.Click
        ' Opens the shape's data file in the selected standard, whose full path was stored in the
        ' tooltip by Load or ComboNorma_SelectedIndexChanged.
        If My.Computer.FileSystem.FileExists(StatusLabel.ToolTipText) Then
            Try
                Dim myInfo As New ProcessStartInfo("notepad.exe")
                myInfo.Arguments = StatusLabel.ToolTipText
                myInfo.Verb = "runas"
                Process.Start(myInfo)
            Catch ex As Exception
            End Try
        End If
    End Sub
    '
    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        ' The settings dialog is modal and is disposed as soon as it closes.
        Dim dlg As New dlgSettings
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub
    '
    Private Sub btnSetParamsAndAttachment_Click(sender As Object, e As EventArgs) Handles btnSetParamsAndAttachment.Click
        ' Copies every parameter of the placed component onto the hit shape, or onto its parent
        ' when the assembly toggle is on, as length parameters. It then creates an axes connector
        ' on the target element, named after the component's first connector and placed at the
        ' component's position combined with the inverse of the target's transform to its parent.
        Dim oDropConnMgr As interop.ICApiIronCAD.IZConnectorMgr
        Dim oTargetConnMgr As interop.ICApiIronCAD.IZConnectorMgr
        Dim ConnName As String
        Dim oElement As interop.ICApiIronCAD.IZElement
        Dim oSceneElem As interop.ICApiIronCAD.IZSceneElement
        Dim mtxElemToParent As interop.ICApiIronCAD.ZMathMatrix
        Dim mtxConn As interop.ICApiIronCAD.ZMathMatrix
        Dim dX As Double, dY As Double, dZ As Double
        Dim oSh As Object
        Dim Params As ArrayList
        Dim cParam As Object
        Dim i As Integer
        Dim j As Integer
        Dim ParamIndexInShape As Long
        Dim strParamName As String
        Dim oParamValue As Double
        '
        If Not m_cLibActions.HitShape Is Nothing Then
            oSh = m_cLibActions.HitShape
            If ToggleUseAssembly.Checked Then
                Try
                    Dim oSceneUtils As SceneUtils
                    oSceneUtils = New SceneUtils
                    ' The parent is used only when it exists and has a nonempty name; otherwise,
                    ' or on any error, the hit shape itself is the target.
                    oSh = oSceneUtils.GetShapeParent(m_cLibActions.HitShape)
                Catch ex As Exception
                End Try
                '
                Try
                    If oSh Is Nothing Then
                        oSh = m_cLibActions.HitShape
                    End If

                    If oSh.name = "" Then
                        oSh = m_cLibActions.HitShape
                    End If

                Catch ex As Exception
                    oSh = m_cLibActions.HitShape
                End Try

            End If
            '
            Params = New ArrayList
            ParamUtils.GetParamsInShape(m_cLibActions.Shape, Params, False)
            '
            For i = 0 To Params.Count - 1
                cParam = Params(i)
                For j = 1 To cParam.NumberOfParameters
                    ParamIndexInShape = cParam.GetParameterAt(j)
                    strParamName = cParam.ParameterName(ParamIndexInShape)
                    oParamValue = cParam.Parametervalue(ParamIndexInShape)
                    '
                    If strParamName <> "" Then ParamUtils.SetLengthParamInShape(oSh, strParamName, oParamValue, "")
                    '
                Next
            Next
            Params.Clear()
            '
            ' code base
            oDropConnMgr = CType(m_cLibActions.Element, interop.ICApiIronCAD.IZConnectorMgr)

            ' The new connector takes the name of the component's connector at index 0.
            ConnName = oDropConnMgr.GetConnectorNameByIndex(0)

            oSceneElem = CType(m_cLibActions.Element, interop.ICApiIronCAD.IZSceneElement)
            ' The component's position transform is the starting point for the new connector's
            ' placement.
            mtxConn = oSceneElem.GetPositionTransform()
            mtxConn.GetTranslation(dX, dY, dZ)
            oElement = m_cLibActions.HitIZElement '
            If ToggleUseAssembly.Checked Then
                Try
                    oElement = oElement.GetParent()
                Catch ex As Exception
                End Try
                ' A missing parent, or one of unknown element type, falls back to the element that
                ' was hit.
                If oElement Is Nothing OrElse oElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Then
                    oElement = m_cLibActions.HitIZElement
                End If

                If oElement Is Nothing Then
                    oElement = m_cLibActions.HitIZElement   ' safety!
                End If
            End If
            '
            ' Conn to the pick point..
            oSceneElem = CType(oElement, interop.ICApiIronCAD.IZSceneElement)
            mtxElemToParent = oSceneElem.GetTransformToParent()
            '
            mtxConn.GetTranslation(dX, dY, dZ)
            ' The inverted element-to-parent transform maps parent coordinates into the target
            ' element's frame; combining it with the component's transform gives the connector's
            ' placement on the target.
            mtxElemToParent.Invert()

            mtxConn.MultiplyBy(mtxElemToParent)

            mtxConn.GetTranslation(dX, dY, dZ)

            oTargetConnMgr = CType(oElement, interop.ICApiIronCAD.IZConnectorMgr)

            oTargetConnMgr.CreateConnector(interop.ICApiIronCAD.eZConnectorType.Z_CONNECTOR_AXES, ConnName, mtxConn)
            ' The button and toggle are hidden after use, so the attachment is created once per
            ' dialog session.
            btnSetParamsAndAttachment.Visible = False
            ToggleUseAssembly.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Redisplays the shape's "L" parameter rounded to the chosen number of decimals, then stores
    ''' that decimal count on the shape. It does nothing until the actions object is set, because
    ''' Load assigns the index before that is guaranteed.
    ''' </summary>
    Private Sub ComboRound_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboRound.SelectedIndexChanged
        '
        If m_cLibActions Is Nothing Then Exit Sub
        Dim L As Double = 0, nRow As Integer
        '
        ParamUtils.GetParamInShape(m_cLibActions.Shape, "L", L, "")
        ' A missing or non-positive "L" leaves the grid unchanged, but the decimal count is still
        ' stored.
        If L > 0 Then
            For nRow = 0 To GridParams.RowCount - 1
                If GridParams.Rows(nRow).Cells(0).Value = "L" Then
                    ' The selected index is used as the decimal count: with L = 123.456 and index
                    ' 1 the cell shows "123.5", and a comma produced by the culture is replaced
                    ' with '.'.
                    GridParams.Rows(nRow).Cells(1).Value = Math.Round(L, ComboRound.SelectedIndex).ToString.Replace(",", ".")
                End If
            Next
        End If
        '
        'Memorizza numero di decimali nel Part
        m_cLibActions.NumOfDecimalInLen = ComboRound.SelectedIndex
        ' The count is written on the actions object first, and StoreNumOfDecimals then stores it
        ' with the shape.
        m_cLibActions.StoreNumOfDecimals(m_cLibActions.Shape)
    End Sub
    '
End Class
