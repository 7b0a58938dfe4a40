' Runs a dialog that places a new holder-ring part in the IronCAD scene, or edits an existing one,
' from library tables chosen through a chain of combos. The chain goes norm, then normative list,
' then shaft diameters, then ring diameters, then the code text. Each step's change handler
' refills the next list. updateComponent copies the dialog state into the AnTenuta object in
' m_cCompToEdit. That object then creates the shape or updates it in place, and updateDialog does
' the reverse when editing. The caller must set the write-only properties and OnEdit before the
' form loads, because Load reads them. For a new part, Load creates a preview shape at once, and
' closing deletes it unless Apply or OK has run first.
Imports XCADCOMLib = interop.ICApiIronCAD

Imports Infragistics.Win
Imports Infragistics.Win.Misc

Imports CXml = Microsoft.VisualBasic
Imports XCADAPI = interop.ICApiIronCAD
Imports ICAOCommon

Imports System.IO
Imports System.Xml

Imports IPROMain

Public Class dlgHolderRings

    ''' <summary>
    ''' Win32 SetFocus, used to give keyboard focus back to the host application's main window when
    ''' the dialog closes or the TriBall button runs.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Win32 PostMessageA queues a message without waiting for it to be handled; btnTriBall_Click
    ''' uses it to send a key-down to the host window.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101

    ' Member Vars
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' True while Load fills the controls; the custom-grid combo handlers test it so that filling
    ''' their text does not write into grid cells.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Mirrors ComboNorma.SelectedIndex; it picks the library data folder and is compared with the
    ''' component's IDNormativa to decide between rebuilding and updating.
    ''' </summary>
    Private m_iIDNorma As Integer
    ''' <summary>
    ''' Set to 0 in Load and nowhere else, so every INI and component-folder lookup uses family 0.
    ''' </summary>
    Private m_iIDFamily As Integer 'Always normative
    ''' <summary>
    ''' One-based ring type taken from the option buttons' Tag; images are looked up with this value
    ''' minus one.
    ''' </summary>
    Private m_iIDComponent As Integer
    ''' <summary>
    ''' When set, Load hides the data tab, shows the licence notice and forces custom part-number
    ''' mode.
    ''' </summary>
    Private m_bLicenseExpired As Boolean

    ''' <summary>
    ''' Supplies the parent, position, rotation and edge diameter for a new part; updateComponent
    ''' needs it whenever no shape exists yet.
    ''' </summary>
    Private m_cPlacement As Placement
    ''' <summary>
    ''' The scene shape being placed or edited; it stays Nothing until updateComponent creates it,
    ''' and most scene handlers exit early while it is Nothing.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Refreshed from the component after each update or dialog fill; btnInfo_Click reads its
    ''' Application.
    ''' </summary>
    Private m_cIZElement As XCADAPI.IZElement

    ''' <summary>
    ''' Holds the parameters last applied to the shape; GetUpdateMode compares them with the dialog
    ''' to choose the kind of update.
    ''' </summary>
    Private m_cCompToEdit As AnTenuta

    ''' <summary>
    ''' setActiveLanguage runs before InitializeComponent so that whatever it sets is already in
    ''' place when the controls are built.
    ''' </summary>
    Public Sub New()

        Call setActiveLanguage()

        ' Form init code
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' True when the dialog was opened on an existing ring. It must be set before Load. Apply sets
    ''' it to True, which stops FormClosing from deleting the shape.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            OnEdit = m_bOnEdit
        End Get
        Set(ByVal bOnEdit As Boolean)
            m_bOnEdit = bOnEdit
        End Set
    End Property

    Public WriteOnly Property LicenseExpired() As Boolean
        Set(ByVal bLicenseExpired As Boolean)
            m_bLicenseExpired = bLicenseExpired
        End Set
    End Property


    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            m_cPlacement = value
        End Set
    End Property

    ''' <summary>
    ''' Typed As Object but stored in an AnTenuta field, so the value is converted late at
    ''' assignment and a value of another type fails there.
    ''' </summary>
    Public WriteOnly Property ComponentToEdit() As Object
        Set(ByVal value As Object)
            m_cCompToEdit = value
        End Set
    End Property

    ''' <summary>
    ''' The shape to edit; for a new placement it can be left Nothing so that Load creates one.
    ''' </summary>
    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal value As Object)
            m_objShapePart = value
        End Set
    End Property

    ' ************** DIALOG ************** '
    Private Sub dlgHRings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Becomes True when the norm list cannot be filled; all combo setup and the component
        ' update are then skipped.
        Dim bError As Boolean

        ' The TriBall toggle state is remembered across sessions and defaults to checked (1) on
        ' first run.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-HRings", "Dialog", "TriBall", 1))

        ' Restore Top & Left
        Me.Top = Val(GetSetting("IronPROXT-HRings", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-HRings", "Dialog", "Left", Me.Left))

        ' Check Windows left e top position
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            ' A stored position can lie off the primary screen, for example one saved on a monitor
            ' that is no longer attached. With a width of 1920 and a stored Left of 2500, the
            ' dialog moves to 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' Lower bounds: a negative stored coordinate is pulled back to the screen origin.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If
        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If

        ' Any failure during setup shows the init error and disables Apply, OK and TriBall, so
        ' only Cancel is left working.
        Try

            ' Get Nomalizations & Images
            Call populateGridComboWithCustomNames(ComboCustomTitles)

            ' These must be set before any combo is filled, because the library paths and the
            ' normative list depend on them.
            m_iIDFamily = 0 ' OR by natura
            m_iIDComponent = 1

            ' Raised before the grid and combos are filled and cleared at the end of the success
            ' path.
            m_bOnInit = True ' Init Mode
            ' Init Grid Personalizzazioni
            Call initGridCustom()

            ' Init Mode PartNumber
            ComboPNMode.Items.Add(My.Resources.Resources.SN_PARTNUMBER_AUTO)
            ' The order of these items is meaningful: 0 automatic, 1 both fields custom, 2
            ' description only, 3 part number only. ComboPNMode_SelectedIndexChanged relies on it,
            ' and the index is stored as the component's PartNumberAuto.
            ComboPNMode.Items.Add(My.Resources.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNMode.Items.Add(My.Resources.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNMode.Items.Add(My.Resources.Resources.SN_PARTNUMBER_CUSTOM2)
            ' Selecting index 0 fires the mode handler, which disables and greys both text boxes.
            ComboPNMode.SelectedIndex = 0

            ' Code mode
            If m_bLicenseExpired Then
                ' Avviso messaggio che c'e' bisogno di attivare la dialog
                TabData.Visible = False
                ' Licence expired: the data tab is hidden, the notice panel is shown in its place,
                ' and custom mode (index 1) is forced so that both text boxes stay editable.
                PanelLicExpired.Left = 0
                PanelLicExpired.Visible = True
                ComboPNMode.SelectedIndex = 1

                ' Disattivo TriBall
                btnTriBall.Enabled = False

                Dim strApp As String = "IronPROXT"
                If IsICMechanical() Then
                    strApp = "IronCAD-Mechanical"
                End If
                ' The label text holds a %s placeholder that is replaced with the application name
                ' chosen by IsICMechanical.
                Me.lblLicExpired.Text = Me.lblLicExpired.Text.Replace("%s", strApp)
            End If

            bError = Not populateComboNorme(ComboNorma)
            ' Selecting the first norm fires ComboNorma_SelectedIndexChanged, which starts the
            ' whole combo chain.
            If Not bError Then

                ' Norma & Component
                ComboNorma.SelectedIndex = 0

                ' New placement: restore the last choices from the registry, refresh, optionally
                ' auto-match the diameter, then create the preview shape. Edit: fill the dialog
                ' from m_cCompToEdit.
                If Not m_bOnEdit Then
                    ' Estraggo parametri dal registry
                    Call getSettings() ' Le componenti vengono caricate nel change di combo

                    ' Called directly because SelectedIndexChanged fires only when the index
                    ' actually changes; this makes sure the diameter lists and status match the
                    ' current normative even when getSettings left the index unchanged.
                    Call ComboNormative_SelectedIndexChanged(Nothing, Nothing) 'Necessaria x le unita di misura
                    If Not m_cPlacement Is Nothing Then
                        ' Auto search is offered only when the placement carries an edge diameter.
                        ' ToggleAuto otherwise stays hidden, which keeps the normative handler
                        ' from auto-searching without a placement.
                        If Not m_bOnEdit And m_cPlacement.EdgeDiameter > 0 Then
                            ToggleAuto.Visible = True ' Abilito la possibilita di ricerca automatica
                            Call searchMisuraAuto()
                        End If
                    End If

                    ' With no shape yet, this creates the new part at the placement.
                    Call updateComponent()

                Else
                    ' Restore BOM Toggle
                    Me.TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-HRings", "HRings", "PartNameUsingDescr", 0)
                    Call updateDialog()
                End If

            End If

            ' Activate Shape in IronCAD Scene
            Call SelectShapeInScene(m_objShapePart)

            ' For a new placement with a valid licence, the TriBall button is simulated so that
            ' focus returns to the host window.
            If Not m_bLicenseExpired And Not m_bOnEdit Then
                ' Nascondo il registro del catalogo + set focus the applicazione
                Call btnTriBall_Click(Nothing, Nothing)
            End If

            ' From here on, the custom-grid combos write their text into the linked cells.
            m_bOnInit = False ' Init Mode

        Catch ex As Exception
            ' The error path leaves m_bOnInit True, so the custom-grid combos stay detached from
            ' the grid.
            MessageBox.Show(My.Resources.Resources.MSG_INIT_ERROR, "IPROHolderRings", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
            btnTriBall.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' For a new, never-applied component this deletes the preview shape, then returns focus to the
    ''' host. Every scene step is wrapped so that closing cannot fail.
    ''' </summary>
    Private Sub dlgHRings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim objPage As Object
        Dim hWnd As Integer
        Dim cSceneUtils As ICAOCommon.SceneUtils

        ' Check
        If m_objShapePart Is Nothing Then Exit Sub

        ' The page is captured first because the shape reference is cleared below, yet the page is
        ' still needed for ResetInteractor and for the window handle.
        objPage = m_objShapePart.page

        ' Se vuoto cancello l'item
        If Not m_bOnEdit Then
            If Not m_objShapePart Is Nothing Then
                Try
                    ' Deleting the shape and clearing all references happens in one Try; any
                    ' failure is swallowed so the form still closes.
                    cSceneUtils = New ICAOCommon.SceneUtils()
                    cSceneUtils.DeleteShape(m_objShapePart)
                    cSceneUtils = Nothing
                    m_cCompToEdit = Nothing

                    m_cPlacement = Nothing
                    m_objShapePart = Nothing
                    m_cIZElement = Nothing
                    Call ResetInteractor(objPage)
                Catch exShape As Exception
                End Try
            End If
        End If

        ' Set Focus to the application when ends
        Try
            ' The window handle is read by late binding through the page's application object.
            hWnd = objPage.application.HWND
            apiSetFocus(hWnd)

            ' In High Deformation Mode reset Cursor
            If Not ToggleTriBall.Checked Then
                Call ResetInteractor(objPage)
            End If
        Catch exc As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Also handles MouseEnter, so the scene selection is rechecked whenever the pointer enters the
    ''' form, not only on activation.
    ''' </summary>
    Private Sub dlgHRings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, Me.MouseEnter

        ' Controllo la selezione
        Dim objPage As Object
        Dim objShape As Object

        ' Check
        If m_objShapePart Is Nothing Then Exit Sub

        ' Uses the application's active page, which may differ from the shape's own page if the
        ' user switched documents.
        objPage = m_objShapePart.application.activepage

        ' Show Catalgo item selected
        If m_bOnEdit Then
            ' Check width another piston is selected during Edit
            If objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
                ' The selection collection is one-based, so Item(1) is the first selected shape.
                objShape = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)

                ' Reselect shape to edit
                If objShape Is m_objShapePart Then Exit Sub

                ' A Piston selected in the scene
                If isAnIronPROHolderRing(objShape) Then
                    ' Select new piston to modify
                    m_objShapePart = objShape
                    m_cCompToEdit = Nothing
                    ' Selecting another holder ring while editing retargets the dialog: a fresh
                    ' AnTenuta is built from that shape and updateDialog reloads every control
                    ' from it.
                    m_cCompToEdit = New AnTenuta(m_objShapePart)
                    Call updateDialog()
                Else ' A non piston selected
                    Try
                        ' Another kind of shape was selected, so the edited shape is reselected;
                        ' an exception here is taken to mean the shape was deleted, and the dialog
                        ' closes.
                        Call SelectShapeInScene(m_objShapePart)
                    Catch ex As Exception
                        ' Close this dialog -> Deleted Item
                        Me.Close()
                    End Try
                End If
            Else ' No Selection
                ' Check if the shape to edit is correctly selected otherwise close this window
                Try
                    Call SelectShapeInScene(m_objShapePart)
                Catch exS As Exception
                    ' Close this dialog -> Deleted Item
                    Me.Close()
                End Try
            End If

        Else ' New Shape
            ' New-shape path: whatever the user selected, selection is forced back to the preview
            ' shape, and an exception again closes the dialog.
            Try
                ' Consistency check
                If objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count = 0 Then
                    Call SelectShapeInScene(m_objShapePart)
                Else
                    If objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1) IsNot m_objShapePart Then
                        Call SelectShapeInScene(m_objShapePart)
                    End If
                End If
            Catch exNew As Exception
                ' Close this dialog -> Deleted Item
                Me.Close()
            End Try

        End If

    End Sub

    ' ************** TOGGLE VIEW ************** '
    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Saved immediately on every change and read back in Load.
        Call SaveSetting("IronPROXT-HRings", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

    ' ************** COMBO NORME ************** '
    Private Sub OptHRing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptHRing1.CheckedChanged, OptHRing2.CheckedChanged, OptHRing3.CheckedChanged

        Dim optHRing As RadioButton
        optHRing = sender

        ' Created is False while the form is still being built, so programmatic checks during
        ' construction do not trigger a reload.
        If optHRing.Created Then
            If optHRing.Checked Then

                ' The option's Tag holds the type number as text, so Tag "2" gives component type
                ' 2.
                m_iIDComponent = Val(optHRing.Tag)

                ' Change the buton selected in the dropmenu
                dropBtnHRing.Appearance.Image = optHRing.Image
                ' The drop button mirrors the chosen option's image and tag, so the closed
                ' drop-down shows the current type.
                dropBtnHRing.Tag = optHRing.Tag

                ' Carico le normative relative alla componente selezionata
                Call populateComboNormative()

                ' Chiudo il dropdown
                dropBtnHRing.CloseUp()
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' m_cIZElement is filled only by updateComponent or updateDialog, so the info dialog
        ' relies on one of them having run.
        Dim cLic As New IPROMain.IPROLic(m_cIZElement.Application)
        ' The version text is built as major.minor.revision, for example 2.5.17, with the build
        ' number left out.
        cLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision))
        cLic = Nothing
    End Sub


    ''' <summary>
    ''' Records the norm, reloads its normatives, and shows the library INI path in the status
    ''' tooltip, where StatusLabel_Click reads it. Family 0 is passed literally here, which matches
    ''' m_iIDFamily because that field is only ever 0.
    ''' </summary>
    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged

        Dim strLibraryRootDir As String
        Dim strLibraryIniFile As String

        m_iIDNorma = ComboNorma.SelectedIndex

        Call populateComboNormative()

        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        ' A trailing backslash is added so that plain concatenation builds a valid path, for
        ' example Lib becomes Lib\.
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"

        strLibraryIniFile = GetLibraryINIFile(0)
        StatusLabel.ToolTipText = strLibraryRootDir & strLibraryIniFile

    End Sub

    ''' <summary>
    ''' Refilling the shaft list first may change its selection, which in turn refills the ring list
    ''' and the code; the status, auto search and data-file tooltip then follow.
    ''' </summary>
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        Call populateComboShaftDiameter()

        Dim objNormativeData As NormativeData

        objNormativeData = ComboNormative.SelectedItem
        StatusLabel.Text = objNormativeData.Description

        ' Search Auto Diameter Code Mode
        If ToggleAuto.Visible And ToggleAuto.Checked Then
            Call searchMisuraAuto()
        End If

        ' File Dat
        Dim strFile As String
        Dim strKey As String
        Dim strLibraryRootDir As String

        ' A failure while building the path is ignored and leaves the previous tooltip in place.
        Try
            strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
            If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"

            strKey = GetLibraryCompFolder(m_iIDFamily)

            strFile = strLibraryRootDir & strKey & objNormativeData.FileDim
            StatusLabelDatFile.ToolTipText = strFile
        Catch ex As Exception
        End Try

    End Sub

    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
        ' The tooltip text doubles as storage for the data-file path. The runas verb asks for
        ' elevation when Notepad starts, and a refused prompt or failed launch is silently
        ' ignored.
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
            ' Using a notepad
            Try
                Dim psi As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                psi.Arguments = StatusLabelDatFile.ToolTipText
                psi.Verb = "runas"
                System.Diagnostics.Process.Start(psi)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the library INI in Notepad the same way, rebuilding the path instead of reading it
    ''' from the tooltip.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim strLibraryRootDir As String = ""
        Dim strLibraryIniFile As String

        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"

        strLibraryIniFile = GetLibraryINIFile(0)

        If My.Computer.FileSystem.FileExists(strLibraryRootDir & strLibraryIniFile) Then
            ' Using a notepad
            Try
                Dim psi As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                psi.Arguments = strLibraryRootDir & strLibraryIniFile
                psi.Verb = "runas"
                System.Diagnostics.Process.Start(psi)
            Catch ex As Exception

            End Try
        End If

    End Sub

    ' ************** COMBO QUOTE ************** '
    Private Sub ComboDiamShaft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDiamShaft.SelectedIndexChanged
        ' The ring list depends on the chosen shaft diameter, so it is refilled before the code is
        ' recomputed from both diameters.
        Call populateComboTorusDiameter()
        txtCode.Text = GetCodeValue()
    End Sub

    Private Sub ComboDiamTorus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDiamRing.SelectedIndexChanged
        txtCode.Text = GetCodeValue()
    End Sub

    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        ' The prefix text box is editable only while the prefix toggle is checked.
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub

    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' Each mode enables and whitens only the fields the user may type, and greys the rest with
        ' WhiteSmoke.
        If ComboPNMode.SelectedIndex = 0 Then ' Automatic
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then 'Custom
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then ' Da catalogo
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then ' Da catalogo
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub

    Private Sub ToggleAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        ' On failure searchMisuraAuto unchecks the toggle, which re-enters this handler and
        ' re-enables the shaft combo. When that method itself checks the toggle from unchecked,
        ' the handler runs the search a second time with the same result.
        If ToggleAuto.Checked Then
            Call searchMisuraAuto()
        Else
            ComboDiamShaft.Enabled = True
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK applies first; because Apply sets m_bOnEdit, the Close that follows keeps the shape.
        btnApply_Click(btnApply, New EventArgs)

        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Aggiorno il componente selezionato con lo stato della dialog
        Call updateComponent()

        ' Save data to register
        m_bOnEdit = True
        ' From now on later applies count as edits, and closing no longer deletes the shape; the
        ' dialog position and every choice are stored for the next new placement.
        Call saveSettings()
    End Sub

    ' ************** GRID DATA MANAGMENT ************** '
    Private Sub ComboCustomValues_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged

        Dim cCell As DataGridViewCell

        ' The Tag holds the grid cell linked by CellEnter, so typing in the combo writes straight
        ' into that cell; nothing is written during init or while no cell is linked.
        If m_bOnInit Then Exit Sub

        cCell = ComboCustomValues.Tag
        If Not cCell Is Nothing Then
            cCell.Value = ComboCustomValues.Text
        End If

    End Sub

    Private Sub ComboCustomTitles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged

        Dim cCell As DataGridViewCell

        ' Same link for the title combo and the name cell of the entered row.
        If m_bOnInit Then Exit Sub

        cCell = ComboCustomTitles.Tag
        If Not cCell Is Nothing Then
            cCell.Value = ComboCustomTitles.Text
        End If

    End Sub

    ''' <summary>
    ''' Clearing the selection on leave means no cell looks active once focus moves away.
    ''' </summary>
    Private Sub GridCustomData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCustom.Leave

        ' Deseleziono l'oggetto selezionato
        GridCustom.ClearSelection()

    End Sub


    Private Sub GridCustomData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustom.CellEnter
        ' The two combos edit the entered row: titles its name cell, values its value cell.
        ComboCustomTitles.Tag = Nothing : ComboCustomValues.Tag = Nothing
        ' The tags were cleared just before, so setting Text raises TextChanged without copying
        ' the old row's values into the previously linked cells.
        ComboCustomTitles.Text = CStr(GridCustom.Rows(e.RowIndex).Cells(0).Value)
        ' The value suggestions depend on the row's title, so they are loaded before the value
        ' text is set.
        Call populateComboItems(ComboCustomTitles.Text, ComboCustomValues)
        ComboCustomValues.Text = CStr(GridCustom.Rows(e.RowIndex).Cells(1).Value)
        ' The cells are linked last, after both texts are in place, so later typing edits this
        ' row.
        ComboCustomTitles.Tag = GridCustom.Rows(e.RowIndex).Cells(0)
        ComboCustomValues.Tag = GridCustom.Rows(e.RowIndex).Cells(1)
    End Sub
    ' ************** TRI CUBE ************** '
    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        Dim x As Integer

        ' Le seguenti API impostano il Focus nell'applicazione IronCAD, ma hanno
        ' Il problema che il CATALOGO che si sovrappone alla TRI BALL rimane visibile.
        ' all'utente quindi il trucco del F10 dopo il paletto HWND mi permette di
        ' nascondere il REGISTRO del Catalogo Prodotti
        x = m_objShapePart.application.HWND
        ' The handle comes from the part's application by late binding. The key-down is posted
        ' only after focus has moved, so the host window receives it; a Nothing lParam is passed
        ' as 0.
        apiSetFocus(x)
        apiPostMessage(x, WM_KEYDOWN, 121, Nothing)

    End Sub

#Region "FUNCTIONS"

    ' ************** GRID DATA MANAGMENT ************** '
    Private Sub initGridCustom()

        ' Any failure jumps to the empty handler, so a grid setup error is ignored and Load
        ' carries on.
        On Error GoTo ErrorHandler

        With GridCustom
            ' Column 0 holds names with a grey background, column 1 holds values; both columns
            ' share the width.
            .ColumnCount = 2

            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            ' The 0 values are converted to False.
            .RowHeadersVisible = 0 'False
            .AllowUserToOrderColumns = 0 'False
            .AllowUserToResizeColumns = 0 'False
            .AllowUserToResizeRows = 0 'False
            .AllowUserToAddRows = 0 'False

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            .SelectionMode = DataGridViewSelectionMode.CellSelect

            .Rows.Clear()
            ' A fixed 25 blank rows; with user row-adding off, rows only grow when component data
            ' is written back, five at a time.
            .Rows.Add(25)

            .Columns(0).Name = My.Resources.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.Resources.CUSTOM_VALUE

            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0

        Exit Sub

ErrorHandler:

    End Sub

    ''' <summary>
    ''' Builds the INI path from the norm folder and the family INI name, lets DataUtils list the
    ''' normatives for the current ring type, and selects the first one, which fires the normative
    ''' change cascade. On failure the previous selection is left.
    ''' </summary>
    Private Sub populateComboNormative()
        Dim strLibraryRootDir As String
        Dim strLibraryIniFile As String
        Dim bError As Boolean

        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)

        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"

        strLibraryIniFile = GetLibraryINIFile(m_iIDFamily)

        bError = Not DataUtils.populateComboNormative(strLibraryRootDir & strLibraryIniFile, m_iIDComponent, ComboNormative)
        If Not bError Then
            ComboNormative.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the shaft list from the normative's data file while keeping the user's previous
    ''' diameter when it still exists.
    ''' </summary>
    Private Sub populateComboShaftDiameter()

        Dim objNormativeData As NormativeData
        Dim strLibraryRootDir As String
        Dim strKey As String
        Dim strFile As String

        Dim strSelected As String
        Dim iSelected As Integer

        ' Inizialmente carico file dal path della normativa
        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        strKey = GetLibraryCompFolder(m_iIDFamily)

        ' Check the path
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"
        ' The component folder may begin with a backslash, which is dropped to avoid a doubled
        ' separator: Lib\ plus \Rings\ gives Lib\Rings\.
        If strKey.StartsWith("\") Then strKey = strKey.Substring(1)

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem
        strFile = strLibraryRootDir & strKey & objNormativeData.FileDim
        strSelected = ""
        If Not ComboDiamShaft.SelectedItem Is Nothing Then strSelected = ComboDiamShaft.SelectedItem.ToString

        If DataUtils.populateComboShaftDiameter(strFile, ComboDiamShaft) Then
            If strSelected <> "" Then
                ' FindString matches by case-insensitive prefix and returns the first hit, so a
                ' previous value of 10 can select 100 if it comes first; if nothing matches, the
                ' first entry is used.
                iSelected = ComboDiamShaft.FindString(strSelected)
                If iSelected >= 0 Then
                    ComboDiamShaft.SelectedIndex = iSelected
                Else
                    ComboDiamShaft.SelectedIndex = 0
                End If
            Else
                ComboDiamShaft.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as the shaft list, but the ring entries are filtered by the currently selected shaft
    ''' diameter.
    ''' </summary>
    Private Sub populateComboTorusDiameter()
        Dim objNormativeData As NormativeData
        Dim strLibraryRootDir As String
        Dim strKey As String
        Dim strFile As String

        Dim strSelected As String
        Dim iSelected As Integer

        ' Inizialmente carico file dal path della normativa
        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        strKey = GetLibraryCompFolder(m_iIDFamily)

        ' Check the path
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"
        If strKey.StartsWith("\") Then strKey = strKey.Substring(1)

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem
        strFile = strLibraryRootDir & strKey & objNormativeData.FileDim

        ' Get selected
        strSelected = ""
        If Not ComboDiamRing.SelectedItem Is Nothing Then strSelected = ComboDiamRing.SelectedItem.ToString

        ' Populate
        If DataUtils.populateComboTorusDiameter(strFile, ComboDiamShaft.SelectedItem, ComboDiamRing) Then
            If strSelected <> "" Then
                iSelected = ComboDiamRing.FindString(strSelected)
                If iSelected >= 0 Then
                    ComboDiamRing.SelectedIndex = iSelected
                Else
                    ComboDiamRing.SelectedIndex = 0
                End If
            Else
                ComboDiamRing.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the code that the data table gives for the selected shaft and ring diameters,
    ''' passing the ring index as well.
    ''' </summary>
    Private Function GetCodeValue() As String
        Dim objNormativeData As NormativeData
        Dim strLibraryRootDir As String
        Dim strKey As String
        Dim strFile As String

        ' Inizialmente carico file dal path della normativa
        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        strKey = GetLibraryCompFolder(m_iIDFamily)

        ' Check the path
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"
        If strKey.StartsWith("\") Then strKey = strKey.Substring(1)

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem
        strFile = strLibraryRootDir & strKey & objNormativeData.FileDim

        ' Get della tabella di codifica immissioni diametri
        GetCodeValue = FindCodeUsingDiameters(strFile, ComboDiamShaft.SelectedItem, ComboDiamRing.SelectedItem, ComboDiamRing.SelectedIndex)

    End Function


    ' ************** MISURA AUTOMATICA ************** '
    Private Sub searchMisuraAuto()
        ' On a match the shaft combo is locked so the user cannot override the automatic choice.
        ' Otherwise the first diameter is restored, the combo is unlocked and the toggle is
        ' cleared.
        If getMisuraAuto(True) Then ' Metodo Next
            ComboDiamShaft.Enabled = False
            ToggleAuto.Checked = True
        Else
            ComboDiamShaft.SelectedIndex = 0
            ComboDiamShaft.Enabled = True
            ToggleAuto.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Converts the placement's edge diameter from page units into the data file's unit, rounds it,
    ''' asks DataUtils for the matching shaft diameter, and selects it. It needs m_cPlacement, which
    ''' holds because ToggleAuto is only made visible when a placement exists.
    ''' </summary>
    Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean

        Dim objNormativeData As NormativeData
        Dim objFilePath As String
        Dim dlgOffset As Double
        Dim bRes As Boolean
        Dim strDiamShaft As String
        Dim strLibraryRootDir As String
        Dim strKey As String
        Dim unitPagina As UnitUtils.ICUnit

        ' Inizialmente carico file dal path della normativa
        strLibraryRootDir = GetLibraryDataFolder(m_iIDNorma)
        strKey = GetLibraryCompFolder(m_iIDFamily)

        ' Check the path
        If Not strLibraryRootDir.EndsWith("\") Then strLibraryRootDir = strLibraryRootDir & "\"
        If strKey.StartsWith("\") Then strKey = strKey.Substring(1)

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem
        objFilePath = strLibraryRootDir & strKey & objNormativeData.FileDim

        ' Get the unit of messure
        unitPagina = GetUnitOfMeasure(objFilePath)

        bRes = False
        ' Rounding to three decimals removes conversion noise before the lookup, so 25.40049
        ' becomes 25.4.
        dlgOffset = Math.Round(ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, unitPagina), 3)

        ' Search the diameter
        strDiamShaft = DataUtils.FindShaftDiameter(objFilePath, dlgOffset, Not bMode)
        If strDiamShaft <> "" Then
            Dim iSel As Integer
            ' Unlike the prefix matches elsewhere, this needs the whole text to match
            ' (case-insensitive); a value not in the list counts as not found.
            iSel = ComboDiamShaft.FindStringExact(strDiamShaft)

            If iSel >= 0 Then
                ComboDiamShaft.SelectedIndex = iSel
                bRes = True
            End If
        End If

        getMisuraAuto = bRes

    End Function

    ' ************** SAVE & LOAD REGISTER SETTING ************** '
    Private Sub getSettings()

        ' The first failing step, for example a stored index larger than the current list, raises
        ' an exception that jumps to the empty handler, and every later setting keeps its current
        ' value.
        On Error GoTo ErrorHandler

        ' Setting the norm index fires its change handler, which refills the normatives.
        ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "Norme", 0))
        ' Current component active
        m_iIDComponent = GetSetting("IronPROXT-HRings", "HRings", "ComponentAct", "1")
        ' Type ids 1 to 3 map to image indexes 0 to 2.
        dropBtnHRing.Appearance.Image = getHRingImage(m_iIDComponent - 1)

        ' The normatives are refilled for the restored ring type before the stored normative index
        ' is applied.
        populateComboNormative()
        ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDNormative", 0))

        ' The shaft index is applied before the ring index because changing the shaft refills the
        ' ring list.
        ComboDiamShaft.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDShaftDiam", 0))
        ComboDiamRing.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDTorusDiam", 0))

        TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-HRings", "HRings", "AddPrefix", 0))
        ToggleBOM.Checked = Val(GetSetting("IronPROXT-HRings", "HRings", "AddToBOM", 1)) ' DEFAULT 1

        ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "PNMode", 0))
        txtBOMPrefix.Text = GetSetting("IronPROXT-HRings", "HRings", "PNPrefix", "")

        ' BOM Custom
        TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-HRings", "HRings", "PartNameUsingDescr", 0)

        Exit Sub

ErrorHandler:

    End Sub


    ''' <summary>
    ''' Stores list indexes rather than values, so if the library tables change, the same index can
    ''' restore a different entry. CInt(True) stores -1, which Val turns back into a nonzero,
    ''' checked value.
    ''' </summary>
    Private Sub saveSettings()
        On Error GoTo ErrorHandler

        SaveSetting("IronPROXT-HRings", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-HRings", "Dialog", "Left", Me.Left)

        SaveSetting("IronPROXT-HRings", "HRings", "Norme", ComboNorma.SelectedIndex)
        SaveSetting("IronPROXT-HRings", "HRings", "ComponentAct", m_iIDComponent)

        SaveSetting("IronPROXT-HRings", "HRings", "IDNormative", ComboNormative.SelectedIndex)

        SaveSetting("IronPROXT-HRings", "HRings", "IDShaftDiam", ComboDiamShaft.SelectedIndex)
        SaveSetting("IronPROXT-HRings", "HRings", "IDTorusDiam", ComboDiamRing.SelectedIndex)

        SaveSetting("IronPROXT-HRings", "HRings", "AddPrefix", CInt(TogglePNPrefix.Checked))
        SaveSetting("IronPROXT-HRings", "HRings", "AddToBOM", CInt(ToggleBOM.Checked))

        ' PartNumber Data
        SaveSetting("IronPROXT-HRings", "HRings", "PNMode", ComboPNMode.SelectedIndex)
        SaveSetting("IronPROXT-HRings", "HRings", "PNPrefix", txtBOMPrefix.Text)

        ' BOM Custom
        SaveSetting("IronPROXT-HRings", "HRings", "PartNameUsingDescr", CInt(TogglePartNameUsingDescr.Checked))

        Exit Sub

ErrorHandler:

    End Sub

    ' ************** COMPONENT PART DATA ************** '
    ' Mode 0 -> New component not edited
    ' Mode 1 -> Edit component not defined
    ' Mode 2 -> Edit component already defined
    Private Function GetUpdateMode() As Integer

        ' Check
        If m_objShapePart Is Nothing Then
            ' With no shape, updateComponent creates one whatever this returns.
            GetUpdateMode = 1 ' Edit Not Defined component
            Exit Function
        End If

        Dim objNormativeData As NormativeData
        Dim strFileDim As String

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem
        strFileDim = objNormativeData.FileDim

        ' Check if Selected???
        If m_cCompToEdit Is Nothing Then
            GetUpdateMode = 1 ' Edit Not Defined component
        ElseIf m_cCompToEdit.IDNormativa <> m_iIDNorma Then
            GetUpdateMode = 1 ' Edit Not Defined component
        ElseIf m_cCompToEdit.IDTypeComponent <> m_iIDComponent Then
            GetUpdateMode = 1 ' Edit Not Defined component
        ElseIf m_cCompToEdit.FileData <> strFileDim Then
            GetUpdateMode = 1 ' Edit Not Defined component

        ElseIf m_cCompToEdit.FileMaterial <> objNormativeData.FileMat Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.AddPrefixTOPartNumber <> TogglePNPrefix.Checked Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.AddToBOM <> ToggleBOM.Checked Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.Code <> txtCode.Text Then
            GetUpdateMode = 1 ' Edit Not Defined component

        ElseIf m_cCompToEdit.PartNumberAuto <> ComboPNMode.SelectedIndex Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.PartNameUsingDescr <> TogglePartNameUsingDescr.Checked Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.Normative <> objNormativeData.Name Then
            GetUpdateMode = 1 ' Edit Not Defined component

        ElseIf m_cCompToEdit.PartNumber <> txtPN.Text Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.Description <> txtDescr.Text Then
            GetUpdateMode = 2 ' Update attributes only

        ElseIf m_cCompToEdit.PrefixPartNumber <> txtBOMPrefix.Text Then
            GetUpdateMode = 2 ' Update attributes only
        Else
            ' Check Custom Data
            Dim cData() As tCustomData

            ' Custom data is compared row by row at matching indexes; any differing title or value
            ' means an attribute update.
            cData = m_cCompToEdit.CustomData
            If Not cData Is Nothing Then
                Dim i As Integer
                For i = 0 To GridCustom.Rows.Count - 1
                    If GridCustom.Rows(i).Cells(0).Value <> cData(i).strTitle Or _
                       GridCustom.Rows(i).Cells(1).Value <> cData(i).strValue Then
                        Return 2 ' Update attributes only
                    End If
                Next
            End If

            ' Not modified
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Applies the dialog state to the scene. The mode is computed before the component's fields
    ''' are overwritten, because afterwards they would always match the dialog. updateComponent
    ''' treats mode 0 the same as mode 2.
    ''' </summary>
    Private Sub updateComponent()

        Dim objNormativeData As NormativeData
        Dim i As Integer
        Dim intMode As Integer

        ' Get the update mode
        intMode = GetUpdateMode() ' 1 =CreaNew --- 2 =UpdateAttributes

        ' Struttura dati della normativa
        objNormativeData = ComboNormative.SelectedItem

        ' A component object is created when none is being edited, for example on a new placement.
        If m_cCompToEdit Is Nothing Then m_cCompToEdit = New AnTenuta
        If Not m_cCompToEdit Is Nothing Then
            m_cCompToEdit.IDNormativa = m_iIDNorma
            m_cCompToEdit.IDTypeComponent = m_iIDComponent
            m_cCompToEdit.FileData = objNormativeData.FileDim
            m_cCompToEdit.FileMaterial = objNormativeData.FileMat

            m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
            m_cCompToEdit.AddToBOM = ToggleBOM.Checked
            m_cCompToEdit.Code = txtCode.Text

            m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex
            m_cCompToEdit.Normative = objNormativeData.Name
            m_cCompToEdit.NormativeDescription = objNormativeData.Description
            m_cCompToEdit.PartNumber = txtPN.Text
            m_cCompToEdit.Description = txtDescr.Text
            m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text

            ' BOM Custom
            m_cCompToEdit.PartNameUsingDescr = TogglePartNameUsingDescr.Checked

            ' Recupero l'ID univoco solo la prima volta
            If Not m_bOnEdit Then
                If Not m_objShapePart Is Nothing Then
                    ' For a new part the id is read only once a shape exists; in edit mode it is
                    ' re-read on every apply.
                    m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
                End If
            Else
                ' Check if UniqueID is setted
                m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
            End If

            ' Generazione varianti
            Dim cData() As tCustomData

            ' ReDim with the row count gives one extra slot, so 25 rows give indexes 0 to 25. The
            ' last slot keeps Nothing strings, which VB compares equal to "", so the write-back
            ' below skips it.
            ReDim cData(GridCustom.Rows.Count)
            If Not cData Is Nothing Then
                For i = 0 To GridCustom.Rows.Count - 1
                    cData(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                    cData(i).strValue = GridCustom.Rows(i).Cells(1).Value
                Next
            End If
            m_cCompToEdit.CustomData = cData

            ' Update shape
            If m_objShapePart Is Nothing Then
                ' A new shape is created under the placement's parent, then moved to the placement
                ' position and rotated about its vector by its angle.
                m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
                If Not m_objShapePart Is Nothing Then
                    Call SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
                    Call SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
                End If
            Else
                ' Mode 1 rebuilds the part's contents in the existing shape; any other mode only
                ' rewrites its BOM information.
                If intMode = 1 Then
                    m_cCompToEdit.CreateInPart(m_objShapePart)
                Else
                    m_cCompToEdit.setBOMInformations(m_objShapePart)  'Aggiorna
                End If
            End If

            ' Update BOM Custom
            m_cIZElement = m_cCompToEdit.IZElementPart ' L'IZElement serve per la dialog per le informazioni

            ' Update BOM dialog reference
            txtDescr.Text = m_cCompToEdit.Description
            ' The text boxes are reloaded from the component, so values it set while applying
            ' appear in the dialog.
            txtPN.Text = m_cCompToEdit.PartNumber

            ' Add custom data to the grid column
            cData = m_cCompToEdit.CustomData
            If Not cData Is Nothing Then
                For i = 0 To cData.Length - 1
                    If cData(i).strTitle <> "" And cData(i).strValue <> "" Then
                        ' The grid grows by five rows once the index reaches its last row: with 25
                        ' rows, index 24 adds rows to make 30.
                        If i >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
                        GridCustom.Rows(i).Cells(0).Value = cData(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = cData(i).strValue
                    End If
                Next
            End If

            ' BOM update
            m_objShapePart.page.update(True)

        End If

    End Sub

    ''' <summary>
    ''' Fills the dialog from m_cCompToEdit, which must be set. The type and norm come first, then
    ''' the normative list is refilled (selecting its first entry), then the stored normative is
    ''' chosen by exact name, and only then are the diameters matched.
    ''' </summary>
    Private Sub updateDialog()

        ' Open Update Mode
        m_iIDComponent = m_cCompToEdit.IDTypeComponent
        m_iIDNorma = m_cCompToEdit.IDNormativa

        ' Update Immagine 
        dropBtnHRing.Appearance.Image = getHRingImage(m_iIDComponent - 1)

        ' Imposto le norme & tipo componente
        populateComboNormative()

        Dim idNorm As Integer
        Dim idCode As Integer

        ' If the stored normative name is no longer listed, the first normative stays selected.
        idNorm = ComboNormative.FindStringExact(m_cCompToEdit.Normative)
        If idNorm >= 0 Then
            ComboNormative.SelectedIndex = idNorm
        End If

        ' Personalizing QUOTE
        txtCode.Text = m_cCompToEdit.Code

        ' The number is formatted with the current culture, so a comma separator is changed to a
        ' dot to match the list text: 12,5 becomes 12.5. The match is by prefix.
        idCode = ComboDiamShaft.FindString(m_cCompToEdit.ShaftDiameter.ToString().Replace(",", "."))
        If idCode >= 0 Then
            ComboDiamShaft.SelectedIndex = idCode
        End If
        idCode = ComboDiamRing.FindString(m_cCompToEdit.RingDiameter.ToString().Replace(",", "."))
        If idCode >= 0 Then
            ComboDiamRing.SelectedIndex = idCode
        End If

        ' Others
        TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
        ' These assignments fire their change handlers, so the prefix box and the part-number
        ' fields are enabled to match.
        ToggleBOM.Checked = m_cCompToEdit.AddToBOM

        ' PartNumber & BOM Data
        ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto

        txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
        txtDescr.Text = m_cCompToEdit.Description
        txtPN.Text = m_cCompToEdit.PartNumber

        ' Update BOM Custom
        m_cIZElement = m_cCompToEdit.IZElementPart ' L'IZElement serve per la dialog per le informazioni

        ' Custom Data
        Dim cData() As tCustomData
        Dim i As Integer
        cData = m_cCompToEdit.CustomData
        If Not cData Is Nothing Then
            ' Only rows with both a title and a value are written, at the same index they had;
            ' rows are added five at a time when the grid runs short.
            For i = 0 To cData.Length - 1
                If cData(i).strTitle <> "" And cData(i).strValue <> "" Then
                    ' Check if row exist
                    If i >= GridCustom.RowCount - 1 Then
                        GridCustom.Rows.Add(5)
                    End If
                    GridCustom.Rows(i).Cells(0).Value = cData(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = cData(i).strValue
                End If
            Next
        End If

    End Sub

    ' ************** GET HR IMAGE ************** '
    Private Function getHRingImage(ByVal iID As Integer) As Image

        ' Cerco le immagini prelevandole dai controlli salvati sul dialog
        getHRingImage = Nothing
        ' Maps a zero-based type index to the matching option button's image; any other index
        ' returns Nothing.
        Select Case iID
            Case 0 : getHRingImage = OptHRing1.Image
            Case 1 : getHRingImage = OptHRing2.Image
            Case 2 : getHRingImage = OptHRing3.Image
        End Select
    End Function
#End Region

End Class
