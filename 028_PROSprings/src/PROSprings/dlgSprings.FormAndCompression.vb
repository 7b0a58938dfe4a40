' Drives the spring dialog's lifecycle and its compression-spring page inside a host scene
' application. Load restores persisted settings from the registry, fills the combos from resource
' strings and unit-specific table files, then either creates fresh compression, extension and
' torsion objects for a new part or refreshes the dialog from the part being edited. m_bOnInit is
' raised while controls are filled by code so that change handlers skip their work, and m_bOnEdit
' decides whether closing deletes the shape. Choosing a wire diameter refills the coil diameter
' list, which in turn looks up lengths and pitch and writes them into m_cCompression and back onto
' the controls.
Imports System
Imports System.Math
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports ICAOCommon

Namespace PROSprings
Partial Public Class dlgSprings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stored only. Like OnEdit and PartToEdit, it must be set before the form is shown, because
    ''' Load reads these fields.
    ''' </summary>
    Public WriteOnly Property Placement() As Placement
        Set(ByVal Value As Placement)
            m_cPlacement = Value
        End Set
    End Property
    ''' <summary>
    ''' False means create mode: Load builds new spring objects and closing deletes the shape unless
    ''' Apply or OK succeeded. True means Load refreshes the dialog from the existing part.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal Value As Boolean)
            m_bOnEdit = Value
        End Set
    End Property
    ''' <summary>
    ''' The scene shape the dialog works on. Load, VerifySelection, the TriBall button and
    ''' FormClosed all reach the host application and page through it.
    ''' </summary>
    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal Value As Object)
            m_objShapePart = Value
        End Set
    End Property
    ''' <summary>
    ''' setActiveLanguage runs before InitializeComponent, so whatever it sets is already in place
    ''' when the designer code builds the controls.
    ''' </summary>
    Public Sub New()
        Utils.setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub dlgSprings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        DataUtils.populateGridComboWithCustomNames(Me.ComboCustomTitles)
        ' The default of 1 leaves TriBall checked on first use. Any saved nonzero value also
        ' checks it.
        ToggleTriBall.Checked = Val(GetSetting("IronPROXT-Springs", "Dialog", "TriBall", 1)) <> 0
        Me.Top = Val(GetSetting("IronPROXT-Springs", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-Springs", "Dialog", "Left", Me.Left))

        ' Pulls a saved position back on screen. For example, a saved Left of 3000 on a screen
        ' 1920 wide becomes 960. Negative values are raised to the screen origin.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' Held true until the end of Load, so that setting ComboUOM below makes
        ' ComboUOM_SelectedIndexChanged return early and ComboDCompression_Validated skip in edit
        ' mode. Load fills the lists itself instead.
        m_bOnInit = True

        initGridCustom()

        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
        ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
        ComboPNMode.SelectedIndex = 0


        TabTypes.Tabs(0).Text = My.Resources.SN_TYPE1
        TabTypes.Tabs(1).Text = My.Resources.SN_TYPE2
        TabTypes.Tabs(2).Text = My.Resources.SN_TYPE3

        TabTypeCompressed.Tabs(0).Text = My.Resources.SN_MODE1
        TabTypeCompressed.Tabs(1).Text = My.Resources.SN_MODE2

        TabTypeExtended.Tabs(0).Text = My.Resources.SN_MODE1
        TabTypeExtended.Tabs(1).Text = My.Resources.SN_MODE2

        TabTypeTorsion.Tabs(0).Text = My.Resources.SN_MODE1
        TabTypeTorsion.Tabs(1).Text = My.Resources.SN_MODE2

        populateComboMaterial(ComboMaterialExtension)
        populateComboMaterial(ComboMaterialCompression)
        populateComboMaterial(ComboMaterialTorsion)

        ComboTypeCompression.Items.Add(My.Resources.SN_TYPENORMAL)
        ComboTypeCompression.Items.Add(My.Resources.SN_TYPEENDLESS)

        ComboTypeExtension.Items.Add(My.Resources.SN_TYPENORMAL)
        ComboTypeExtension.Items.Add(My.Resources.SN_TYPEENDLESS)

        ComboTypeTorsion.Items.Add(My.Resources.SN_TYPENORMAL)

        ComboDirCompression.Items.Add(My.Resources.SN_RIGHT)
        ComboDirCompression.Items.Add(My.Resources.SN_LEFT)

        ComboDirExtension.Items.Add(My.Resources.SN_RIGHT)
        ComboDirExtension.Items.Add(My.Resources.SN_LEFT)

        ComboDirTorsion.Items.Add(My.Resources.SN_RIGHT)
        ComboDirTorsion.Items.Add(My.Resources.SN_LEFT)

        '------------------------------------------------------------------
        ComboUOM.SelectedIndex = CInt(GetSetting("IronPROXT-Springs", "Dialog", "UOM", 0))
        ' The same unit-dependent file choice as ComboUOM_SelectedIndexChanged: index 0 reads the
        ' .uni tables, any other index reads the _ENG.dat tables. No item is selected here.
        Dim strNormeFolder As String
        strNormeFolder = Utils.GetNormeFolder

        If Not strNormeFolder.EndsWith("\") Then
            strNormeFolder += "\"
        End If

        If ComboUOM.SelectedIndex = 0 Then
            Call DataUtils.populateComboDW(ComboDWCompression, strNormeFolder & "Norme\Springs\Compression.uni")
            Call DataUtils.populateComboDW(ComboDWExtension, strNormeFolder & "Norme\Springs\Extension.uni")
            Call DataUtils.populateComboDW(ComboDWTorsion, strNormeFolder & "Norme\Springs\Torsion.uni")
        Else
            Call DataUtils.populateComboDW(ComboDWCompression, strNormeFolder & "Norme\Springs\Compression_ENG.dat")
            Call DataUtils.populateComboDW(ComboDWExtension, strNormeFolder & "Norme\Springs\Extension_ENG.dat")
            Call DataUtils.populateComboDW(ComboDWTorsion, strNormeFolder & "Norme\Springs\Torsion_ENG.dat")
        End If

        '------------------------------------------------------------------


        If Not m_bOnEdit Then
            m_cCompression = New SpringCompression
            m_cExtension = New SpringExtension
            m_cTorsion = New SpringTorsion

            ' The first argument is 1, 2 or 3 for compression, extension and torsion, in the same
            ' order as the three spring objects.
            Call DataUtils.GetBOMConfigData(1, m_cCompression.CodeConf, m_cCompression.Description)
            Call DataUtils.GetBOMConfigData(2, m_cExtension.CodeConf, m_cExtension.Description)
            Call DataUtils.GetBOMConfigData(3, m_cTorsion.CodeConf, m_cTorsion.Description)
            ' Settings are restored first; the fast toggles are then forced on for every new
            ' spring, whatever was saved.
            getSettings()
            ToggleFastCompression.Checked = True
            ToggleFastExtension.Checked = True
            ToggleFastTorsion.Checked = True
            updateComponent()
        Else
            ' The stored string ("0" by default) is converted implicitly to Boolean.
            TogglePartNameUsingDescr.Checked = GetSetting("IronPROXT-Springs", "Springs", "PartNameUsingDescr", 0)

            UpdateDialog()
        End If

        If Not m_bOnEdit Then
            ' In create mode the new shape is selected and the TriBall action fires at once, as if
            ' the button had been pressed.
            Call SelectShapeInScene(m_objShapePart)
            btnTriBall_Click(Nothing, Nothing)
        End If

        m_bOnInit = False
        ' Clears any pending-update flag raised by handlers that ran while the controls were being
        ' filled.
        m_bUpdateComponent = False
    End Sub

    Private Sub dlgSprings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_objShapePart Is Nothing Then Exit Sub

        Dim objPage As Object
        ' The page is captured before m_objShapePart may be cleared below, because focus return
        ' and ResetInteractor still need it.
        objPage = m_objShapePart.page

        ' btnApply_Click sets m_bOnEdit after a successful apply, so only a dialog closed without
        ' any applied change deletes its shape. Errors from the deletion are swallowed so that
        ' closing always finishes.
        If Not m_bOnEdit Then
            If (m_objShapePart IsNot Nothing) Then
                'In sede di creazione non siamo sicuri che sia stato inserito
                '...facciamo un controllo prima di eliminarlo
                Try
                    Dim o As New SceneUtils
                    o.DeleteShape(m_objShapePart)
                    o = Nothing
                    m_cPlacement = Nothing
                    m_objShapePart = Nothing
                    ResetInteractor(objPage)
                Catch ex As Exception

                End Try

            End If
        End If

        Try
            ' Focus returns to the host window on every close. The interactor is reset here only
            ' when TriBall is off.
            Dim iHld As Integer = objPage.application.HWND

            apiSetFocus(iHld)
            If (Not ToggleTriBall.Checked) Then
                ResetInteractor(objPage)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Read back at Load, where any nonzero value means checked.
        SaveSetting("IronPROXT-Springs", "Dialog", "TriBall", Val(ToggleTriBall.Checked))  '#108
    End Sub

    ''' <summary>
    ''' Fires on activation and on mouse entry, so the scene selection is checked again each time
    ''' the user comes back to the dialog.
    ''' </summary>
    Private Sub dlgSprings_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.MouseEnter

        If m_objShapePart IsNot Nothing Then       '#108
            VerifySelection()
        End If
        Return
    End Sub

    ''' <summary>
    ''' Keeps the scene selection consistent with the dialog. In edit mode, selecting another spring
    ''' switches the dialog to that spring, with m_bOnInit raised during the refresh. Selecting
    ''' anything else, or nothing, puts the selection back on the current shape. In create mode the
    ''' selection is always forced back to the shape being created. If reselecting throws, for
    ''' example because the shape is gone, the dialog closes.
    ''' </summary>
    Private Sub VerifySelection()
        Dim objPage As Object
        Dim objSelected As Object

        If m_objShapePart Is Nothing Then Exit Sub
        objPage = m_objShapePart.application.activepage

        If (m_bOnEdit) Then
            If (objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0) Then
                objSelected = objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
                If (objSelected IsNot m_objShapePart) Then
                    ' Only shapes that pass the spring check replace m_objShapePart. Other
                    ' selections never change the part being edited.
                    If (Utils.isAnIronPROSpring(objSelected)) Then
                        m_objShapePart = objSelected
                        m_bOnInit = True
                        UpdateDialog()
                        m_bOnInit = False
                    Else
                        Try
                            SelectShapeInScene(m_objShapePart)
                        Catch ex As Exception
                            Close()
                        End Try
                    End If
                End If
            Else
                Try
                    SelectShapeInScene(m_objShapePart)
                Catch ex As Exception
                    Close()
                End Try
            End If
        Else
            Try
                If (objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count = 0) Then
                    SelectShapeInScene(m_objShapePart)
                Else
                    If (objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1) IsNot m_objShapePart) Then
                        SelectShapeInScene(m_objShapePart)
                    End If
                End If
            Catch ex As Exception
                Close()
            End Try

        End If

    End Sub

    Private Sub ComboUOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboUOM.SelectedIndexChanged
        ' Ignored during Load and programmatic refreshes, which fill the lists themselves.
        If m_bOnInit Then Return

        Dim strNormeFolder As String

        strNormeFolder = GetNormeFolder

        If Not strNormeFolder.EndsWith("\") Then
            strNormeFolder += "\"
        End If

        If ComboUOM.SelectedIndex = 0 Then
            populateComboDW(ComboDWCompression, strNormeFolder & "Norme\Springs\Compression.uni")
            populateComboDW(ComboDWExtension, strNormeFolder & "Norme\Springs\Extension.uni")
            populateComboDW(ComboDWTorsion, strNormeFolder & "Norme\Springs\Torsion.uni")
        Else
            populateComboDW(ComboDWCompression, strNormeFolder & "Norme\Springs\Compression_ENG.dat")
            populateComboDW(ComboDWExtension, strNormeFolder & "Norme\Springs\Extension_ENG.dat")
            populateComboDW(ComboDWTorsion, strNormeFolder & "Norme\Springs\Torsion_ENG.dat")
        End If

        ' Selecting index 0 fires each diameter combo's change handler, which for compression
        ' cascades into the coil diameter list and the computed lengths. The count check avoids
        ' setting an index on an empty list when a table file yields no entries.
        If ComboDWCompression.Items.Count > 0 Then
            ComboDWCompression.SelectedIndex = 0
        End If
        If ComboDWExtension.Items.Count > 0 Then
            ComboDWExtension.SelectedIndex = 0
        End If
        If ComboDWTorsion.Items.Count > 0 Then
            ComboDWTorsion.SelectedIndex = 0
        End If
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first and, when it succeeds, updates the shape and sets m_bOnEdit.
        ' EvaluateValues is then checked again, so the dialog closes only with valid values, and
        ' FormClosed keeps the shape.
        Call btnApply_Click(btnApply, New System.EventArgs)

        If EvaluateValues() Then
            Close()
        End If
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If EvaluateValues() Then
            updateComponent()
            ' From here on, closing keeps the shape and later applies update the same shape
            ' instead of creating one.
            m_bOnEdit = True
            saveSettings()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        With New IPROMain.IPROLic(m_cIZElement.Application)
            ' The version string is Major.Minor.Revision. The build number is left out.
            .showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        End With
    End Sub

    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        ' Focuses the host application window and posts it a WM_KEYDOWN with key code 121. Throws
        ' if no shape has been assigned.
        Dim iHld As Integer = m_objShapePart.application.HWND

        apiSetFocus(iHld)
        apiPostMessage(iHld, WM_KEYDOWN, 121, Nothing)
    End Sub

    'Compression
    Private Sub ComboTypeCompression_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTypeCompression.SelectedIndexChanged
        ' Index 0 is the normal type and index 1 the endless type, matching the order in which
        ' Load adds the items.
        If ComboTypeCompression.SelectedIndex = 0 Then
            m_cCompression.Endless = False
            PicPreviewCompression.Image = My.Resources.Bild006_1
        Else
            m_cCompression.Endless = True
            PicPreviewCompression.Image = My.Resources.Bild010_1
        End If
    End Sub
    Private Sub ComboDWCompression_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDWCompression.SelectedIndexChanged
        Dim value_ As String
        ' The selected item is copied into Text because the calculation below reads Text. Val
        ' stops at a comma, so commas become periods first: "1,5" gives 1.5 and not 1.
        ComboDWCompression.Text = ComboDWCompression.SelectedItem
        value_ = ComboDWCompression.Text

        Dim strNormeFolder As String
        strNormeFolder = GetNormeFolder

        If ComboUOM.SelectedIndex = 0 Then
            Call DataUtils.populateComboD(ComboDCompression, strNormeFolder & "\Norme\Springs\Compression.uni", Val(value_.Replace(",", ".")))
        Else
            Call DataUtils.populateComboD(ComboDCompression, strNormeFolder & "\Norme\Springs\Compression_ENG.dat", Val(value_.Replace(",", ".")))
        End If

        ' After the coil diameter list is refilled for this wire diameter, the first entry is
        ' chosen and the calculation is called directly, so values are recomputed even when the
        ' index stays at 0 and no change event fires.
        If ComboDCompression.Items.Count > 0 Then
            ComboDCompression.SelectedIndex = 0
            Call ComboDCompression_Validated(Nothing, Nothing)
        End If
    End Sub
    Private Sub ComboDCompression_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDCompression.SelectedIndexChanged
        ComboDCompression.Text = ComboDCompression.SelectedItem
        ComboDCompression_Validated(Nothing, Nothing)
    End Sub
    Private Sub ComboDCompression_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDCompression.Validated
        ' While the dialog is filled from an edited spring, the spring's own values stay, not the table's.
        If m_bOnInit And m_bOnEdit Then Exit Sub
        Dim L0 As Double
        Dim Ln As Double
        Dim S As Double

        Dim dD As Double = Val(ComboDCompression.Text.Replace(",", "."))
        Dim dW As Double = Val(ComboDWCompression.Text.Replace(",", "."))

        ' Calculates only for a positive coil diameter larger than the wire diameter. For example,
        ' dW 1.5 with D 12 goes ahead, while D 1 with dW 1.5 leaves everything unchanged.
        If dD > 0 And dD > dW Then

            ' On a table hit, S, L0 and Ln come back through the ByRef arguments, are shown with
            ' period decimals, and are stored together with the unit flag taken from ComboUOM.
            If DataUtils.GetCompressionData(dW, dD, Me.ComboUOM.SelectedIndex, S, L0, Ln) Then
                Me.ComboL0Compression.Text = L0.ToString.Replace(",", ".")
                Me.ComboLnCompression.Text = Ln.ToString.Replace(",", ".")
                Me.ComboSCompression.Text = S.ToString.Replace(",", ".")

                If (Me.ComboUOM.SelectedIndex = 0) Then
                    m_cCompression.IsImperial = False
                Else
                    m_cCompression.IsImperial = True
                End If
                m_cCompression.dW = dW
                m_cCompression.d = dD
                m_cCompression.s = S
                m_cCompression.L0 = L0
                m_cCompression.Ln = Ln

                dialogUpdateCompression()
                m_bUpdateComponent = True
            Else
                ' Without table data, only the typed diameters are kept, and the fields are
                ' refreshed from the spring object.
                m_cCompression.dW = dW
                m_cCompression.d = dD

                updateCompressionValues()
                m_bUpdateComponent = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes every compression value from m_cCompression back to the controls. Setting ComboUOM
    ''' fires its handler only when the index actually changes, and that handler does nothing while
    ''' m_bOnInit is set.
    ''' </summary>
    Private Sub dialogUpdateCompression()
        If m_cCompression.IsImperial Then
            ComboUOM.SelectedIndex = 1
        Else
            ComboUOM.SelectedIndex = 0
        End If

        ComboDWCompression.Text = m_cCompression.dW.ToString.Replace(",", ".")
        ComboDCompression.Text = m_cCompression.d.ToString.Replace(",", ".")
        txtDDCompression.Text = m_cCompression.dD.ToString.Replace(",", ".")
        txtDECompression.Text = m_cCompression.De.ToString.Replace(",", ".")

        ComboL0Compression.Text = m_cCompression.L0.ToString.Replace(",", ".")
        ComboLnCompression.Text = m_cCompression.Ln.ToString.Replace(",", ".")
        ComboSCompression.Text = m_cCompression.s.ToString.Replace(",", ".")

        ToggleFastCompression.Checked = m_cCompression.FastMode

        ToggleAuthoredCompression.Checked = m_cCompression.AuthoredState

        ' PartNumberAuto is used directly as an index into the four ComboPNMode entries added in
        ' Load, so it must lie between 0 and 3.
        ComboPNMode.SelectedIndex = m_cCompression.PartNumberAuto

        If m_cCompression.LeftDirection Then
            ComboDirCompression.SelectedIndex = 1
        Else
            ComboDirCompression.SelectedIndex = 0
        End If

        If m_cCompression.Endless Then
            ComboTypeCompression.SelectedIndex = 1
        Else
            ComboTypeCompression.SelectedIndex = 0
        End If

        ToggleACISCompression.Checked = m_cCompression.UseACIS

        ' ApplyCompression selects the second mode tab; otherwise the first tab is selected.
        If m_cCompression.ApplyCompression Then
            TabTypeCompressed.Tabs(1).Selected = True
        Else
            TabTypeCompressed.Tabs(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Fills a text template with compression values. Str always writes a period decimal with a
    ''' leading space for non-negative numbers, which Trim removes. For example,
    ''' "&lt;D&gt;x&lt;L0&gt;" with d 12 and L0 50 becomes "12x50". Tags are matched
    ''' case-sensitively, other text stays unchanged, and &lt;R&gt; becomes the localized right or
    ''' left word.
    ''' </summary>
    Private Function EvaluateCompressionExpressionCode(ByVal strExpr As Object) As String
        Dim strExpress As String = CStr(strExpr)
        Dim iSearch As Integer
        Dim strValue As String

        iSearch = InStr(1, strExpress, "<dw>")
        If (iSearch > 0) Then
            strValue = Trim(Str(m_cCompression.dW))
            strExpress = strExpress.Replace("<dw>", strValue)
        End If

        iSearch = InStr(1, strExpress, "<D>")
        If (iSearch > 0) Then
            strValue = Trim(Str(m_cCompression.d))
            strExpress = strExpress.Replace("<D>", strValue)
        End If

        iSearch = InStr(1, strExpress, "<L0>")
        If (iSearch > 0) Then
            strValue = Trim(Str(m_cCompression.L0))
            strExpress = strExpress.Replace("<L0>", strValue)
        End If
        iSearch = InStr(1, strExpress, "<R>")
        If (iSearch > 0) Then
            If Not m_cCompression.LeftDirection Then
                strValue = My.Resources.SN_RIGHT
            Else
                strValue = My.Resources.SN_LEFT
            End If
            strExpress = strExpress.Replace("<R>", strValue)
        End If
        Return strExpress
    End Function

    ''' <summary>
    ''' Reads back from m_cCompression, so the fields show what the spring object holds after an
    ''' assignment, with period decimals.
    ''' </summary>
    Private Sub updateCompressionValues()
        ComboDCompression.Text = m_cCompression.d.ToString.Replace(",", ".")
        txtDDCompression.Text = m_cCompression.dD.ToString.Replace(",", ".")
        txtDECompression.Text = m_cCompression.De.ToString.Replace(",", ".")
    End Sub

    Private Sub txtDDCompression_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDDCompression.Validated
        ' Text Val cannot parse becomes 0. "20,5" is read as 20.5 after the comma is replaced.
        m_cCompression.dD = Val(txtDDCompression.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateCompressionValues()
    End Sub

    Private Sub txtDECompression_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDECompression.Validated
        ' Handled like dD: parse with period decimals, mark the component for update, then refresh
        ' the fields from the spring object.
        m_cCompression.De = Val(txtDECompression.Text.Replace(",", "."))
        m_bUpdateComponent = True
        updateCompressionValues()
    End Sub

End Class
End Namespace
