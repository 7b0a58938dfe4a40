Imports System.Runtime.InteropServices
Imports ICAOCommon.UnitUtils
Imports ICAOCommon
Imports DordaTra

Public Class dlgORings
    Inherits System.Windows.Forms.Form

#Region "Voci Locali"
    ''' <summary>
    ''' True when the dialog works on an existing shape; Apply also sets it, so after the first
    ''' Apply, FormClosing keeps the shape instead of deleting it as a preview.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Raised for the duration of Load so the custom-grid combo TextChanged handlers and the tab
    ''' change handler return early while controls are being filled.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Held True only inside SyncComboCode, so setting ComboCode from code does not re-run the
    ''' code-to-diameter lookup in ComboCode_SelectedIndexChanged or the diameter-to-code lookup in
    ''' ComboDiamTorus_SelectedIndexChanged.
    ''' </summary>
    Private m_bDontUpdateDialog As Boolean

    ''' <summary>
    ''' Index of ComboNorma; passed to GetLibraryDataFolder to find the folder every data, INI and
    ''' .dat path is built from.
    ''' </summary>
    Private m_iIDNorma As Integer
    ''' <summary>
    ''' Set to 0 at load and not changed elsewhere in this class; selects the component subfolder
    ''' and the normative INI file.
    ''' </summary>
    Private m_iIDFamily As Integer
    ''' <summary>
    ''' Component type ID from 1 to 6: 1, 2 and 6 belong to the shaft drop button and 3, 4 and 5 to
    ''' the hole drop button; it filters the normatives offered and is stored in the model.
    ''' </summary>
    Private m_iIDComponent As Integer
    ''' <summary>
    ''' Supplies EdgeDiameter for automatic sizing and Parent, VecPosition, VecRotation and
    ''' AngleRotation when a new shape is created; must be set in insert mode, since
    ''' OptORing_CheckedChanged reads it without a Nothing check.
    ''' </summary>
    Private m_cPlacement As Placement
    ''' <summary>
    ''' Late-bound scene shape; in insert mode it stays Nothing until updateComponent creates it,
    ''' and most scene calls reach the application and page through it.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Refreshed from the model after each update or dialog reload; btnInfo_Click reads its
    ''' Application.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    Private m_bIsOnSolidEdge As Boolean
    Private m_bLicenseExpired As Boolean

    ''' <summary>
    ''' Model of the O-ring being edited; in insert mode updateComponent creates it on first use,
    ''' and Activated replaces it when the user selects another O-ring.
    ''' </summary>
    Private m_cCompToEdit As Oring
#End Region

#Region "Private Constants"
    ''' <summary>
    ''' Message posted to the host window by btnTriBall_Click.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
#End Region

#Region " Win32 API Declarations "
    ''' <summary>
    ''' Used to hand keyboard focus back to the host window and to post a key message to it.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Int32) As Int32
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
#End Region

    Public Sub New()
        ' Runs before InitializeComponent so the active language is already set when the designer
        ' code creates the controls.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Read only in Load, so the caller must set it before the form is shown.
    ''' </summary>
    Public WriteOnly Property LicenseExpired() As Boolean
        Set(ByVal value As Boolean)
            m_bLicenseExpired = value
        End Set
    End Property

    ''' <summary>
    ''' The caller sets this together with ComponentToEdit and PartToEdit before showing the form to
    ''' open it in edit mode.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            m_cPlacement = value
        End Set
    End Property

    Public WriteOnly Property ComponentToEdit() As Object
        Set(ByVal value As Object)
            ' The Object value is converted to Oring on assignment, so passing anything that is
            ' not an Oring throws InvalidCastException here.
            m_cCompToEdit = value
        End Set
    End Property

    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal value As Object)
            ' In insert mode this is usually left unset, and the shape is then created by
            ' updateComponent during Load.
            m_objShapePart = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the initial tab in insert mode and limits which saved component IDs getSettings
    ''' accepts.
    ''' </summary>
    Public Property IsOnSolidEdge() As Boolean
        Get
            Return m_bIsOnSolidEdge
        End Get
        Set(ByVal value As Boolean)
            m_bIsOnSolidEdge = value
        End Set
    End Property

#End Region

#Region "Dialog Methods"

    ''' <summary>
    ''' Load order matters: settings and combos first, then either getSettings plus a first
    ''' updateComponent (insert) or updateDialog (edit), then scene selection; m_bOnInit covers the
    ''' whole sequence.
    ''' </summary>
    Private Sub dlgORings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try

            DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

            ' Saved values are strings read back through Val, so a missing or non-numeric value
            ' becomes 0 or the supplied default.
            ToggleTriBall.Checked = (Val(GetSetting("IronPROXT-ORings", "Dialog", "TriBall", "1")) <> 0)
            Me.Top = Val(GetSetting("IronPROXT-ORings", "Dialog", "Top", CStr(Me.Top)))
            Me.Left = Val(GetSetting("IronPROXT-ORings", "Dialog", "Left", CStr(Me.Left)))
            ' Keeps a saved position on screen, e.g. a saved Left of 2500 on a 1920-wide screen
            ' becomes 960, and a Left below Bounds.X is pulled back to Bounds.X.
            If (Me.Left > My.Computer.Screen.Bounds.Width()) Then
                Me.Left = My.Computer.Screen.Bounds.Width / 2
            End If
            If (Me.Top > My.Computer.Screen.Bounds.Height()) Then
                Me.Top = My.Computer.Screen.Bounds.Height / 2
            End If
            If (Me.Left < My.Computer.Screen.Bounds.X) Then
                Me.Left = My.Computer.Screen.Bounds.X
            End If
            If (Me.Top < My.Computer.Screen.Bounds.Y) Then
                Me.Top = My.Computer.Screen.Bounds.Y
            End If


            TabTypes.Tabs(0).Text = My.Resources.SN_SHAFT
            TabTypes.Tabs(1).Text = My.Resources.SN_HOLE

            ' Defaults that getSettings (insert) or the model (edit) override below.
            m_iIDFamily = 0
            m_iIDComponent = 1

            m_bOnInit = True

            initGridCustom()

            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ComboPNMode.SelectedIndex = 0


            ' An expired license hides the data tab, forces part-number mode 1 (both fields typed
            ' by hand), disables hollow mode and the tri button, and fills the %s placeholder of
            ' the message with the application name.
            If (m_bLicenseExpired = True) Then

                TabData.Visible = False
                PanelLicExpired.Left = 0
                PanelLicExpired.Visible = True
                ComboPNMode.SelectedIndex = 1
                ComboHollowMode.Enabled = False
                btnTriBall.Enabled = False
                Dim strAppName As String = "IronPROXT"
                If (Utils.IsICMechanical() = True) Then
                    strAppName = "IronCAD-Mechanical"
                End If
                lblLicExpired.Text = lblLicExpired.Text.Replace("%s", strAppName)

            End If

            If (m_bOnEdit = False) Then

                ' Insert mode offers three hollow modes, including index 2, which FormClosing also
                ' treats as a reason to delete the shape.
                ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
                ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
                ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ONLYHOOLOW)
                ComboHollowMode.SelectedIndex = 0

                If (m_bIsOnSolidEdge = True) Then
                    TabTypes.Tabs(0).Selected = True
                Else
                    TabTypes.Tabs(1).Selected = True
                End If


            Else

                ' Edit mode offers only the first two hollow modes; m_cCompToEdit must already be
                ' set or the next line throws, which the Catch turns into the init error.
                ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
                ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
                ComboHollowMode.SelectedIndex = 0

                m_iIDComponent = m_cCompToEdit.IDTypeComponent

            End If

            ' Everything below that fills the dialog runs only when the standard list could be
            ' filled; otherwise the dialog stays with empty combos.
            If (DataUtils.populateComboNorme(ComboNorma) = True) Then
                ComboNorma.SelectedIndex = 0

                ' Image index follows the ID: ID 1 gives image 0, ID 2 gives image 1, ID 6 is
                ' forced to image 3; for a hole type the hole button shows image ID-1 and the
                ' shaft button falls back to Tag 1 and image 0.
                If (m_iIDComponent = 1) Or (m_iIDComponent = 2) Or (m_iIDComponent = 6) Then
                    dropBtnOringShaft.Appearance.Image = (m_iIDComponent - 1)
                    If (m_iIDComponent = 6) Then
                        dropBtnOringShaft.Appearance.Image = 3
                    End If
                    dropBtnOringShaft.Tag = m_iIDComponent
                    dropBtnOringHole.Tag = 3
                Else
                    dropBtnOringHole.Tag = m_iIDComponent
                    dropBtnOringHole.Appearance.Image = (m_iIDComponent - 1)
                    dropBtnOringShaft.Tag = 1
                    dropBtnOringShaft.Appearance.Image = 0
                End If

                If (m_bOnEdit = False) Then

                    ' ComboNormative_SelectedIndexChanged is called directly because ComboBox
                    ' raises no change event when getSettings restores the index it already had,
                    ' and the dependent combos must still be filled.
                    getSettings()

                    ComboNormative_SelectedIndexChanged(Nothing, Nothing)

                    If (Not m_cPlacement Is Nothing) Then
                        ' Automatic sizing is offered only when the placement carries a positive
                        ' edge diameter to match against the .dat list.
                        If ((m_bOnEdit = False) And (m_cPlacement.EdgeDiameter > 0)) Then
                            ToggleAuto.Visible = True
                            searchMisuraAuto()
                        End If
                    End If
                    ' With no shape yet, GetUpdateMode returns 1, so this builds the preview
                    ' shape; False skips the hollow until the user applies.
                    updateComponent(False)

                Else

                    ' Edit mode skips getSettings, so only this option is restored from the
                    ' registry before the model fills the rest.
                    TogglePartNameUsingDescr.Checked = CBool(GetSetting("IronPROXT-ORings", "ORings", "PartNameUsingDescr", "0"))

                    updateDialog()

                End If
            End If
            ' Seleziono in IronCAD il componente da modificare
            Utils.SelectShapeInScene(m_objShapePart)

            If (m_bLicenseExpired = False And m_bOnEdit = False) Then
                ' Gives focus to the host and posts the tri key message, as a click on the tri
                ' button would.
                btnTriBall_Click(Nothing, Nothing)
            End If

            m_bOnInit = False
        Catch ex As Exception
            ' Any failure during load leaves only Cancel usable, so a half-filled dialog cannot
            ' write a component.
            MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROOrings", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
            btnTriBall.Enabled = False
            TabTypes.Enabled = False
        End Try

    End Sub

    Private Sub dlgORings_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' No shape means nothing to delete or refocus.
        If (m_objShapePart Is Nothing) Then
            Exit Sub
        End If

        Dim objIronCadScene As Object
        ' Read before the shape reference is cleared below, so focus can still be handed back to
        ' the host afterwards.
        objIronCadScene = m_objShapePart.application.activepage

        Dim hwndIroncad As Integer

        ' Still in insert mode means Apply was never pressed, so the preview shape is deleted;
        ' errors are ignored so closing always completes.
        If (m_bOnEdit = False) Then
            If (Not m_objShapePart Is Nothing) Then
                Try
                    Dim objSceneUtils As New SceneUtils

                    objSceneUtils.DeleteShape(m_objShapePart)
                    objSceneUtils = Nothing

                    m_cCompToEdit = Nothing
                    m_cPlacement = Nothing
                    m_objShapePart = Nothing
                    m_cIZElement = Nothing

                    ResetInteractor(objIronCadScene)
                Catch ex As Exception
                End Try
            End If
        Else
            ' Index 2 exists only when the dialog was opened in insert mode and then applied
            ' (which switches it to edit mode), and in that case the shape is deleted as well.
            If ComboHollowMode.SelectedIndex = 2 Then

                Dim objSceneUtils As New SceneUtils
                objSceneUtils.DeleteShape(m_objShapePart)
                objSceneUtils = Nothing

                m_cCompToEdit = Nothing
                m_cPlacement = Nothing
                m_objShapePart = Nothing
                m_cIZElement = Nothing

                ResetInteractor(objIronCadScene)

            End If
        End If

        Try
            ' Ridio il focus a IronCAD
            hwndIroncad = objIronCadScene.application.HWND
            apiSetFocus(hwndIroncad)

            ' The interactor is reset here only when the tri toggle is off; the delete paths above
            ' already reset it.
            If ToggleTriBall.Checked = False Then
                ResetInteractor(objIronCadScene)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Also bound to MouseEnter, so returning the mouse to the form re-checks the scene selection
    ''' made while the dialog was not active.
    ''' </summary>
    Private Sub dlgORings_Activated(sender As Object, e As EventArgs) Handles Me.Activated, Me.MouseEnter
        'IN Case of OnEdit... non è possibile gestire l'evento se si clicka sulla form... 
        '... senza cliccare un componente... SE clicciamo sulla form senza aver selezionato un componente... 
        '...posso eseguire il controllo che selezionato un componente se rientro nella form
        If (m_objShapePart Is Nothing) Then
            Exit Sub
        End If

        Dim objIronCadScene As Object
        objIronCadScene = m_objShapePart.application.activepage

        If (m_bOnEdit = True) Then

            ' In edit mode, selecting another O-ring in the scene switches the dialog to it by
            ' rebuilding the model from that shape and reloading the controls.
            If (objIronCadScene.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0) Then

                Dim objPart As Object
                objPart = objIronCadScene.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)

                If (Not objPart Is m_objShapePart) Then
                    If (Utils.isAnIronPROOring(objPart) = True) Then
                        m_objShapePart = objPart
                        m_cCompToEdit = Nothing
                        m_cCompToEdit = New Oring(m_objShapePart)
                        updateDialog()
                    Else
                        Try
                            Utils.SelectShapeInScene(m_objShapePart)
                        Catch ex As Exception
                            Close()
                        End Try

                    End If
                End If
            Else
                Try
                    Utils.SelectShapeInScene(m_objShapePart)
                Catch ex As Exception
                    Close()
                End Try
            End If
        Else
            Try
                ' Insert mode never switches shapes; it only restores its own shape as the first
                ' selected item when the selection is empty or different.
                If (objIronCadScene.SelectedItems(EyeSelectedItemsTypes.triShape).Count = 0) Then
                    Utils.SelectShapeInScene(m_objShapePart)
                ElseIf (Not objIronCadScene.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1) Is m_objShapePart) Then
                    Utils.SelectShapeInScene(m_objShapePart)
                End If
            Catch ex As Exception
                Close()
            End Try
        End If

    End Sub

#Region "Radio Button"

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Saved as soon as it changes rather than in saveSettings, and read back in Load through
        ' Val(...) <> 0.
        SaveSetting("IronPROXT-ORings", "Dialog", "TriBall", CStr(Val(ToggleTriBall.Checked)))
    End Sub

    ''' <summary>
    ''' Shared by the six type radios: the radio Tag is the component ID, and the drop button for
    ''' its group takes over its image and tag so GetUpdateMode and tab changes read the new type.
    ''' </summary>
    Private Sub OptORing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptOring1.CheckedChanged, _
                OptOring2.CheckedChanged, OptOring3.CheckedChanged, OptOring4.CheckedChanged, OptOring5.CheckedChanged, OptOring6.CheckedChanged

        Dim myRadio As RadioButton
        myRadio = sender

        ' Skips events raised while the radio controls are still being created.
        If (myRadio.Created = True) Then
            If (myRadio.Checked = True) Then

                m_iIDComponent = Val(myRadio.Tag)

                If (m_iIDComponent = 1) Or (m_iIDComponent = 2) Or (m_iIDComponent = 6) Then
                    dropBtnOringShaft.Appearance.Image = myRadio.Image
                    dropBtnOringShaft.Tag = myRadio.Tag
                Else
                    dropBtnOringHole.Appearance.Image = myRadio.Image
                    dropBtnOringHole.Tag = myRadio.Tag
                End If


                ' The normative list depends on the component type, so it is refilled for the new
                ' ID.
                populateComboNormative()

                If (m_bOnEdit = False) Then

                    ' Types 1 to 4 may use automatic sizing when the placement has an edge
                    ' diameter; types 5 and 6 hide and clear it.
                    Select Case (m_iIDComponent)
                        Case 1, 2, 3, 4

                            If (m_cPlacement.EdgeDiameter > 0) Then
                                ToggleAuto.Visible = True
                            End If

                        Case 6, 5

                            ToggleAuto.Visible = False
                            ToggleAuto.Checked = False

                    End Select

                End If

                ' Both drop-downs close after a choice, whichever group the radio belongs to.
                dropBtnOringShaft.CloseUp()
                dropBtnOringHole.CloseUp()

            End If

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' Needs m_cIZElement, which is set only after updateComponent or updateDialog has run; the
        ' version text is built as major.minor.revision.
        Dim objIPROLic As New IPROMain.IPROLic(m_cIZElement.Application)
        objIPROLic.showInformations(Utils.GetAppFolder & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        objIPROLic = Nothing
    End Sub

#End Region

#Region "Combos"

    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        ' Setting the standard refills normatives, which cascades into all dependent combos, and
        ' the status tooltip shows the normative INI path.
        m_iIDNorma = ComboNorma.SelectedIndex

        populateComboNormative()

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If

        Dim strNormativeIniFile As String = GetLibraryINIFile(0)

        StatusLabel.ToolTipText = strLibDataFolder & strNormativeIniFile ' Visualizza lo stato della norma corrente

    End Sub

    ''' <summary>
    ''' Refills code, shaft diameters and material; selecting a shaft diameter in
    ''' populateComboShaftDiameter fires ComboDiamShaft_SelectedIndexChanged, which refills the
    ''' torus diameters and re-syncs the code.
    ''' </summary>
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        populateComboCode()
        populateComboShaftDiameter()
        populateComboMaterial()

        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        StatusLabel.Text = objNormativeData.Description

        ' A normative change also re-runs the automatic match, since the new .dat may list
        ' different diameters.
        If (ToggleAuto.Visible = True) And (ToggleAuto.Checked = True) Then
            searchMisuraAuto()
        End If
        'IL TOOLTIPTEXT della statusLabelDatfile corrisponde al path del file .dat attualmente in uso 
        Try
            Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
            If Not strLibDataFolder.EndsWith("\") Then
                strLibDataFolder += "\"
            End If
            Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)
            ' Unlike the other path builders, the comp folder keeps any leading backslash here;
            ' errors are ignored so the tooltip simply keeps its old path.
            Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

            StatusLabelDatFile.ToolTipText = strDatFile

        Catch ex As Exception
        End Try

    End Sub

    Private Sub StatusLabelDatFile_Click(sender As Object, e As EventArgs) Handles StatusLabelDatFile.Click

        ' Opens the current .dat file in Notepad with the runas verb, so the shell asks for
        ' elevation; a refused prompt or any start error is ignored.
        If (My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText)) = True Then

            Try
                Dim pinfo As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                pinfo.Arguments = StatusLabelDatFile.ToolTipText
                pinfo.Verb = "runas"

                System.Diagnostics.Process.Start(pinfo)

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same as StatusLabelDatFile_Click, but for the normative INI file of the current standard.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim strLibDataFolder As String = ""
        Dim strNormativeIniFile As String

        strLibDataFolder = GetLibraryDataFolder(m_iIDNorma)

        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If

        strNormativeIniFile = GetLibraryINIFile(0)

        If (My.Computer.FileSystem.FileExists(strLibDataFolder & strNormativeIniFile)) = True Then

            Try

                Dim pinfo As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                pinfo.Arguments = strLibDataFolder & strNormativeIniFile
                pinfo.Verb = "runas"

                System.Diagnostics.Process.Start(pinfo)

            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub ComboDiamShaft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamShaft.SelectedIndexChanged

        ' Torus diameters depend on the shaft diameter, so they are refilled before the code is
        ' looked up from both.
        populateComboTorusDiameter()

        Dim strCode As String = GetCodeValue()

        SyncComboCode(strCode)

    End Sub

    Private Sub ComboDiamTorus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamTorus.SelectedIndexChanged

        ' Ignored while SyncComboCode holds the guard, so a programmatic code change does not
        ' trigger another lookup.
        If (m_bDontUpdateDialog = False) Then

            Dim strCode As String = GetCodeValue()

            SyncComboCode(strCode)
        End If

    End Sub

    Private Sub ComboCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCode.SelectedIndexChanged

        If (m_bDontUpdateDialog = False) Then

            Dim strCode As String = ComboCode.SelectedItem

            ' An empty code is ignored; otherwise the .dat file gives the shaft and torus
            ' diameters that belong to this code.
            If (strCode <> "") Then

                Dim strDiamShaft As String = ""
                Dim strDiamTorus As String = ""
                Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
                Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)

                If Not strLibDataFolder.EndsWith("\") Then
                    strLibDataFolder += "\"
                End If
                If strLibCompFolder.StartsWith("\") Then
                    strLibCompFolder = strLibCompFolder.Substring(1)
                End If

                Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
                Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

                If (DataUtils.FindDiametersUsingCode(strDatFile, strCode, strDiamShaft, strDiamTorus) = True) Then

                    Dim iIndex As Integer
                    iIndex = ComboDiamShaft.FindStringExact(strDiamShaft)
                    If (iIndex >= 0) Then
                        ' Shaft first: selecting it refills the torus list, so the torus diameter
                        ' can only be found after that; if the shaft is not listed the torus is
                        ' left alone.
                        ComboDiamShaft.SelectedIndex = iIndex

                        iIndex = ComboDiamTorus.FindStringExact(strDiamTorus)
                        If (iIndex >= 0) Then
                            ComboDiamTorus.SelectedIndex = iIndex
                        End If

                    End If
                End If
                ' A code picked by hand overrides automatic sizing.
                ToggleAuto.Checked = False

            End If
        End If

    End Sub

    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub

    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' Mode 0 generates both fields, 1 takes both from the user, 2 takes only the description,
        ' 3 takes only the part number; disabled boxes turn WhiteSmoke and editable ones White.
        If (ComboPNMode.SelectedIndex = 0) Then

            '"Description and part numbers are determinated automatically by plugin."
            txtDescr.Enabled = False
            txtPN.Enabled = False

            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke

        ElseIf (ComboPNMode.SelectedIndex = 1) Then

            '"Both Description and Part Number are specified manually by User."
            txtDescr.Enabled = True
            txtPN.Enabled = True

            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White

        ElseIf (ComboPNMode.SelectedIndex = 2) Then

            '"Specify a custom description and allow the module to generate a part number based on the custom description."
            txtDescr.Enabled = True
            txtPN.Enabled = False

            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke

        ElseIf (ComboPNMode.SelectedIndex = 3) Then

            '"Specify a custom part number while allowing the module to generate the description as it desires."
            txtDescr.Enabled = False
            txtPN.Enabled = True

            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White

        End If
    End Sub


    Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        ' Checking starts a match against the placement edge diameter; unchecking only unlocks the
        ' shaft combo and keeps the current size.
        If (ToggleAuto.Checked = True) Then
            searchMisuraAuto()
        Else
            ComboDiamShaft.Enabled = True
        End If
    End Sub

    Private Sub ComboHollowMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHollowMode.SelectedIndexChanged

        ' Index 2 shows the shape with the preview surface, indexes 0 and 1 with the normal
        ' surface; the model hollow itself changes only on Apply.
        If (ComboHollowMode.SelectedIndex = 0) Then
            Utils.SetSurfaceNormal(m_objShapePart)
        ElseIf (ComboHollowMode.SelectedIndex = 2) Then
            Utils.SetSurfacePreview(m_objShapePart)
        Else
            Utils.SetSurfaceNormal(m_objShapePart)
        End If


    End Sub

    Private Sub ComboCustomValues_TextChanged(sender As Object, e As EventArgs) Handles ComboCustomValues.TextChanged

        ' During load the grid is being set up, so edits are not mirrored.
        If (m_bOnInit = True) Then
            Return
        End If

        Dim objCell As DataGridViewCell
        ' The Tag holds the grid cell this combo is editing; text typed in the combo is copied
        ' into that cell.
        objCell = ComboCustomValues.Tag
        If (Not objCell Is Nothing) Then
            objCell.Value = ComboCustomValues.Text
        End If

    End Sub

    Private Sub ComboCustomTitles_TextChanged(sender As Object, e As EventArgs) Handles ComboCustomTitles.TextChanged

        If (m_bOnInit = True) Then
            Return
        End If

        Dim objCell As DataGridViewCell
        ' Same mirroring as ComboCustomValues_TextChanged, for the title column.
        objCell = ComboCustomTitles.Tag
        If (Not objCell Is Nothing) Then
            objCell.Value = ComboCustomTitles.Text
        End If

    End Sub

#End Region

#Region "General Buttons"

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first and switches to edit mode, so the close that follows keeps the shape
        ' unless hollow mode 2 is chosen.
        btnApply_Click(btnApply, New System.EventArgs)
        Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' True applies or removes the hollow; settings are saved only after the component update.
        updateComponent(True)
        m_bOnEdit = True
        saveSettings()
    End Sub

#End Region

#Region "Grid"

    Private Sub GridCustomData_Leave(sender As Object, e As EventArgs) Handles GridCustom.Leave
        ' Leaving the grid drops its selection, so no cell stays highlighted.
        GridCustom.ClearSelection()

    End Sub

    Private Sub GridCustomData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GridCustom.CellEnter

    End Sub

#End Region

#Region "Trccia"
    Private Sub btnTriBall_Click(sender As Object, e As EventArgs) Handles btnTriBall.Click
        ' Requires m_objShapePart; focus moves to the host window first so the posted key-down
        ' message with code 121 goes to it, with lParam passed as Nothing, which converts to 0.
        Dim hwndIroncad As Integer

        hwndIroncad = m_objShapePart.application.HWND
        apiSetFocus(hwndIroncad)


        apiPostMessage(hwndIroncad, WM_KEYDOWN, 121, Nothing)

    End Sub
#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Two fill-width columns and 25 fixed rows that users cannot add to, sort or resize; any error
    ''' jumps to Fine and leaves the grid as set up so far.
    ''' </summary>
    Private Sub initGridCustom()
        'Imposta le proprietà della datagrid
        On Error GoTo ErrHandler
        With GridCustom
            .ColumnCount = 2 ' N. Columns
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
            ' Fixed starting size; updateComponent and updateDialog add rows in blocks of 5 when
            ' stored custom data goes past the last row.
            .Rows.Add(25)

            .Columns(0).Name = My.Resources.CUSTOM_NAME '"Column Name"
            .Columns(1).Name = My.Resources.CUSTOM_VALUE '"Column Value"

            .ClearSelection()
            .Refresh()

        End With

Fine:
        Exit Sub

ErrHandler:
        GoTo Fine
    End Sub

    ''' <summary>
    ''' Builds the normative INI path from the standard's data folder and the family's INI name,
    ''' fills the combo with entries for the current component type, and selects the first, which
    ''' fires the normative cascade when the index changes.
    ''' </summary>
    Private Sub populateComboNormative()

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strNormativeIniFile As String = GetLibraryINIFile(m_iIDFamily)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If

        Dim strNormativeFile As String = strLibDataFolder & strNormativeIniFile

        If (DataUtils.populateComboNormative(strNormativeFile, m_iIDComponent, ComboNormative) = True) Then
            ComboNormative.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Builds the .dat path, e.g. data folder "D:\Data" plus comp folder "\OR\" gives "D:\Data\OR\"
    ''' followed by FileDim, after the leading backslash is stripped.
    ''' </summary>
    Private Sub populateComboShaftDiameter()

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If
        If strLibCompFolder.StartsWith("\") Then
            strLibCompFolder = strLibCompFolder.Substring(1)
        End If
        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

        ' The previous selection is kept by prefix match after the refill, so "12" would pick the
        ' first entry starting with "12"; with no previous value or no match the first entry is
        ' chosen.
        Dim strTemp As String = ""
        If (ComboDiamShaft.SelectedItem Is Nothing = False) Then

            strTemp = ComboDiamShaft.SelectedItem.ToString

        End If

        If (DataUtils.populateComboShaftDiameter(strDatFile, ComboDiamShaft) = True) Then

            If (strTemp <> "") Then

                Dim iIndex As Integer

                iIndex = ComboDiamShaft.FindString(strTemp)
                If (iIndex >= 0) Then
                    ComboDiamShaft.SelectedIndex = iIndex
                Else
                    ComboDiamShaft.SelectedIndex = 0
                End If

            Else
                ComboDiamShaft.SelectedIndex = 0
            End If

        End If

    End Sub

    Private Sub populateComboCode()

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)

        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If
        If strLibCompFolder.StartsWith("\") Then
            strLibCompFolder = strLibCompFolder.Substring(1)
        End If

        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

        ' The code list is refilled without restoring a selection;
        ' ComboDiamShaft_SelectedIndexChanged later selects the code that matches the diameters.
        If (DataUtils.populateComboCode(strDatFile, ComboCode) = True) Then
        End If

    End Sub

    ''' <summary>
    ''' Material list comes from the material folder plus the normative's FileMat; the previous
    ''' material is searched by prefix, otherwise the first entry is chosen.
    ''' </summary>
    Private Sub populateComboMaterial()

        Dim strMatFolder As String = GetMaterialFolder()

        Dim strTemp As String

        If Not strMatFolder.EndsWith("\") Then
            strMatFolder += "\"
        End If

        strTemp = ComboMaterial.SelectedItem

        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        Dim strMatFile As String = strMatFolder & objNormativeData.FileMat

        If (DataUtils.populateComboMaterial(strMatFile, ComboMaterial) = True) Then

            If (strTemp <> "") Then

                Dim iIndex As Integer

                iIndex = ComboMaterial.FindString(strTemp)
                If (iIndex > 0) Then
                    ComboMaterial.SelectedIndex = iIndex
                Else
                    ComboMaterial.SelectedIndex = 0
                End If

            Else
                ComboMaterial.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub populateComboTorusDiameter()


        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If
        If strLibCompFolder.StartsWith("\") Then
            strLibCompFolder = strLibCompFolder.Substring(1)
        End If
        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

        Dim strTemp As String = ""
        If (ComboDiamTorus.SelectedItem Is Nothing = False) Then

            strTemp = ComboDiamTorus.SelectedItem.ToString

        End If

        ' Only torus diameters listed for the selected shaft diameter are loaded, so this must run
        ' after the shaft combo has a selection.
        If (DataUtils.populateComboTorusDiameter(strDatFile, ComboDiamShaft.SelectedItem, ComboDiamTorus) = True) Then

            If (strTemp <> "") Then

                Dim iIndex As Integer

                iIndex = ComboDiamTorus.FindString(strTemp)
                If (iIndex >= 0) Then
                    ComboDiamTorus.SelectedIndex = iIndex
                Else
                    ComboDiamTorus.SelectedIndex = 0
                End If

            Else
                ComboDiamTorus.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the .dat code for the current shaft and torus selection, passing the torus index as
    ''' well; SyncComboCode leaves the code combo unchanged when the result is not in its list.
    ''' </summary>
    Private Function GetCodeValue() As String

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If
        If strLibCompFolder.StartsWith("\") Then
            strLibCompFolder = strLibCompFolder.Substring(1)
        End If
        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

        Return DataUtils.FindCodeUsingDiameters(strDatFile, ComboDiamShaft.SelectedItem, ComboDiamTorus.SelectedItem, ComboDiamTorus.SelectedIndex)

    End Function

    Private Sub searchMisuraAuto()
        ' On a match the shaft combo is locked and the auto toggle checked; otherwise sizing falls
        ' back to the first shaft diameter and the toggle is cleared.
        If (getMisuraAuto(True) = True) Then
            ComboDiamShaft.Enabled = False
            ToggleAuto.Checked = True
        Else
            ComboDiamShaft.SelectedIndex = 0
            ComboDiamShaft.Enabled = True
            ToggleAuto.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Converts the placement edge diameter from page units into the unit declared in the .dat,
    ''' rounds to 5 decimals, asks FindShaftDiameter (bMode passed through) for the listed diameter
    ''' text, and returns True only if that text exactly matches an entry of the shaft combo.
    ''' </summary>
    Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean

        Dim strLibDataFolder As String = GetLibraryDataFolder(m_iIDNorma)
        Dim strLibCompFolder As String = GetLibraryCompFolder(m_iIDFamily)
        If Not strLibDataFolder.EndsWith("\") Then
            strLibDataFolder += "\"
        End If
        If strLibCompFolder.StartsWith("\") Then
            strLibCompFolder = strLibCompFolder.Substring(1)
        End If
        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem

        Dim strDatFile As String = strLibDataFolder & strLibCompFolder & objNormativeData.FileDim

        Dim iUnit As ICUnit = DataUtils.GetUnitOfMeasure(strDatFile)

        Dim bRetVal As Boolean = False

        Dim dDiamShaft As Double
        ' Rounding removes tiny conversion noise, e.g. 19.9999999997 becomes 20 before the lookup.
        dDiamShaft = Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, iUnit), 5)

        Dim strLastPrec As String = DataUtils.FindShaftDiameter(strDatFile, dDiamShaft, bMode)
        If (strLastPrec <> "") Then

            Dim iIndex As Integer
            iIndex = ComboDiamShaft.FindStringExact(strLastPrec)
            If (iIndex >= 0) Then
                ComboDiamShaft.SelectedIndex = iIndex
                bRetVal = True
            End If
        End If

        Return bRetVal

    End Function

    ''' <summary>
    ''' Setting ComboNorma fires its handler, which refills normatives with the previous component
    ''' ID; they are refilled again after the saved ID has been checked against the tab mode.
    ''' </summary>
    Private Sub getSettings()

        Try

            ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "Norme", "0"))
            m_iIDComponent = CInt(GetSetting("IronPROXT-ORings", "ORings", "ComponentAct", "1"))

            ' With m_bIsOnSolidEdge only shaft IDs 1, 2 and 6 are kept, otherwise the ID falls
            ' back to 1; without it only hole IDs 3, 4 and 5 are kept, otherwise it falls back to
            ' 4.
            If (m_bIsOnSolidEdge = True) Then
                If (m_iIDComponent = 1) Or (m_iIDComponent = 2) Or (m_iIDComponent = 6) Then
                    dropBtnOringShaft.Appearance.Image = (m_iIDComponent - 1)
                    If (m_iIDComponent = 6) Then
                        dropBtnOringShaft.Appearance.Image = 2
                    End If
                    dropBtnOringShaft.Tag = m_iIDComponent
                    dropBtnOringHole.Tag = 3
                    dropBtnOringHole.Appearance.Image = 3
                Else
                    m_iIDComponent = 1
                    dropBtnOringShaft.Appearance.Image = 0
                    dropBtnOringShaft.Tag = m_iIDComponent
                    dropBtnOringHole.Tag = 3
                    dropBtnOringHole.Appearance.Image = 3
                End If

            Else

                If (m_iIDComponent = 3) Or (m_iIDComponent = 4) Or (m_iIDComponent = 5) Then
                    dropBtnOringHole.Appearance.Image = m_iIDComponent
                    dropBtnOringHole.Tag = m_iIDComponent
                    dropBtnOringShaft.Appearance.Image = 0
                    dropBtnOringShaft.Tag = 1
                Else
                    m_iIDComponent = 4
                    dropBtnOringHole.Tag = m_iIDComponent
                    dropBtnOringHole.Appearance.Image = m_iIDComponent
                    dropBtnOringShaft.Appearance.Image = 0
                    dropBtnOringShaft.Tag = 1
                End If
            End If

            populateComboNormative()

            ' Order follows the cascade: normative, then shaft, then torus, since each refill
            ' depends on the previous selection. A saved index that is out of range throws, and
            ' the Catch skips every remaining setting silently.
            ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "IDNormative", "0"))
            ComboDiamShaft.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "IDShaftDiam", "0"))
            ComboDiamTorus.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "IDTorusDiam", "0"))
            ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "IDMaterial", "0"))
            ComboHollowMode.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "IDHollowMode", "0"))
            TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-ORings", "ORings", "AddPrefix", "0")) <> 0
            ToggleBOM.Checked = Val(GetSetting("IronPROXT-ORings", "ORings", "AddToBOM", "1")) <> 0
            ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-ORings", "ORings", "PNMode", "0"))
            txtBOMPrefix.Text = GetSetting("IronPROXT-ORings", "ORings", "PNPrefix", "")
            ' The saved text is converted to Boolean on assignment, so "-1" written by
            ' saveSettings reads back as True.
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-ORings", "ORings", "PartNameUsingDescr", "0")


        Catch ex As Exception

        End Try
    End Sub

    Private Sub saveSettings()

        Try
            ' Booleans go through CInt, so True is stored as "-1" and False as "0", which the
            ' Val(...) <> 0 checks in getSettings accept.
            SaveSetting("IronPROXT-ORings", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-ORings", "Dialog", "Left", CStr(Me.Left))
            SaveSetting("IronPROXT-ORings", "ORings", "Norme", CStr(ComboNorma.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "ComponentAct", CStr(m_iIDComponent))
            SaveSetting("IronPROXT-ORings", "ORings", "IDNormative", CStr(ComboNormative.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "IDShaftDiam", CStr(ComboDiamShaft.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "IDTorusDiam", CStr(ComboDiamTorus.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "IDMaterial", CStr(ComboMaterial.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "IDHollowMode", CStr(ComboHollowMode.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "AddPrefix", CStr(CInt(TogglePNPrefix.Checked)))
            SaveSetting("IronPROXT-ORings", "ORings", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))
            SaveSetting("IronPROXT-ORings", "ORings", "PNMode", CStr(ComboPNMode.SelectedIndex))
            SaveSetting("IronPROXT-ORings", "ORings", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-ORings", "ORings", "PartNameUsingDescr", CStr(CInt(TogglePartNameUsingDescr.Checked)))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The first mismatch found decides the result: 1 (rebuild) for shape, type, standard, data
    ''' file, code or normative changes, 2 (rewrite parameters and BOM data) for material, flags,
    ''' texts and custom data; the checks run in a fixed order.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        '0: nessuna modifica
        '1: reload
        '2: modifica parametri

        If (m_objShapePart Is Nothing) Then
            Return (1)
        End If

        ' Side effect: when the active tab's drop button tag differs from m_iIDComponent, the ID
        ' is taken from the tag before 1 is returned.
        If (TabTypes.Tabs(0).Selected = True) Then
            If (m_iIDComponent <> Val(dropBtnOringShaft.Tag)) Then
                If (Val(dropBtnOringShaft.Tag) > 0) Then
                    m_iIDComponent = Val(dropBtnOringShaft.Tag)
                    Return (1)
                End If
            End If
        Else
            If (m_iIDComponent <> Val(dropBtnOringHole.Tag)) Then
                If (Val(dropBtnOringHole.Tag) > 0) Then
                    m_iIDComponent = Val(dropBtnOringHole.Tag)
                    Return (1)
                End If
            End If
        End If

        Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
        ' Only the file name is compared, because updateComponent stores FileDim without a folder
        ' in FileData.
        Dim strDatFile As String = objNormativeData.FileDim

        If (m_cCompToEdit Is Nothing) Then
            Return (1)
        End If

        If (m_cCompToEdit.IDNormativa <> m_iIDNorma) Then
            Return (1)
        End If

        If (m_cCompToEdit.IDTypeComponent <> m_iIDComponent) Then
            Return (1)
        End If

        If (m_cCompToEdit.FileData <> strDatFile) Then
            Return (1)
        End If

        ' Example: only the part number text differs, so every check up to PartNumber passes and 2
        ' is returned.
        If (m_cCompToEdit.FileMaterial <> objNormativeData.FileMat) Then
            ' Material
            Return (2)
        End If

        If (m_cCompToEdit.AddPrefixTOPartNumber <> TogglePNPrefix.Checked) Then
            Return (2)
        End If

        If (m_cCompToEdit.AddToBOM <> ToggleBOM.Checked) Then
            Return (2)
        End If

        If (m_cCompToEdit.Code <> ComboCode.SelectedItem) Then ' Dimensioni
            Return (1)
        End If

        If (m_cCompToEdit.PartNumberAuto <> ComboPNMode.SelectedIndex) Then
            Return (2)
        End If

        If (m_cCompToEdit.PartNameUsingDescr <> TogglePartNameUsingDescr.Checked) Then
            Return (2)
        End If

        If (m_cCompToEdit.Material <> ComboMaterial.SelectedItem) Then ' Material
            Return (2)
        End If

        If (m_cCompToEdit.Normative <> objNormativeData.Name) Then
            Return (1)
        End If

        If (m_cCompToEdit.PartNumber <> txtPN.Text) Then
            Return (2)
        End If

        If (m_cCompToEdit.Description <> txtDescr.Text) Then
            Return (2)
        End If

        If (m_cCompToEdit.PrefixPartNumber <> txtBOMPrefix.Text) Then
            Return (2)
        End If

        Dim objCustomData As tCustomData()
        objCustomData = m_cCompToEdit.CustomData
        If (objCustomData Is Nothing = False) Then
            Dim i As Integer
            ' Grid rows are compared with the stored custom data by index, title and value; any
            ' difference counts as a parameter change.
            For i = 0 To GridCustom.Rows.Count - 1
                If (GridCustom.Rows(i).Cells(0).Value <> objCustomData(i).strTitle) Or _
                    (GridCustom.Rows(i).Cells(1).Value <> objCustomData(i).strValue) Then
                    Return (2)
                End If
            Next
        End If

        Return (0)

    End Function

    ''' <summary>
    ''' Mode 0 touches only the hollow; modes 1 and 2 copy every control into the model, then
    ''' create, rebuild or re-tag the shape, and read back the generated fields.
    ''' </summary>
    Private Sub updateComponent(ByVal bApplyHole As Boolean)

        Dim iUpdateMode As Integer
        iUpdateMode = GetUpdateMode()

        Select Case iUpdateMode

            Case 0 ' non cambiato niente

                If (bApplyHole = True) Then
                    If (Not m_cCompToEdit Is Nothing) Then
                        If (ComboHollowMode.SelectedIndex > 0) Then
                            m_cCompToEdit.CreateHollow(m_objShapePart)
                        Else
                            m_cCompToEdit.RemoveHollow(m_objShapePart)
                        End If

                    End If
                End If

            Case Else

                Dim objNormativeData As NormativeData = ComboNormative.SelectedItem
                Dim strDatFile As String = objNormativeData.FileDim

                If (m_cCompToEdit Is Nothing) Then
                    ' Insert mode: the model is created on the first update and kept for later
                    ' Apply comparisons.
                    m_cCompToEdit = New Oring()
                End If

                If (Not m_cCompToEdit Is Nothing) Then

                    m_cCompToEdit.IDNormativa = m_iIDNorma
                    m_cCompToEdit.IDTypeComponent = m_iIDComponent
                    m_cCompToEdit.FileData = strDatFile
                    m_cCompToEdit.FileMaterial = objNormativeData.FileMat
                    m_cCompToEdit.Material = ComboMaterial.SelectedItem

                    Dim strMatFolder As String = GetMaterialFolder()
                    If Not strMatFolder.EndsWith("\") Then
                        strMatFolder += "\"
                    End If
                    Dim strMatDBFile As String = strMatFolder & objNormativeData.FileMat
                    ' Density is looked up by material name in the same material file the combo
                    ' was filled from.
                    m_cCompToEdit.Density = DataUtils.GetMaterialDensity(strMatDBFile, ComboMaterial.SelectedItem)

                    m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
                    m_cCompToEdit.AddToBOM = ToggleBOM.Checked

                    m_cCompToEdit.Code = ComboCode.SelectedItem
                    m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex
                    m_cCompToEdit.PartNameUsingDescr = TogglePartNameUsingDescr.Checked
                    m_cCompToEdit.Normative = objNormativeData.Name
                    m_cCompToEdit.NormativeDescription = objNormativeData.Description

                    m_cCompToEdit.PartNumber = txtPN.Text
                    m_cCompToEdit.Description = txtDescr.Text
                    m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text

                    ' In insert mode the unique ID is taken only when a shape already exists; on
                    ' the first build it is skipped because the shape is created below.
                    If (m_bOnEdit = False) Then
                        If (Not m_objShapePart Is Nothing) Then
                            m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
                        End If
                    Else
                        m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
                    End If

                    Dim i As Integer
                    Dim objCustomData As tCustomData()
                    ' ReDim takes an upper bound, so the array has RowCount+1 entries; the loop
                    ' fills the first RowCount, and the last keeps empty fields.
                    ReDim objCustomData(GridCustom.RowCount)
                    If (Not objCustomData Is Nothing) Then
                        For i = 0 To GridCustom.Rows.Count - 1

                            objCustomData(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                            objCustomData(i).strValue = GridCustom.Rows(i).Cells(1).Value

                        Next
                    End If
                    m_cCompToEdit.CustomData = objCustomData

                    If (m_objShapePart Is Nothing) Then

                        ' A new shape is created under the placement parent, then moved and
                        ' rotated using the placement vectors and angle.
                        m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)


                        If (m_objShapePart Is Nothing = False) Then
                            SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
                            SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
                        End If
                    Else
                        ' Mode 1 rebuilds the geometry inside the existing shape; mode 2 only
                        ' rewrites its BOM information.
                        If (iUpdateMode = 1) Then

                            m_cCompToEdit.CreateInPart(m_objShapePart)
                        Else
                            m_cCompToEdit.setBOMInformations(m_objShapePart)
                        End If
                    End If

                    If (bApplyHole = True) Then
                        If (ComboHollowMode.SelectedIndex > 0) Then
                            m_cCompToEdit.CreateHollow(m_objShapePart)
                        Else
                            m_cCompToEdit.RemoveHollow(m_objShapePart)
                        End If

                    End If

                    ' Kept current so btnInfo_Click can reach the application.
                    m_cIZElement = m_cCompToEdit.IZElementPart

                    ' Riporta i campi *automatici* del databse in utente 
                    txtDescr.Text = m_cCompToEdit.Description
                    txtPN.Text = m_cCompToEdit.PartNumber


                    objCustomData = m_cCompToEdit.CustomData
                    If (objCustomData Is Nothing = False) Then
                        For i = 0 To objCustomData.Length - 1
                            If (objCustomData(i).strTitle <> "") And (objCustomData(i).strValue <> "") Then
                                ' Rows grow by 5 once, when the index reaches the last row, so
                                ' each stored entry has a row to land in.
                                If (i >= GridCustom.RowCount - 1) Then
                                    GridCustom.Rows.Add(5)
                                End If

                                GridCustom.Rows(i).Cells(0).Value = objCustomData(i).strTitle
                                GridCustom.Rows(i).Cells(1).Value = objCustomData(i).strValue

                            End If
                        Next
                    End If


                    ' Reapplies the surface look chosen in ComboHollowMode, since create or
                    ' rebuild may reset it.
                    If (ComboHollowMode.SelectedIndex = 2) Then
                        Utils.SetSurfacePreview(m_objShapePart)
                    Else
                        Utils.SetSurfaceNormal(m_objShapePart)
                    End If

                    m_objShapePart.page.update()

                End If
        End Select


    End Sub

    ''' <summary>
    ''' Loads every control from m_cCompToEdit: type and tab first, then normative, code, diameters,
    ''' material, flags and texts, because each combo's contents depend on the selection before it.
    ''' </summary>
    Private Sub updateDialog()
        m_iIDComponent = m_cCompToEdit.IDTypeComponent
        m_iIDNorma = m_cCompToEdit.IDNormativa

        If (m_iIDComponent = 1) Or (m_iIDComponent = 2) Or (m_iIDComponent = 6) Then
            dropBtnOringShaft.Appearance.Image = (m_iIDComponent - 1)
            If (m_iIDComponent = 6) Then
                dropBtnOringShaft.Appearance.Image = 3
            End If
            TabTypes.Tabs(0).Selected = True
        Else
            dropBtnOringShaft.Appearance.Image = 0
            dropBtnOringHole.Appearance.Image = m_iIDComponent
            TabTypes.Tabs(1).Selected = True
        End If

        ' Read again from the model after the tab selection, since changing tabs can set
        ' m_iIDComponent from a drop button tag.
        m_iIDComponent = m_cCompToEdit.IDTypeComponent

        populateComboNormative()
        Dim iIndex As Integer

        iIndex = ComboNormative.FindStringExact(m_cCompToEdit.Normative)
        If (iIndex >= 0) Then
            ComboNormative.SelectedIndex = iIndex
        End If

        ' Selecting the code comes before the diameters; the diameter searches below then pick the
        ' stored sizes.
        SyncComboCode(m_cCompToEdit.Code)

        ' Decimal commas are turned into dots to match the list text, e.g. 12.5 formatted as
        ' "12,5" becomes "12.5"; FindString matches by prefix.
        iIndex = ComboDiamShaft.FindString(m_cCompToEdit.ShaftDiameter.ToString.Replace(",", "."))
        If (iIndex >= 0) Then ' Diametro
            ComboDiamShaft.SelectedIndex = iIndex
        End If
        iIndex = ComboDiamTorus.FindString(m_cCompToEdit.TorusDiameter.ToString.Replace(",", "."))
        If (iIndex >= 0) Then
            ComboDiamTorus.SelectedIndex = iIndex
        End If

        iIndex = ComboMaterial.FindStringExact(m_cCompToEdit.Material)
        If (iIndex >= 0) Then
            ComboMaterial.SelectedIndex = iIndex
        End If

        TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
        ToggleBOM.Checked = m_cCompToEdit.AddToBOM
        ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
        txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber


        txtDescr.Text = m_cCompToEdit.Description
        txtPN.Text = m_cCompToEdit.PartNumber
        m_cIZElement = m_cCompToEdit.IZElementPart

        ' Inizializzazione dell'array di custom data
        Dim objCustomData As tCustomData()
        objCustomData = m_cCompToEdit.CustomData
        If (objCustomData Is Nothing = False) Then
            Dim i As Integer
            For i = 0 To objCustomData.Length - 1
                If (objCustomData(i).strTitle <> "") And (objCustomData(i).strValue <> "") Then
                    ' Adds blocks of 5 until row i is before the last row, e.g. 25 rows and i = 24
                    ' grows the grid to 30.
                    While (i >= GridCustom.RowCount - 1)
                        GridCustom.Rows.Add(5)
                    End While
                    GridCustom.Rows(i).Cells(0).Value = objCustomData(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = objCustomData(i).strValue
                End If
            Next
        End If

    End Sub

    Private Sub TabTypes_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabTypes.SelectedTabChanged

        ' Skipped before normatives exist and during load, so tab changes made while Load sets up
        ' the dialog do not refill lists.
        If (ComboNormative.Items.Count = 0) Then
            Return
        End If
        If (m_bOnInit = True) Then
            Return
        End If

        If (TabTypes.Tabs(0).Selected = True) Then
            ' The selected tab's drop button tag holds the last type chosen in that group, and the
            ' normative list is refilled for it.
            m_iIDComponent = Val(dropBtnOringShaft.Tag)

        Else
            m_iIDComponent = Val(dropBtnOringHole.Tag)

        End If

        populateComboNormative()

    End Sub

    Private Sub SyncComboCode(ByVal strCode As String)
        ' The guard stays raised only while the index is set, so ComboCode_SelectedIndexChanged
        ' does not look up diameters again; a code not in the list leaves the selection unchanged.
        m_bDontUpdateDialog = True

        Dim iIndex As Integer
        iIndex = ComboCode.FindStringExact(strCode)
        If (iIndex >= 0) Then
            ComboCode.SelectedIndex = iIndex
        End If
        m_bDontUpdateDialog = False
    End Sub

#End Region

End Class
