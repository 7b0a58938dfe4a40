Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports DordaTra
Imports PROGears.CL

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Language must be set before InitializeComponent, because the localized control texts are
    ''' read from resources while the controls are built.
    ''' </summary>
    Public Sub New()
        ' Informs VS/.Net from which resource file to read from
        Utils.setActiveLanguage()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Placement, OnEdit and PartToEdit are read in Load, so they must be set before the dialog is
    ''' shown.
    ''' </summary>
    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            m_cPlacement = value
        End Set
    End Property

    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal value As Object)
            m_objShapePart = value
        End Set
    End Property

    Private Sub dlgGears_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Integer

        ' 1107: populate contents for combobox used when dialog is opened, but reloaded at each change values or combo selection
        DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

        ' Defaults to checked on first run. This assignment can raise CheckedChanged, which writes
        ' the value back to the same registry key.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-Gears", "Dialog", "TriBall", 1))

        ' Display dialog to previously set location
        Me.Top = Val(GetSetting("IronPROXT-Gears", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Gears", "Dialog", "Left", Me.Left))

        ' Check if the dialog is being displayed outside the screen area.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            ' My.Computer.Screen is the primary screen only, so a position saved on a monitor to
            ' its right is pulled back. Example: width 1920 gives Left 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' A saved position on a monitor left of the primary one (negative X) is clamped to the
        ' primary screen's edge.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If

        If Me.Top < My.Computer.Screen.Bounds.Y Then
            ' Top is placed at the screen top. Example: Y 0 gives Top 0.
            Me.Top = My.Computer.Screen.Bounds.Y
        End If
        ' Stays True through the whole load sequence below and is cleared at the end.
        m_bOnInit = True ' --> From now the program reacts to control events

        ' Translate the <TabName> of the <G2> StripGroup
        With TabTypes
            .Tabs(0).Text = My.Resources.SN_NAME1
            .Tabs(1).Text = My.Resources.SN_NAME2
            .Tabs(2).Text = My.Resources.SN_NAME3
            .Tabs(3).Text = My.Resources.SN_NAME4
            .Tabs(4).Text = My.Resources.SN_NAME5
        End With

        initGridCustom()

        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ' Index 0 is the automatic part-number mode, the first item added above.
        ComboPNMode.SelectedIndex = 0

        populateComboMaterial(ComboSpurMaterial)
        populateComboMaterial(ComboRackMaterial)
        populateComboMaterial(ComboBevelMaterial)
        populateComboMaterial(ComboSprocketMaterial)
        populateComboMaterial(ComboPulleyMaterial)

        DataUtils.populateComboSpurType(ComboSpurType)
        DataUtils.populateComboRackType(ComboRackType)
        DataUtils.populateComboBevelType(ComboBevelType)
        DataUtils.populateComboPulleyFamily(ComboPulleyFamily)

        ' Each gear object is built fresh for a new part; in edit mode UpdateDialog fills the
        ' dialog from the existing part instead.
        If Not m_bOnEdit Then ' OnEdit is false --> We are creating a new PulleyPart

            m_cSpur = New Spur
            m_cRack = New Rack
            m_cBevel = New Bevel
            m_cSprocket = New Sprocket
            m_cPulley = New Pulley

            If Not m_cPlacement Is Nothing Then
                ' Check if we want to create a new pulley on a face of a Spur instance
                If Not m_cPlacement.PartOverDrop Is Nothing Then

                    If m_cSpur.IsSpurShape(m_cPlacement.PartOverDrop.instanceshape) Then
                        TabTypes.Tabs(0).Selected = True

                        ' Set the readonly fields of the Spur tab

                        ComboSpurM.Visible = False
                        ComboSpurZ.Visible = False
                        ComboSpurType.Enabled = False
                        txtSpurI.Enabled = True
                        lblSpurI.Enabled = True
                        txtSpurM.Visible = True
                        txtSpurZ.Visible = True
                        ' The index is applied to ComboSpurType, so this relies on the combo
                        ' having been populated earlier in Load.
                        I = m_cSpur.GetIDType(m_cPlacement.PartOverDrop.instanceshape)
                        ComboSpurType.SelectedIndex = I
                    Else

                        ' Read the settings from the registry
                        getSettings()
                    End If
                Else

                    ' Read the settings from the registry
                    getSettings()
                End If
            Else

                ' Read the settings from the registry
                getSettings()
            End If

            ' In new mode the part is built right away from the stored or dropped-on settings, so
            ' the scene shows it while the dialog is open.
            updateComponent()

        Else

            ' We are editing an existing Spur
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-Gears", "Gears", "PartNameUsingDescr", 0)

            ' If OnEdit is true --> We are editing an existing PulleyPart: fill the dialog controls with
            ' the values of the existing part
            UpdateDialog()
        End If

        If Not m_bOnEdit Then
            ' Select the object in the IronCAD scene

            Utils.SelectShapeInScene(m_objShapePart)
            ' Dereferences the part's application without a check, so in new mode PartToEdit must
            ' already hold a shape.
            btnTriBall_Click(Nothing, Nothing)
        End If

        m_bOnInit = False  ' --> Do NOT react to control events

    End Sub

    Private Sub dlgGears_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim objPage As Object
        Dim objCSceneUtils As ICAOCommon.SceneUtils
        Dim iHWND As Integer

        If m_objShapePart Is Nothing Then
            Exit Sub
        End If

        ' The page is taken before the part reference is cleared below, because it is still needed
        ' to reset the interactor and return focus.
        objPage = m_objShapePart.page

        ' m_bOnEdit is still False only if Apply was never pressed, so the temporary part, and the
        ' second shape if present, are discarded. Errors here are swallowed so closing always
        ' completes.
        If Not m_bOnEdit Then

            If Not m_objShapePart Is Nothing Then
                Try
                    objCSceneUtils = New ICAOCommon.SceneUtils
                    objCSceneUtils.DeleteShape(m_objShapePart)
                    If Not m_objShapePart1 Is Nothing Then
                        objCSceneUtils.DeleteShape(m_objShapePart1)
                    End If

                    objCSceneUtils = Nothing
                    m_cPlacement = Nothing
                    m_objShapePart = Nothing

                    ' The signature object is disposed, but not physically erased from file.
                    ' Since PartToEdit's property generates a signature object before deleting the pulleypart,
                    ' We have to verify that in the related page NO acceleration Shape nor signature remained

                    Utils.ResetInteractor(objPage)
                Catch ex As Exception

                End Try
            End If
        End If

        Try
            iHWND = objPage.application.HWND

            apiSetFocus(iHWND)

            ' With TriBall checked the interactor is left alone so the tool stays active after the
            ' dialog closes.
            If Not ToggleTriBall.Checked Then
                Utils.ResetInteractor(objPage)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Selection is re-checked whenever the dialog gains focus or the pointer enters it.
    ''' </summary>
    Private Sub dlgGears_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated, Me.MouseEnter
        If Not m_objShapePart Is Nothing Then
            VerifySelection()
        End If

    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-Gears", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
    End Sub

    Private Sub VerifySelection()
        Dim objPageY As Object
        Dim objShapePartTemp As Object

        If m_objShapePart Is Nothing Then
            Exit Sub
        End If

        objPageY = m_objShapePart.application.activepage

        ' Check if we are editing an existing Pulley
        If m_bOnEdit Then

            ' If we select an instance of another PulleyPart shape, then load in the dialog
            ' the params of the newly created pulley (i.e. not update the existing one)

            If objPageY.SelectedItems(EyeSelectedItemsTypes.triShape).Count > 0 Then

                ' The selection collection is 1-based, and only its first item is considered.
                objShapePartTemp = objPageY.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1)

                ' Picking another gear switches the dialog to edit that gear. Picking anything
                ' else re-selects the current part, and the dialog closes if that fails.
                If Not objShapePartTemp Is m_objShapePart And Not objShapePartTemp Is m_objShapePart1 Then
                    If Utils.isAnIronPROGear(objShapePartTemp) Then
                        m_objShapePart = objShapePartTemp
                        UpdateDialog()
                    Else
                        Try
                            Utils.SelectShapeInScene(m_objShapePart)
                        Catch ex As Exception
                            Me.Close()
                        End Try
                    End If
                End If
            Else
                ' We are editing an existing shape and nothing is selected, then reselect the current shape and NOT close the dialog
                Try
                    Utils.SelectShapeInScene(m_objShapePart)
                Catch ex As Exception
                    Me.Close()
                End Try

            End If
        Else
            ' The form is in NEW mode: check if we have something selected
            ' that is not our PulleyPart: then close the dialog

            Try
                ' Check for deselect (get rid of icon) first
                If objPageY.SelectedItems(EyeSelectedItemsTypes.triShape).Count = 0 Then
                    ' NOT selected: make it selected again
                    Utils.SelectShapeInScene(m_objShapePart)
                Else
                    ' In new mode any other selection is overridden so the part being created
                    ' stays selected.
                    If Not objPageY.SelectedItems(EyeSelectedItemsTypes.triShape).Item(1) Is m_objShapePart Then
                        Utils.SelectShapeInScene(m_objShapePart)
                    End If
                End If

            Catch ex As Exception
                Me.Close()

            End Try

        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first and sets m_bOnEdit, so FormClosed keeps the part instead of deleting
        ' it.
        btnApply_Click(btnApply, New EventArgs)
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        updateComponent()

        ' From the first Apply on, the part counts as existing. Later applies update it, and
        ' closing no longer deletes it.
        m_bOnEdit = True

        saveSettings()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        Dim cIPROLic As New IPROMain.IPROLic(m_cIZElement.Application)
        cIPROLic.showInformations(Utils.GetAppFolder() & "\" & "IronPROXT.lic", My.Application.Info.Title,
                                  My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
                                  My.Application.Info.Version.Revision)
        cIPROLic = Nothing
    End Sub

    Private Sub btnTriBall_Click(sender As Object, e As EventArgs) Handles btnTriBall.Click
        Dim iHWND As Integer

        iHWND = m_objShapePart.application.HWND

        ' Focus moves to the CAD main window first so the posted keystroke is handled there, not
        ' by this dialog. PostMessage is queued, so it is processed after this handler returns.
        apiSetFocus(iHWND)

        apiPostMessage(iHWND, WM_KEYDOWN, Keys.F10, Nothing)

    End Sub

End Class
