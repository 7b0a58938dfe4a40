' Settings dialog that reloads its last position and width from the VB settings store and keeps
' the window on screen. It then picks the application name for the first tab, fills the three
' face-to-DXF name combos, warns about running CAD processes and finally calls InitDialog. Browse
' buttons hand a text box and a caption to SelectFolder. The two update buttons copy folders
' shipped in the application folder into the paths typed on the tab through UpdateFolders. Closing
' the form writes position and width back under the same keys that load reads.
Imports VB = Microsoft.VisualBasic

Partial Public Class dlgSettings
  Inherits System.Windows.Forms.Form

  Friend WithEvents Label16 As System.Windows.Forms.Label
  Friend WithEvents btnApply1 As System.Windows.Forms.Button
  Friend WithEvents Label17 As System.Windows.Forms.Label
  Friend WithEvents ComboSep As System.Windows.Forms.ComboBox
  Friend WithEvents lblSep2 As System.Windows.Forms.Label
  Friend WithEvents lblSep1 As System.Windows.Forms.Label
  Friend WithEvents ToggleMaterialSM As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents ToggleWriteFileNameIntoDrawing As System.Windows.Forms.CheckBox
  Friend WithEvents Label18 As System.Windows.Forms.Label
  Friend WithEvents ToggleSMThickness As System.Windows.Forms.CheckBox
  Friend WithEvents ToggleSMCode As System.Windows.Forms.CheckBox
  Friend WithEvents ToggleWiteDescrInDrawing As System.Windows.Forms.CheckBox
  Friend WithEvents ToggleWitePNInDrawing As System.Windows.Forms.CheckBox
  Friend WithEvents ToggleSMMaterial As System.Windows.Forms.CheckBox
  Friend WithEvents Label19 As System.Windows.Forms.Label
  Friend WithEvents Label20 As System.Windows.Forms.Label
  Friend WithEvents txtStrokeBsplines As System.Windows.Forms.TextBox
  Friend WithEvents btnLiveUpdate As System.Windows.Forms.Button
  Friend WithEvents txtLiveUpdate As System.Windows.Forms.TextBox
  Friend WithEvents Label21 As System.Windows.Forms.Label
  Friend WithEvents btnUpdateAppData As System.Windows.Forms.Button
  Friend WithEvents btnUpdateDataFiles As System.Windows.Forms.Button
  Friend WithEvents Label23 As System.Windows.Forms.Label
  Friend WithEvents Label22 As System.Windows.Forms.Label
  Friend WithEvents ToggleMultiDialogs As System.Windows.Forms.CheckBox
  Friend WithEvents Label24 As System.Windows.Forms.Label
  Friend WithEvents btnFileNumbering As System.Windows.Forms.Button
  Friend WithEvents txtFileNumbering As System.Windows.Forms.TextBox
  Friend WithEvents Label26 As System.Windows.Forms.Label
  Friend WithEvents ToggleHideAttachmentIcon As System.Windows.Forms.CheckBox
  Friend WithEvents Label25 As System.Windows.Forms.Label
  Friend WithEvents btnUserLibrary As System.Windows.Forms.Button
  Friend WithEvents txtUserLibrary As System.Windows.Forms.TextBox
  Friend WithEvents Label27 As System.Windows.Forms.Label
  Private m_strICs As String() = Nothing
  Private m_strIVs As String() = Nothing
  ''' <summary>
  ''' Chosen in the Load handler and used as the title of the first tab page.
  ''' </summary>
  Private m_strApplName As String
  Friend WithEvents TabApplication As System.Windows.Forms.TabControl
  Friend WithEvents txtArch As System.Windows.Forms.TextBox
  Friend WithEvents txtPreferences As System.Windows.Forms.TextBox
  Friend WithEvents txtTemplate As System.Windows.Forms.TextBox
  Friend WithEvents txtNormative As System.Windows.Forms.TextBox
  Friend WithEvents txtMaterial As System.Windows.Forms.TextBox
  Friend WithEvents txtLibrary As System.Windows.Forms.TextBox
  Friend WithEvents txtCatalogs As System.Windows.Forms.TextBox
  Friend WithEvents txtApplication As System.Windows.Forms.TextBox
  Friend WithEvents ImageList As System.Windows.Forms.ImageList
  Friend WithEvents btnSetAssociation As System.Windows.Forms.Button
  Friend WithEvents ComboFaceToDXFFname3 As System.Windows.Forms.ComboBox
  Friend WithEvents ComboFaceToDXFFname2 As System.Windows.Forms.ComboBox
  Friend WithEvents ComboFaceToDXFFname1 As System.Windows.Forms.ComboBox

  ''' <summary>
  ''' setActiveLanguage runs before InitializeComponent, so whatever it sets is already in place
  ''' while the controls and their texts are built.
  ''' </summary>
  Public Sub New()
    setActiveLanguage()
    InitializeComponent()
  End Sub

  Private Sub dlgSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim lngVal As Integer

    ' The current value is the default, so the first run keeps the designer position. Val turns a
    ' missing or non-numeric entry into 0, which then lands on the screen origin.
    Me.Top = Val(GetSetting("IronPROXT-Settings", "Dialog", "Top", CStr(Me.Top)))
    Me.Left = Val(GetSetting("IronPROXT-Settings", "Dialog", "Left", CStr(Me.Left)))
    Me.Width = Val(GetSetting("IronPROXT-Settings", "Dialog", "Width", CStr(Me.Width)))

    lngVal = Me.Left
    ' My.Computer.Screen is the primary screen. A window stored at Left 2500 on a 1920 wide screen
    ' is moved to 960. The division gives a Double, which is converted back to the Integer
    ' property.
    If lngVal > My.Computer.Screen.Bounds.Width Then
      Me.Left = My.Computer.Screen.Bounds.Width / 2
    End If

    lngVal = Me.Top
    If lngVal > My.Computer.Screen.Bounds.Height Then
      Me.Top = My.Computer.Screen.Bounds.Height / 2
    End If

    lngVal = Me.Left
    ' A negative Left, such as -300 on a primary screen starting at X 0, is pulled back to 0. The
    ' same rule applies to Top below.
    If lngVal < My.Computer.Screen.Bounds.X Then
      Me.Left = My.Computer.Screen.Bounds.X
    End If

    lngVal = Me.Top
    If lngVal < My.Computer.Screen.Bounds.Y Then
      Me.Top = My.Computer.Screen.Bounds.Y
    End If

    ' The later checks override the earlier ones, so if both report true the name ends up as
    ' "IC-Vellavik".
    Me.m_strApplName = "IronPROXT"
    If IsICMechanical() Then Me.m_strApplName = "IronCAD-Mechanical"
    If IsICVellavik() Then Me.m_strApplName = "IC-Vellavik"

    ' The images are keyed by the strings "0" to "6" in this order, so key and position agree as
    ' long as the list starts empty.
    Me.ImageList.Images.Add("0", My.Resources.IronCAD)
    Me.ImageList.Images.Add("1", My.Resources.Inovate)
    Me.ImageList.Images.Add("2", My.Resources.IronDraft)
    Me.ImageList.Images.Add("3", My.Resources.Compose)
    Me.ImageList.Images.Add("4", My.Resources.Caxa)
    Me.ImageList.Images.Add("5", My.Resources.Version)
    Me.ImageList.Images.Add("6", My.Resources._Set)

    ' All three combos get the same entries, so each part of the file name can be any of the same
    ' choices.
    populateComboNames(Me.ComboFaceToDXFFname1)
    populateComboNames(Me.ComboFaceToDXFFname2)
    populateComboNames(Me.ComboFaceToDXFFname3)

    ' This has to come after the name checks above, otherwise the tab would keep its designer
    ' text.
    Me.TabApplication.TabPages(0).Text = Me.m_strApplName

    ' GetProcessesByName takes the process name without ".exe". Each check is independent, so up
    ' to three warnings can appear; they only inform and do not stop the dialog from loading.
    Dim Proc = Process.GetProcessesByName("IronCAD")
    If Proc.Length > 0 Then MessageBox.Show(My.Resources.SN_IRONACDISRUNNING, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    Proc = Process.GetProcessesByName("INOVATE")
    If Proc.Length > 0 Then MessageBox.Show(My.Resources.SN_INOVATEISRUNNING, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    Proc = Process.GetProcessesByName("ICDraft")
    If Proc.Length > 0 Then MessageBox.Show(My.Resources.SN_IRONCADDRAFTISRUNNING, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    ' InitDialog runs last, after the combos already hold their items and the application name is
    ' fixed.
    InitDialog()
  End Sub

  Private Sub dlgSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Any failure while saving is swallowed, so closing the form never raises from this handler;
    ' the next load then falls back to the designer values.
    Try
      SaveSetting("IronPROXT-Settings", "Dialog", "Top", Me.Top)
      SaveSetting("IronPROXT-Settings", "Dialog", "Left", Me.Left)
      SaveSetting("IronPROXT-Settings", "Dialog", "Width", Me.Width)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub ComboApplications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboApplications.SelectedIndexChanged
    ' Picking any application enables the association button; nothing here disables it again.
    Me.btnSetAssociation.Enabled = True
  End Sub

  Private Sub btnApplication_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplication.Click
    ' Each browse handler passes its target text box and a caption resource to SelectFolder, which
    ' fills the box with the chosen folder.
    SelectFolder(Me.txtApplication, My.Resources.SN_APPLICATION)
  End Sub

  Private Sub btnCatalogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCatalogs.Click
    SelectFolder(Me.txtCatalogs, My.Resources.SN_CATALOGS)
  End Sub

  Private Sub btnLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibrary.Click
    SelectFolder(Me.txtLibrary, My.Resources.SN_LIBRARY)
  End Sub

  Private Sub btnUserLibrary_Click(sender As Object, e As EventArgs) Handles btnUserLibrary.Click
    SelectFolder(Me.txtUserLibrary, My.Resources.SN_LIBRARY)
  End Sub

  Private Sub btnMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaterial.Click
    SelectFolder(Me.txtMaterial, My.Resources.SN_MATERIAL)
  End Sub

  Private Sub btnNormative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNormative.Click
    SelectFolder(Me.txtNormative, My.Resources.SN_NORMATIVE)
  End Sub

  Private Sub btnTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemplate.Click
    SelectFolder(Me.txtTemplate, My.Resources.SN_TEMPLATE)
  End Sub

  Private Sub btnPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreferences.Click
    SelectFolder(Me.txtPreferences, My.Resources.SN_PREFERENCES)
  End Sub

  Private Sub btnArch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArch.Click
    SelectFolder(Me.txtArch, My.Resources.SN_PREFERENCES)
  End Sub

  Private Sub btnLiveUpdate_Click(sender As Object, e As EventArgs) Handles btnLiveUpdate.Click
    SelectFolder(Me.txtLiveUpdate, My.Resources.SN_LIVEUPDATEDOWNLOAD)
  End Sub

  Private Sub btnFileNumbering_Click(sender As Object, e As EventArgs) Handles btnFileNumbering.Click
    SelectFolder(Me.txtFileNumbering, My.Resources.SN_NUMBERING)
  End Sub

  Private Sub ComboSep_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboSep.SelectedIndexChanged
    ' The labels between the three file-name combos show the chosen separator.
    lblSep1.Text = CStr(ComboSep.SelectedItem)
    lblSep2.Text = CStr(ComboSep.SelectedItem)
  End Sub

  ' The manual update: the data shipped in the application folder (DataFiles, AppData; the same
  ' subfolders the add-in's start-up copies when they are missing) replaces the files in the
  ' folders set on this tab.
  Private Sub btnUpdateDataFiles_Click(sender As Object, e As EventArgs) Handles btnUpdateDataFiles.Click
    ' Source names and targets pair by position: Library to txtLibrary, Materials to txtMaterial,
    ' Norme to the Norme subfolder of txtNormative and Arch to txtArch. Because "\Norme" is
    ' appended, that target is never the empty string.
    UpdateFolders("DataFiles\", {"Library", "Materials", "Norme", "Arch"}, {txtLibrary.Text, txtMaterial.Text, txtNormative.Text & "\Norme", txtArch.Text})
  End Sub

  Private Sub btnUpdateAppData_Click(sender As Object, e As EventArgs) Handles btnUpdateAppData.Click
    ' Prefs is copied into txtPreferences and Templates into txtTemplate.
    UpdateFolders("AppData\", {"Prefs", "Templates"}, {txtPreferences.Text, txtTemplate.Text})
  End Sub

  ''' <summary>
  ''' strFolders and strTargets are parallel arrays. strTargets must have at least as many entries
  ''' as strFolders, or indexing throws and the catch below reports it.
  ''' </summary>
  Private Sub UpdateFolders(ByVal strSource As String, ByVal strFolders As String(), ByVal strTargets As String())
    Dim strAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Try
      For i As Integer = 0 To strFolders.Length - 1
        ' With GetAppFolder returning "C:\App", strSource "DataFiles\" and the name "Library",
        ' this gives "C:\App\DataFiles\Library".
        Dim strFrom As String = GetAppFolder() & "\" & strSource & strFolders(i)
        ' A blank target or a missing source folder is skipped silently. A literal %APPDATA% in
        ' the target becomes the roaming application data path. The final True overwrites files
        ' already present in the target.
        If strTargets(i) <> "" AndAlso IO.Directory.Exists(strFrom) Then My.Computer.FileSystem.CopyDirectory(strFrom, strTargets(i).Replace("%APPDATA%", strAppData), True)
      Next
    Catch ex As Exception
      ' The first failing copy ends the loop, so folders later in the list are not copied, and the
      ' exception message is shown to the user.
      MessageBox.Show(ex.Message, "ZendaZo", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
End Class
