''' <summary>
''' The threaded boss dialog: standard, diameter or thread size, length, pitch, chamfer, run-out, callout
''' and presets (Prefs\BossThreadSettings.dat). Apply/OK hand the values to Boss and create or update the boss.
''' </summary>
Public Class dlgBossThread
    Inherits Form

    ''' <summary>
    ''' The shape this dialog reads in edit mode and writes in ApplyBoss; it must be set before the
    ''' form loads, because Load reads Boss.EnglishUnit.
    ''' </summary>
    Public Boss As PShape
    ''' <summary>
    ''' When True, Load shows the boss's stored values through ShowBoss; when False, the dialog
    ''' starts from the selected edge's diameter with no chamfer.
    ''' </summary>
    Public OnEdit As Boolean
    ''' <summary>
    ''' Only ApplyBoss checks this flag; while it is set, nothing is written to Boss.
    ''' </summary>
    Public LicenseExpired As Boolean

    ''' <summary>
    ''' The combo is editable: its typed text names a new preset for Save, and picking a listed
    ''' SettingInfo loads that preset.
    ''' </summary>
    Public WithEvents ComboSettings As New ComboBox
    Public WithEvents btnSaveSetting As New Button With {.Text = "Save"}
    Public WithEvents btnDeleteSetting As New Button With {.Text = "Delete"}
    Public WithEvents ComboNormative As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public WithEvents txtDiameter As New TextBox
    Public WithEvents ComboThreadDim As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public ComboLength As New ComboBox
    Public ComboPitch As New ComboBox
    ''' <summary>
    ''' When checked, the pitch list holds every pitch of the pitch table rather than the pitches of
    ''' the chosen size.
    ''' </summary>
    Public WithEvents ToggleManual As New CheckBox With {.Text = "Any pitch"}
    Public ComboChamfer As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public ToggleRunOut As New CheckBox With {.Text = "Thread run-out"}
    Public ToggleCallout As New CheckBox With {.Text = "Callout"}
    Public txtCallout As New TextBox
    Public ToggleCalloutH As New CheckBox With {.Text = "Length in callout"}
    Public toggleCalloutP As New CheckBox With {.Text = "Pitch in callout"}
    Public WithEvents btnOK As New Button With {.Text = "OK"}
    Public WithEvents btnApply As New Button With {.Text = "Apply"}
    Public WithEvents btnCancel As New Button With {.Text = "Cancel"}
    ''' <summary>
    ''' Each AddRow call fills one row, in call order, so rows added by a derived constructor come
    ''' after these.
    ''' </summary>
    Protected ReadOnly Table As New TableLayoutPanel With {.ColumnCount = 2, .Dock = DockStyle.Fill, .AutoSize = True}

    Public Sub New()
        ' The UI culture is set before any control is built.
        Utils.setActiveLanguage()
        Text = "Threaded boss"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        AutoSize = True : AutoSizeMode = AutoSizeMode.GrowAndShrink
        ComboChamfer.Items.AddRange(New Object() {"No chamfer", "Chamfer at the thread end", "Chamfer at the base", "Both chamfers"})
        AddRow("Preset", ComboSettings, btnSaveSetting, btnDeleteSetting)
        AddRow("Standard", ComboNormative)
        AddRow("Diameter", txtDiameter)
        AddRow("Thread size", ComboThreadDim)
        AddRow("Length", ComboLength)
        AddRow("Pitch", ComboPitch, ToggleManual)
        AddRow("Chamfer", ComboChamfer)
        AddRow("", ToggleRunOut)
        AddRow("", ToggleCallout, ToggleCalloutH, toggleCalloutP)
        AddRow("Callout text", txtCallout)
        Dim pnlButtons As New FlowLayoutPanel With {.AutoSize = True, .Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft}
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnApply, btnOK})
        Controls.Add(Table) : Controls.Add(pnlButtons)
        AcceptButton = btnOK : CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Each call adds two cells, a left-anchored label and a non-wrapping panel holding the
    ''' controls, so with two columns they share one row; an empty label still fills the first cell.
    ''' </summary>
    Protected Sub AddRow(ByVal strLabel As String, ByVal ParamArray aCtl As Control())
        Dim pnl As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        pnl.Controls.AddRange(aCtl)
        Table.Controls.Add(New Label With {.Text = strLabel, .AutoSize = True, .Anchor = AnchorStyles.Left})
        Table.Controls.Add(pnl)
    End Sub

    ''' <summary>
    ''' CStr follows the current culture, so a decimal comma is turned into a point: 2,5 is shown as
    ''' "2.5".
    ''' </summary>
    Protected Shared Function Fmt(ByVal dValue As Double) As String
        Return CStr(dValue).Replace(",", ".")
    End Function

    ''' <summary>
    ''' Val reads only a point as the decimal mark and stops at the first character it cannot read,
    ''' so "1,5" would give 1; after the replace it gives 1.5. Empty or non-numeric text gives 0.
    ''' </summary>
    Protected Shared Function ValueOf(ByVal strText As String) As Double
        Return Val(strText.Replace(",", "."))
    End Function

    Private Sub dlgBossThread_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The standards are filled first, then the lengths with the first one chosen, then the
        ' presets, and only then the boss's values or the defaults.
        populateComboNorme(ComboNormative, Boss.EnglishUnit)
        populateLenghtCombo(ComboLength, Boss.EnglishUnit)
        If ComboLength.Items.Count > 0 Then ComboLength.SelectedIndex = 0
        ListSettings()
        If OnEdit Then
            ShowBoss()
        Else
            ' Setting the text raises TextChanged, which fills the pitch list for this diameter.
            txtDiameter.Text = Fmt(Boss.DiameterSelEdge)
            ComboChamfer.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>Shows the values of the boss being edited.</summary>
    Protected Overridable Sub ShowBoss()
        ' ThreadType is stored as the standard's index, and the check skips an index past the
        ' list. Selecting the standard fills ComboThreadDim, so FindStringExact below can find the
        ' size.
        If Boss.ThreadType < ComboNormative.Items.Count Then ComboNormative.SelectedIndex = Boss.ThreadType
        If ComboNormative.SelectedIndex = 0 Then
            txtDiameter.Text = Fmt(Boss.Diameter)
        Else
            ' FindStringExact returns -1 when the name is not listed, which leaves no size
            ' selected.
            ComboThreadDim.SelectedIndex = ComboThreadDim.FindStringExact(Boss.ThreadValue)
        End If
        ' This is set before the pitch text, because toggling refills the pitch list; the next
        ' lines then restore the saved values.
        ToggleManual.Checked = Boss.IsUserPitch
        ComboLength.Text = Fmt(Boss.Length)
        ComboPitch.Text = Fmt(Boss.ThreadPitch)
        ComboChamfer.SelectedIndex = Boss.ChamferType
        ToggleRunOut.Checked = Boss.CreateRunOut
        ToggleCallout.Checked = Boss.isCallout
        txtCallout.Text = Boss.Callout
        ToggleCalloutH.Checked = Boss.LengthInCallout
        toggleCalloutP.Checked = Boss.PitchInCallout
    End Sub

    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboNormative.SelectedIndexChanged
        ' Index 0 is the standard whose diameter is typed; every other standard picks a size from
        ' its table.
        Dim bTyped As Boolean = (ComboNormative.SelectedIndex = 0)
        txtDiameter.Enabled = bTyped
        ComboThreadDim.Enabled = Not bTyped
        ' The list is cleared in both cases, so a size of the previous standard never stays
        ' selected.
        ComboThreadDim.Items.Clear()
        If bTyped Then
            FillPitches()
        Else
            ' The sizes come from the standard's table file; choosing one raises
            ' SelectedIndexChanged, which refills the pitches.
            populateComboThreadDim(ComboThreadDim, CType(ComboNormative.SelectedItem, ThreadNormative).FileName)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the three inputs that the pitch list depends on.
    ''' </summary>
    Private Sub Pitches_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles txtDiameter.TextChanged, ComboThreadDim.SelectedIndexChanged, ToggleManual.CheckedChanged
        FillPitches()
    End Sub

    ''' <summary>Lists the pitches of the chosen size: any pitch of the pitch table, the table's pitches
    ''' for a typed diameter, or the two pitches of a thread size.</summary>
    Private Sub FillPitches()
        Dim oTN As ThreadNormative = TryCast(ComboNormative.SelectedItem, ThreadNormative)
        ' This exits while no standard is selected yet, for example when the diameter text is set
        ' before the standards are chosen.
        If oTN Is Nothing Then Exit Sub
        If ToggleManual.Checked Then
            ' The typed pitch is saved and put back after the refill, so switching to any pitch
            ' keeps it.
            Dim strPitch As String = ComboPitch.Text
            populatePitchCombo(ComboPitch, Boss.EnglishUnit)
            ComboPitch.Text = strPitch
        ElseIf ComboNormative.SelectedIndex = 0 Then
            ' For example, the text "10" gives 10, and IsGas chooses the GAS pitch file.
            populatePitchCombo(ComboPitch, ValueOf(txtDiameter.Text), oTN.IsGas, Boss.EnglishUnit)
        ElseIf ComboThreadDim.SelectedItem IsNot Nothing Then
            Dim oTI As ThreadInfo = CType(ComboThreadDim.SelectedItem, ThreadInfo)
            ComboPitch.Items.Clear()
            ComboPitch.Items.Add(Fmt(oTI.Pitch0))
            ' A Pitch1 of 0 means the size has only one pitch.
            If oTI.Pitch1 <> 0 Then ComboPitch.Items.Add(Fmt(oTI.Pitch1))
            ComboPitch.Text = Fmt(oTI.Pitch0)
        End If
    End Sub

#Region "Presets"
    ''' <summary>
    ''' This is overridable so that dlgBossThread1 lists its own presets file.
    ''' </summary>
    Protected Overridable Sub ListSettings()
        populateComboSettings(ComboSettings, Boss.EnglishUnit)
    End Sub
    Protected Overridable Sub LoadSetting(ByVal iID As Integer)
        GetBossThreadSettings(iID, Me, Boss.EnglishUnit)
    End Sub
    Protected Overridable Sub SaveSetting(ByVal strName As String)
        SaveBossThreadSettings(strName, Me, Boss.EnglishUnit)
    End Sub
    Protected Overridable Sub DeleteSetting(ByVal iID As Integer)
        DeleteBossThreadSettings(iID, Boss.EnglishUnit)
    End Sub

    Private Sub ComboSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSettings.SelectedIndexChanged
        ' The TypeOf test skips typed text and an empty selection.
        If TypeOf ComboSettings.SelectedItem Is SettingInfo Then LoadSetting(CType(ComboSettings.SelectedItem, SettingInfo).ID)
    End Sub

    ''' <summary>Saves the dialog's values as a preset named by the text typed in the preset box.</summary>
    Private Sub btnSaveSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSetting.Click
        ' A blank name is ignored; the name is trimmed before it is saved.
        If ComboSettings.Text.Trim = "" Then Exit Sub
        SaveSetting(ComboSettings.Text.Trim)
        ' The list is refilled so the new preset appears in it.
        ListSettings()
    End Sub

    Private Sub btnDeleteSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteSetting.Click
        ' Only a listed preset can be deleted; typed text alone does nothing.
        If Not TypeOf ComboSettings.SelectedItem Is SettingInfo Then Exit Sub
        DeleteSetting(CType(ComboSettings.SelectedItem, SettingInfo).ID)
        ListSettings()
        ' The box is cleared so the deleted name is not left behind as the next save name.
        ComboSettings.Text = ""
    End Sub
#End Region

    ''' <summary>Hands the dialog's values to Boss and creates or updates the boss; refused when the licence has expired.</summary>
    Private Function ApplyBoss() As Boolean
        If LicenseExpired Then
            MessageBox.Show("The licence has expired: the boss cannot be created or changed.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Dim oTN As ThreadNormative = CType(ComboNormative.SelectedItem, ThreadNormative)
        Boss.ThreadType = ComboNormative.SelectedIndex
        Boss.ThreadLabel = oTN.Label
        Boss.ThreadMode = oTN.Mode
        ' With a typed diameter, ThreadValue and TaperAngle keep whatever values Boss already had.
        If ComboNormative.SelectedIndex = 0 Then
            Boss.Diameter = ValueOf(txtDiameter.Text)
        Else
            Dim oTI As ThreadInfo = CType(ComboThreadDim.SelectedItem, ThreadInfo)
            Boss.Diameter = oTI.Diameter
            Boss.ThreadValue = oTI.Name
            Boss.TaperAngle = oTI.TaperAngle
        End If
        ' Empty text yields 0.
        Boss.Length = ValueOf(ComboLength.Text)
        Boss.ThreadPitch = ValueOf(ComboPitch.Text)
        Boss.IsUserPitch = ToggleManual.Checked
        ' With no chamfer selected the index is -1, and Max turns it into 0, the "No chamfer"
        ' entry.
        Boss.ChamferType = Math.Max(0, ComboChamfer.SelectedIndex)
        Boss.isCallout = ToggleCallout.Checked
        ' When the callout is off, its text is stored as empty.
        Boss.Callout = If(ToggleCallout.Checked, txtCallout.Text, "")
        Boss.LengthInCallout = ToggleCalloutH.Checked
        Boss.PitchInCallout = toggleCalloutP.Checked
        ' dlgBossThread1 overrides this to build its own profile.
        CreateOrUpdate()
        ' The True result lets OK close the dialog.
        Return True
    End Function

    ''' <summary>The run-out takes its groove from RunOut.dat by pitch (diameter = D - dg, length = g2).</summary>
    Protected Overridable Sub CreateOrUpdate()
        Boss.CreateRunOut = ToggleRunOut.Checked
        If ToggleRunOut.Checked Then
            ' After this call, Boss.Dg and Boss.G2 are read as the groove of this pitch; for
            ' example, D 10 with a dg of 1.5 gives a run-out diameter of 8.5.
            getRunOutData(Boss.ThreadPitch, Boss)
            Boss.RunOutDiameter = Boss.Diameter - Boss.Dg
            Boss.RunOutLength = Boss.G2
        End If
        Boss.CreateShape()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' When the apply is refused, the dialog stays open.
        If ApplyBoss() Then Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        ' Apply keeps the dialog open for further changes.
        ApplyBoss()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

End Class
