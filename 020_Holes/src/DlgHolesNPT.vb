' A Windows Forms dialog that creates or edits a tapered threaded hole shape in the host CAD
' scene, letting the user choose a thread standard, size, length, unit, taper angle, pitch and
' callout. On load it either reads the values stored in an existing hole (edit) or applies the
' last-used choices to a provisional hole (create). On Apply it writes them to the shape through
' HoleNPT.UpdateShape. It keeps the dialog position and last choices with the VB
' GetSetting/SaveSetting store, and keeps named presets as tab-separated lines in
' NPTHoleSettings.dat. The flags m_bOnInit and m_bDontUpdateLen stop unit conversion while the
' code itself sets the controls.
Imports System.Windows.Forms
Imports ICAOCommon
Imports DordaTra
Imports System.Runtime.InteropServices
Imports System.IO

Public Class dlgHolesNPT

    ''' <summary>
    ''' The hole shape being created or edited. The Activated handler can swap it for another NPT
    ''' hole that the user selects, and closing deletes it if it was never applied.
    ''' </summary>
    Private m_objShapeHole As Object
    ''' <summary>
    ''' Instance shape of the tree parent of the hole, that is, the part the hole is attached to. It
    ''' is recomputed whenever the edited hole changes.
    ''' </summary>
    Private m_objPartToDrill As Object
    Private m_objPage As Object
    ''' <summary>
    ''' Result of CalcValueOfThrough for the current hole, recomputed together with
    ''' m_objPartToDrill.
    ''' </summary>
    Private m_dblLungPart As Double
    Private m_iPrecision As Integer
    ''' <summary>
    ''' While True, ComboUnit_SelectedIndexChanged returns at once, so filling the controls in code
    ''' does not convert the length.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Diameter of the selected thread size, copied from its ThreadInfo and written to the hole on
    ''' update.
    ''' </summary>
    Private m_dblDiam As Double
    Private m_bOnStartup As Boolean
    ''' <summary>
    ''' Set only around the unit change caused by picking a standard, so lengths already in that
    ''' standard's unit are not converted again.
    ''' </summary>
    Private m_bDontUpdateLen As Boolean

    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101

    Private Declare Function apiPostMessage Lib "user32" Alias _
    "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Host application object, used here only to build the licence information dialog.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp

    Public Sub New()
        setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be assigned before the Info button is used.
    ''' </summary>
    Public WriteOnly Property IZBaseApp() As Object
        Set(ByVal value As Object)
            m_cIZBaseApp = value
        End Set
    End Property

    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' True means an existing hole is being edited. False means a new provisional hole that is
    ''' deleted on close unless Apply or OK ran first. It must be set before the form loads.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form is shown, because Load dereferences it straight away to find the
    ''' page, the application and the parent part.
    ''' </summary>
    Public Property ShapeHole() As Object

        Get
            Return m_objShapeHole
        End Get

        Set(value As Object)
            m_objShapeHole = value
        End Set

    End Property

    Private Sub dlgHolesNPT_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' On a first run the stored default is 1, so the toggle starts checked.
        ToggleTriBall.Checked = CBool(Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "TriBall", 1)))

        Me.Top = CInt(Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "Top", CStr(Me.Top))))
        Me.Left = CInt(Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "Left", CStr(Me.Left))))

        ' Keeps a saved position on screen. For example, with a screen 1920 wide, a saved Left of
        ' 2500 becomes 960, and a negative Left becomes the screen's X.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = (My.Computer.Screen.Bounds.Height / 2)
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' Finds the tree entry of the hole among the active page's shapes. Without it there is no
        ' parent part, so only the page is kept and none of the controls are initialised.
        Dim oTreeShape = XFormShapeToTreeShape(m_objShapeHole.application.activePage.shape.ChildShapes, m_objShapeHole)
        If oTreeShape Is Nothing Then
            m_objPage = m_objShapeHole.page
            Return
        End If
        m_objPartToDrill = oTreeShape.parent.instanceshape

        m_objPage = m_objShapeHole.page
        m_iPrecision = m_objShapeHole.application.DialogPrecision
        m_dblLungPart = CalcValueOfThrough(m_objShapeHole)

        ' m_bOnInit stays True while the combos are filled, so their change events do not convert
        ' lengths.
        m_bOnInit = True
        m_bOnStartup = True

        ComboUnit.SelectedIndex = 0
        ' The standards combo must be filled before the edit or settings branch selects an index
        ' in it, because its change handler fills the size and length lists.
        populateComboNorme(ComboNormative)
        populateComboSettings(ComboSettings)

        If m_bOnEdit Then
            m_bOnInit = True
            initEditHoleNPT()
            m_bOnInit = False
        Else
            m_bOnInit = False
            ' Create path: restore the last choices, push them to the provisional hole at once so
            ' it has valid geometry, then select it in the scene.
            getSettings()
            updateHoleNPT()

            SelectShapeInScene(m_objShapeHole)
        End If
        m_bOnInit = False
        m_bOnStartup = False
        ' For a new hole, runs the same key posting as btnTriBall so the host window receives it
        ' as soon as the dialog opens.
        If Not m_bOnEdit Then btnTriBall_Click(Nothing, Nothing)
        StatusLabel.Text = ""
    End Sub

    Private Sub dlgHolesNPT_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_objShapeHole Is Nothing Then
            Exit Sub
        End If
        Dim objPage = m_objShapeHole.page

        ' A hole that was never applied (m_bOnEdit still False) is suppressed and then deleted, so
        ' cancelling a new hole leaves nothing in the scene. Errors during deletion are swallowed.
        If Not m_bOnEdit Then
            If Not m_objShapeHole Is Nothing Then
                Try
                    Dim oSceneUtils As New SceneUtils
                    m_objShapeHole.suppressed = True
                    oSceneUtils.DeleteShape(m_objShapeHole)
                    m_objShapeHole = Nothing

                    oSceneUtils = Nothing
                    ResetInteractor(objPage)
                Catch exep As Exception
                End Try

            End If
        End If

        Try
            'deve far disattivare la finestra
            Dim hWnd As Integer = objPage.application.HWND
            ' Gives focus back to the host window. The interactor is reset only when the toggle is
            ' off, so that with it on the active tool is left in place.
            apiSetFocus(CInt(hWnd))
            If Not ToggleTriBall.Checked Then ResetInteractor(objPage)

        Catch exep As Exception
            Return
        End Try
    End Sub

    Private Sub dlgHolesNPT_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated
        If m_objShapeHole Is Nothing Then
            Exit Sub
        End If
        Dim oTempFeature As Object = Nothing
        Dim objSelectedFeature As Object
        If m_bOnEdit Then


            ' In edit mode, selecting a different shape in the scene while the dialog is inactive
            ' retargets the dialog. The selection collection is 1-based, so Item(1) is the first
            ' selected tree entry.
            If m_objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then
                objSelectedFeature = m_objPage.SelectedItems(EyeSelectedItemsTypes.triTreeShape).Item(1)
                oTempFeature = objSelectedFeature.instanceshape

                'la testa oTempFeature deve essere un foro 
                'ed avere un oggetto sopra a se stessa oltre a quella a cui è agganciata
                If oTempFeature IsNot m_objShapeHole Then



                    ' Only another NPT hole is accepted. Its parent part, page, precision and
                    ' through length are reloaded before the controls are refilled from it.
                    If (isAnIronPRONPTHole(oTempFeature)) Then
                        m_objShapeHole = oTempFeature
                        m_objPartToDrill = objSelectedFeature.parent.instanceshape
                        m_objPage = m_objShapeHole.page
                        m_iPrecision = m_objShapeHole.application.DialogPrecision
                        m_dblLungPart = CalcValueOfThrough(m_objShapeHole)

                        initEditHoleNPT()
                    Else
                        'qui molto probabilmente mi arriva da una selezione sbagliata (primo
                        'avvio del foro)
                        Try
                            ' Any other selection is replaced by the current hole again. If that
                            ' fails, the dialog closes.
                            oTempFeature.Page.ClearSelectedItems()
                            SelectShapeInScene(m_objShapeHole)

                        Catch exep As Exception
                            Me.Close()
                        End Try
                        Exit Sub
                    End If
                End If

            Else
                'non è selezionata nessuna start Line
                'qui serve per il caso in cui l'utente deselziona la startline 
                'in fase di modifica e poi fa click sul dialogo
                Try
                    ' Nothing is selected, so the current hole is selected again to keep it as the
                    ' visible target of the edit.
                    m_objPage.ClearSelectedItems()
                    SelectShapeInScene(m_objShapeHole)
                Catch exep As Exception
                    Me.Close()
                End Try

            End If

        End If

    End Sub

    Private Sub dlgHolesNPT_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        If m_bOnEdit Then
            If Not m_objShapeHole Is Nothing Then
                ' When the pointer enters the dialog in edit mode and nothing is selected, the
                ' edited hole is selected again.
                If m_objPage.SelectedItems(EyeSelectedItemsTypes.triShape).Count = 0 Then
                    SelectShapeInScene(m_objShapeHole)
                End If
            End If
        End If
    End Sub

#Region " Events "
    Private Sub ToggleTriBall_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-HolesNPT", "Dialog", "TriBall", CStr(Val(ToggleTriBall.Checked)))
    End Sub

    Private Sub ComboNormative_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboNormative.SelectedIndexChanged
        Dim oTI As ThreadInfo = Nothing
        Dim oTN As ThreadNormative = Nothing

        ' Changing the standard reloads the size list from that standard's file and fills
        ' ComboLength with each size's default length. Commas become dots so that Val can read the
        ' lengths later.
        oTN = CType(ComboNormative.SelectedItem, ThreadNormative)
        populateComboNPT(comboNPTDim, oTN.FileName)
        ComboLength.Items.Clear()

        For i As Integer = 0 To comboNPTDim.Items.Count - 1

            oTI = CType(comboNPTDim.Items(i), ThreadInfo)
            ComboLength.Items.Add(oTI.Length.ToString().Replace(",", "."))

        Next

        'Qui aggiorno l'unità di misura
        m_bDontUpdateLen = True
        ' The unit follows the standard, with 0 for metric and 1 for imperial. m_bDontUpdateLen
        ' keeps this switch from treating the listed lengths as values to convert.
        If Not oTN.IsImperial Then

            ComboUnit.SelectedIndex = 0
        Else
            ComboUnit.SelectedIndex = 1
        End If
        m_bDontUpdateLen = False
        'aggiorno il callout 
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    Private Sub comboNPTDim_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboNPTDim.SelectedIndexChanged
        'arrivo qui perchè mi sono aggiornate 
        'le lunghezze della madrevite
        Dim selectedTI As ThreadInfo = CType(comboNPTDim.SelectedItem, ThreadInfo)

        ' A size with a length of zero or less leaves the current length text unchanged.
        If selectedTI.Length > 0 Then
            ComboLength.Text = selectedTI.Length.ToString().Replace(",", ".")

        End If
        m_dblDiam = selectedTI.Diameter

        ComboTaperAngle.Text = selectedTI.TaperAngle.ToString().Replace(",", ".")
        txtPitch.Text = selectedTI.Pitch0.ToString().Replace(",", ".")
        'non mi lascia cambiare l'angolo conico nel caso 
        'di non misure unificate
        If Val(selectedTI.TaperAngle.ToString().Replace(",", ".")) > 0 Then

            lblTaperAngle.Enabled = False
            ComboTaperAngle.Enabled = False
        Else
            lblTaperAngle.Enabled = True
            ComboTaperAngle.Enabled = True
        End If
        ' A nonzero second pitch means the size has two pitch values, and both are offered in
        ' ComboPitch. Otherwise the pitch list keeps its previous contents.
        If selectedTI.Pitch1 <> 0 Then
            'questo ramo solo per i non unificati che possono avere pitch diversi a 
            'destra e sinistra rispetto al calcolo 
            ComboPitch.Items.Clear()
            ComboPitch.Items.Add(selectedTI.Pitch0.ToString().Replace(",", "."))
            ComboPitch.Items.Add(selectedTI.Pitch1.ToString().Replace(",", "."))
        End If


        ' The callout text is always rebuilt here, even when the callout is off, so turning it on
        ' later shows the current size.
        txtCallout.Text = elaborateCalloutString()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim iplic As New IPROMain.IPROLic(m_cIZBaseApp)
        iplic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & _
                               My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        iplic = Nothing
    End Sub

    Private Sub btnTriBall_Click(sender As Object, e As EventArgs) Handles btnTriBall.Click
        Dim hWnd As Integer = CInt(Me.m_objShapeHole.application.HWND)
        apiSetFocus(hWnd)
        ' Posts a key-down message with key code 121 to the host window after giving it focus. The
        ' lParam argument is 0, since CStr(Nothing) is an empty string.
        apiPostMessage(hWnd, WM_KEYDOWN, 121, CStr(Nothing))
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        If Not m_objShapeHole Is Nothing Then
            updateHoleNPT()
            ' After a successful update the hole counts as applied, so closing will no longer
            ' delete it. The dialog position and choices are saved as the new defaults.
            m_bOnEdit = True
            saveSettings()
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' OK means Apply and then Close. The FormClosing handler then sees m_bOnEdit as True and
        ' keeps the hole.
        btnApply_Click(btnApply, New System.EventArgs)
        Me.Close()
    End Sub

    Private Sub ToggleEditPitch_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleEditPitch.CheckedChanged
        txtPitch.Enabled = ToggleEditPitch.Checked
        lblThreadPitch.Enabled = ToggleEditPitch.Checked
        lblP.Enabled = ToggleEditPitch.Checked
    End Sub

    Private Sub ComboUnit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboUnit.SelectedIndexChanged
        If m_bOnInit Then
            Exit Sub
        End If
        If m_bDontUpdateLen Then Exit Sub
        Dim oUtils As New UnitUtils
        Dim dblGuidePerc As Double

        ' Converts the current length into the newly chosen unit and rounds it to 2 decimals; for
        ' example, 0.98425 becomes 0.98. Index 0 means millimetres, so the conversion runs from
        ' inches to millimetres.
        If ComboUnit.SelectedIndex = 0 Then
            'metrics
            dblGuidePerc = oUtils.ConvertUnits(m_objPage, Val(ComboLength.Text.Replace(",", ".")), UnitUtils.ICUnit.UNIT_INCHES, UnitUtils.ICUnit.UNIT_MILLIMETERS)

        Else
            dblGuidePerc = oUtils.ConvertUnits(m_objPage, Val(ComboLength.Text.Replace(",", ".")), UnitUtils.ICUnit.UNIT_MILLIMETERS, UnitUtils.ICUnit.UNIT_INCHES)


        End If

        ComboLength.Text = CStr(Math.Round(dblGuidePerc, 2))

    End Sub

#End Region
#Region " Functions "

    Private Function elaborateCalloutString() As String

        ' The callout is "NPT " followed by the text of the selected size, for example "NPT 1/2".
        Return "NPT " & comboNPTDim.SelectedItem.ToString()

    End Function


    Private Sub updateHoleNPT()
        Dim oTN As ThreadNormative = Nothing
        Dim oHNPT As HoleNPT


        oTN = CType(ComboNormative.SelectedItem, ThreadNormative)

        oHNPT = New HoleNPT

        ' ThreadType stores the position of the standard in the combo, not its name.
        ' initEditHoleNPT reads it back as a SelectedIndex, so the order of the standards list
        ' must stay stable for saved holes to reopen correctly.
        oHNPT.ThreadType = ComboNormative.SelectedIndex
        oHNPT.IsImperial = oTN.IsImperial
        oHNPT.Norme = oTN.Name

        oHNPT.UnitLenght = ComboUnit.SelectedIndex
        oHNPT.Code = comboNPTDim.SelectedItem.ToString()
        ' Val reads only a dot as the decimal separator. Without the Replace, "1,5" would be read
        ' as 1.
        oHNPT.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))
        oHNPT.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
        'Callout 
        oHNPT.isCallout = ToggleCallout.Checked
        If oHNPT.isCallout Then
            oHNPT.Callout = txtCallout.Text
        Else
            oHNPT.Callout = ""
        End If

        oHNPT.Diameter = m_dblDiam
        oHNPT.Depth = Val(ComboLength.Text.Replace(",", "."))
        oHNPT.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))
        'thread type
        oHNPT.ThreadID = ComboPitch.SelectedIndex

        ' The final assignments win: ThreadDepth ends up equal to Depth, not to the pitch value
        ' given a few lines above.
        oHNPT.Depth = Val(ComboLength.Text.Replace(",", "."))
        oHNPT.ThreadDepth = oHNPT.Depth


        oHNPT.UpdateShape(m_objShapeHole)

        oHNPT = Nothing
    End Sub

    Private Sub saveSettings()
        ' Any failure jumps to the end, so the keys after a failing one are not saved and no error
        ' is shown.
        On Error GoTo cleanup_Renamed
        SaveSetting("IronPROXT-HolesNPT", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-HolesNPT", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Normative", CStr(ComboNormative.SelectedIndex))
        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Misura", CStr(comboNPTDim.SelectedIndex))
        ' CInt(True) is -1, so a checked callout is stored as "-1". getSettings reads it back with
        ' CBool, where any nonzero value gives True.
        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Callout", CStr(CInt(ToggleCallout.Checked)))
cleanup_Renamed:
        On Error GoTo 0
    End Sub


    Private Sub getSettings()
        On Error GoTo cleanup_Renamed
        ' The standard is restored first because its change handler refills the size list. Only
        ' then is the stored size index valid.
        ComboNormative.SelectedIndex = CInt(Val(GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Normative", "0")))
        comboNPTDim.SelectedIndex = CInt(Val(GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Misura", "0")))
        ToggleCallout.Checked = CBool((GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Callout", "0")))
cleanup_Renamed:
        On Error GoTo 0
    End Sub



    Private Sub initEditHoleNPT()
        Dim oHNPT As New HoleNPT

        If oHNPT.GetHoleInformationsByShape(m_objShapeHole) Then
            ComboNormative.SelectedIndex = oHNPT.ThreadType
            ' The size is restored by its text rather than by index, so it works as long as the
            ' refilled list still contains that code.
            comboNPTDim.Text = oHNPT.Code
            ComboUnit.SelectedIndex = oHNPT.UnitLenght

            ComboLength.Text = oHNPT.Depth.ToString().Replace(",", ".")
            ' The pitch index is applied only when the chosen size filled ComboPitch with two
            ' pitch values.
            If ComboPitch.Items.Count > 0 Then
                ComboPitch.SelectedIndex = oHNPT.ThreadID
            End If
            txtPitch.Text = oHNPT.ThreadPitch.ToString().Replace(",", ".")
            txtCallout.Text = oHNPT.Callout
            ' An empty stored callout leaves the toggle as it is, and a non-empty one turns it on.
            If oHNPT.Callout <> "" Then
                ToggleCallout.Checked = True
            End If

            ComboTaperAngle.Text = oHNPT.TaperAngle.ToString().Replace(",", ".")
        End If

        oHNPT = Nothing
    End Sub

    Private Sub BtnSaveSettings_Click(sender As Object, e As EventArgs) Handles BtnSaveSettings.Click
        Dim sName As String = ""

        ' Proposed preset name, built from the size text and length text, for example "NPT 1/2"
        ' and "13.5" give "NPT 1/2x13.5". An empty or blank name after trimming saves nothing.
        sName = "NPT " & comboNPTDim.SelectedItem.ToString() & "x" & ComboLength.Text

        Dim frmName As New dlgSettingName
        frmName.txtSettingName.Text = sName
        If frmName.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sName = frmName.txtSettingName.Text.Trim
            If sName <> "" Then
                If SaveHoleSettings(sName) Then
                    populateComboSettings(Me.ComboSettings)
                End If
            End If
        End If
        frmName.Dispose()
        frmName = Nothing
    End Sub

    Private Sub ComboSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboSettings.SelectedIndexChanged
        Dim oSI As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
        Dim iID As Integer = oSI.ID

        ' Only entries with a positive ID come from the presets file, so only they can be applied
        ' or deleted.
        If iID > 0 Then
            btnApplySetting.Enabled = True
            btnDeleteSetting.Enabled = True
        Else
            btnApplySetting.Enabled = False
            btnDeleteSetting.Enabled = False
        End If


    End Sub
    Private Sub btnApplySetting_Click(sender As Object, e As EventArgs) Handles btnApplySetting.Click
        Dim oSI As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
        Dim iID As Integer = oSI.ID

        If iID > 0 Then
            getHoleSettings(iID)

        End If


    End Sub

    Private Sub btnDeleteSetting_Click(sender As Object, e As EventArgs) Handles btnDeleteSetting.Click
        Try

            If Not ComboSettings.SelectedItem Is Nothing Then
                Dim oTemp As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
                Dim iID As Integer = oTemp.ID

                If iID > 0 Then
                    If deleteHoleSettings(iID) Then
                        populateComboSettings(Me.ComboSettings)
                        btnApplySetting.Enabled = False
                        btnDeleteSetting.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "IPROHoles - DeleteSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region " Mixed Utility functions "
    ''' <summary>
    ''' Appends one preset line to NPTHoleSettings.dat and creates the file if it is missing. It
    ''' returns False after showing the exception if writing fails.
    ''' </summary>
    Private Function SaveHoleSettings(ByVal strName As String) As Boolean
        Dim sPrefsFolder As String = GetPrefsFolder()
        If Not sPrefsFolder.EndsWith("\") Then sPrefsFolder = sPrefsFolder & "\"
        Dim sFileToSave As String = sPrefsFolder & "NPTHoleSettings.dat"
        Dim streamWriter As System.IO.StreamWriter = Nothing
        Dim bAppend As Boolean

        If My.Computer.FileSystem.FileExists(sFileToSave) Then
            bAppend = True
        Else
            bAppend = False
        End If
        Dim iNewID As Integer

        Try
            streamWriter = New System.IO.StreamWriter(sFileToSave, bAppend, System.Text.Encoding.Default)


            ' The new ID is one more than the ID of the last entry in the combo. This relies on
            ' the combo listing the file in order, with the largest ID last. With no entries, the
            ' first ID is 1.
            If ComboSettings.Items.Count > 0 Then
                Dim oSI As SettingInfo = CType(ComboSettings.Items(ComboSettings.Items.Count - 1), SettingInfo)
                iNewID = oSI.ID
                iNewID = iNewID + 1
            Else
                iNewID = 1
            End If

            Dim sSetting As String
            ' Str puts a leading space before positive numbers, so 3 is written as " 3". Val skips
            ' that space when reading. The fields are ID, name, size text, length, pitch index,
            ' pitch, callout flag (-1 or 0), callout text and taper angle. A tab typed into the
            ' name or callout would move every later field.
            sSetting = Str(iNewID) & vbTab & strName & vbTab


            sSetting = sSetting & comboNPTDim.Text & vbTab

            sSetting = sSetting & ComboLength.Text & vbTab
            sSetting = sSetting & ComboPitch.SelectedIndex & vbTab
            sSetting = sSetting & txtPitch.Text.Replace(",", ".") & vbTab
            sSetting = sSetting & CInt(ToggleCallout.Checked) & vbTab
            sSetting = sSetting & txtCallout.Text & vbTab
            sSetting = sSetting & ComboTaperAngle.Text

            streamWriter.WriteLine(sSetting)
            streamWriter.Flush()
            streamWriter.Close()

            Return True
        Catch exep As Exception
            MessageBox.Show(exep.ToString(), "IPROHoles - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not streamWriter Is Nothing Then streamWriter.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the presets file line by line and applies the first line whose ID field equals iID,
    ''' skipping lines that start with "#". The standard is not among the stored fields, so the size
    ''' text must exist in the list already loaded.
    ''' </summary>
    Private Function getHoleSettings(ByVal iID As Integer) As Boolean
        Dim sPrefsFolder As String = GetPrefsFolder()
        If Not sPrefsFolder.EndsWith("\") Then sPrefsFolder = sPrefsFolder & "\"
        Dim sFileToSave As String = sPrefsFolder & "NPTHoleSettings.dat"

        If My.Computer.FileSystem.FileExists(sFileToSave) Then
            Dim streamRead As System.IO.StreamReader = Nothing
            Try
                streamRead = New System.IO.StreamReader(sFileToSave, System.Text.Encoding.Default)

                Dim sSetting As String
                Dim sSplit As String()
                Dim sep As Char() = New Char() {vbTab}
                Do
                    sSetting = streamRead.ReadLine()

                    If Not sSetting Is Nothing Then
                        If Not (sSetting.StartsWith("#")) Then
                            sSplit = sSetting.Split(sep)
                            If Val(sSplit(0)) = iID Then
                                'a volte l'if del thread non lo aggiunge
                                comboNPTDim.Text = sSplit(2)

                                ComboLength.Text = sSplit(3)
                                If ComboPitch.Items.Count > 0 Then
                                    ' A stored index of -1, meaning no pitch was selected when
                                    ' saved, leaves the pitch selection unchanged.
                                    If Val(sSplit(4)) >= 0 Then
                                        ComboPitch.SelectedIndex = CInt(Val(sSplit(4)))
                                    End If
                                End If
                                txtPitch.Text = sSplit(5)
                                ToggleCallout.Checked = (Val(sSplit(6)) <> 0)
                                txtCallout.Text = sSplit(7)
                                ComboTaperAngle.Text = sSplit(8)


                                Exit Do
                            End If
                        End If
                    End If
                Loop Until sSetting Is Nothing

                streamRead.Close()

            Catch exep As Exception
                MessageBox.Show(exep.ToString(), "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not streamRead Is Nothing Then streamRead.Close()
            End Try

        End If

    End Function

    ''' <summary>
    ''' Rewrites the presets file without the lines whose ID equals iID: lines are copied to a .new
    ''' file, then .dat is renamed to .bak and .new to .dat. Leftover .new and .bak files are
    ''' deleted first so that both renames can succeed.
    ''' </summary>
    Private Function deleteHoleSettings(ByVal iID As Integer) As Boolean
        Dim sPrefsFolder As String = GetPrefsFolder()
        If Not sPrefsFolder.EndsWith("\") Then sPrefsFolder = sPrefsFolder & "\"
        Dim sFileToSave As String = sPrefsFolder & "NPTHoleSettings.dat"
        Dim sNewFile As String = sPrefsFolder & "NPTHoleSettings.new"
        Dim sOldFile As String = sPrefsFolder & "NPTHoleSettings.bak"
        Dim streamWriter As System.IO.StreamWriter = Nothing

        If My.Computer.FileSystem.FileExists(sNewFile) Then
            My.Computer.FileSystem.DeleteFile(sNewFile)
        End If
        If My.Computer.FileSystem.FileExists(sOldFile) Then
            My.Computer.FileSystem.DeleteFile(sOldFile)
        End If


        streamWriter = New System.IO.StreamWriter(sNewFile, False, System.Text.Encoding.Default)

        Try
            Dim streamRead As System.IO.StreamReader = New System.IO.StreamReader(sFileToSave, System.Text.Encoding.Default)

            Dim sSetting As String
            Dim sSplit As String()
            Dim sep As Char() = New Char() {vbTab}
            Do

                sSetting = streamRead.ReadLine()

                If Not sSetting Is Nothing Then
                    sSplit = sSetting.Split(sep)
                    ' Lines whose first field is not a number, such as "#" lines, give Val 0. They
                    ' are kept, because callers pass only positive IDs.
                    If Val(sSplit(0)) <> iID Then
                        streamWriter.WriteLine(sSetting)
                    End If

                End If

            Loop Until sSetting Is Nothing

            streamRead.Close()
            streamWriter.Close()

            My.Computer.FileSystem.RenameFile(sFileToSave, "NPTHoleSettings.bak")
            My.Computer.FileSystem.RenameFile(sNewFile, "NPTHoleSettings.dat")
            Return True

        Catch exep As Exception
            MessageBox.Show(exep.ToString(), "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the combo from the presets file, adding one SettingInfo (name, ID) per line that
    ''' does not start with "#", in file order. If the file is missing, the combo is left empty.
    ''' </summary>
    Private Function populateComboSettings(ByVal cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim sPrefsFolder As String = GetPrefsFolder()
        If Not sPrefsFolder.EndsWith("\") Then sPrefsFolder = sPrefsFolder & "\"
        Dim sFileToSave As String = sPrefsFolder & "NPTHoleSettings.dat"

        If My.Computer.FileSystem.FileExists(sFileToSave) Then
            Dim streamRead As System.IO.StreamReader = Nothing
            Try
                streamRead = New System.IO.StreamReader(sFileToSave, System.Text.Encoding.Default)

                Dim sSetting As String
                Dim sSplit As String()
                Dim sep As Char() = New Char() {vbTab}
                Do
                    sSetting = streamRead.ReadLine()

                    If Not sSetting Is Nothing Then
                        If Not (sSetting.StartsWith("#")) Then
                            sSplit = sSetting.Split(sep)
                            cCombo.Items.Add(New SettingInfo(sSplit(1), CInt(Val(sSplit(0)))))
                        End If
                    End If
                Loop Until sSetting Is Nothing

                streamRead.Close()

            Catch exep As Exception
                MessageBox.Show(exep.ToString(), "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not streamRead Is Nothing Then streamRead.Close()
            End Try

        End If
    End Function

#End Region

#End Region


End Class
