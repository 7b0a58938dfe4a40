' Builds a list of custom-property conditions in a three-column grid (connector, property name,
' value), searches the scene's element tree for elements whose custom properties satisfy them, and
' passes the matching element IDs and a configuration name to CreateConfigUsingCustomData. Named
' condition sets can be saved to, reloaded from and deleted from a semicolon-delimited preferences
' file, one set per line. Editing goes through three floating combo boxes that CellEnter places
' over the active cell; their change handlers write back into the grid, and m_bDontUpdate stops
' that write-back while the code itself sets their text. ICSceneDoc and LorraRia must be assigned
' before OK or Apply, because StartSearch and the config creation use them directly.
Imports System.Windows.Forms
Imports System.IO
Imports interop

Public Class dlgConfigUsingCustoms
    ''' <summary>
    ''' Scene whose top-level children StartSearch walks; assigned only through the ICSceneDoc
    ''' property.
    ''' </summary>
    Private m_cIZSceneDoc As ICApiIronCAD.IZSceneDoc
    ''' <summary>
    ''' Object whose CreateConfigUsingCustomData receives the found IDs; assigned only through the
    ''' LorraRia property.
    ''' </summary>
    Private m_cShapeUtils As ShapeUtils
    ''' <summary>
    ''' Ids of the elements matched by the last StartSearch. It stays Nothing, not an empty array,
    ''' when nothing matched, so callers test Is Nothing before Length.
    ''' </summary>
    Private m_iFoundList() As Integer

    ''' <summary>
    ''' Set while code assigns combo text or clears cells, so the TextChanged handlers don't copy
    ''' that text back into the grid.
    ''' </summary>
    Private m_bDontUpdate As Boolean

    ''' <summary>
    ''' setActiveLanguage runs before InitializeComponent, so whatever it sets is already in effect
    ''' while the designer builds the controls.
    ''' </summary>
    Public Sub New()
        ' Esta llamada es exigida por el diseñador.
        Call setActiveLanguage()
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Public WriteOnly Property ICSceneDoc() As ICApiIronCAD.IZSceneDoc
        Set(ByVal value As ICApiIronCAD.IZSceneDoc)
            m_cIZSceneDoc = value
        End Set
    End Property

    Public WriteOnly Property LorraRia() As ShapeUtils
        Set(ByVal value As ShapeUtils)
            m_cShapeUtils = value
        End Set
    End Property

    ''' <summary>
    ''' The titles combo and the saved-search list are filled first, then the grid is reset to one
    ''' empty row; the overlay combos start hidden until a cell is entered.
    ''' </summary>
    Private Sub dlgConfigUsingCustoms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        populateGridComboWithCustomNames(ComboCustomTitles)
        populateSearchCombo(ComboSavedSearch)
        initGridSearch()

        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub

    ''' <summary>
    ''' Clearing rebuilds the grid with a single row, whose connector cell is read-only because the
    ''' first condition has no connector.
    ''' </summary>
    Private Sub tsClearConditions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsClearConditions.Click
        initGridSearch()
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub

    ''' <summary>
    ''' A new row starts as an AND condition: Tag "0" is the ComboCondition index that DoSearch
    ''' treats as AND and that SaveSearchSettings writes out.
    ''' </summary>
    Private Sub tsAddCondition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsAddCondition.Click
        GridSearch.Rows.Add(1)
        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Value = My.Resources.SN_AND
        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Tag = "0"
        GridSearch.ClearSelection()
    End Sub

    ''' <summary>
    ''' At least one row always remains. After removal, whichever row is now first has its connector
    ''' cleared, its tag reset to AND and its cell locked, matching the rule that row 0 has no
    ''' connector.
    ''' </summary>
    Private Sub tsRemoveCondition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsRemoveCondition.Click
        If GridSearch.Rows.Count > 1 Then
            GridSearch.Rows.Remove(GridSearch.CurrentRow)
            GridSearch.Rows(0).Cells(0).Value = ""
            GridSearch.Rows(0).Cells(0).Tag = "0"
            GridSearch.Rows(0).Cells(0).ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a saved line of the form id;name;tag;title;value;tag;title;value;...
    ''' The trailing ';' written by SaveSearchSettings gives the split one empty last element, which
    ''' the loop bound skips.
    ''' </summary>
    Private Sub tsApplySettingSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsApplySettingSearch.Click
        Dim sSetting As String
        Dim cSeparator() As Char
        Dim arrSetting() As String
        Dim cItem As SettingInfo
        Dim iID As Integer
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False

        cItem = ComboSavedSearch.SelectedItem
        iID = cItem.ID
        If iID > 0 Then
            sSetting = GetSearchSettings(iID)
            ReDim cSeparator(0)
            cSeparator(0) = ";"
            arrSetting = sSetting.Split(cSeparator, StringSplitOptions.None)
            Try
                GridSearch.Rows.Clear()
                ' Example: "1;Size M;0;Size;M;1;Color;Red;" splits into 9 parts, so ii runs 2 and
                ' 5 (up to 7); the second pass reads tag 1, "Color", "Red". Any exception ends
                ' filling and leaves the rows added so far.
                For ii As Integer = 2 To arrSetting.Length - 2 Step 3
                    GridSearch.Rows.Add(1)
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Tag = Val(arrSetting(ii))
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(1).Value = arrSetting(ii + 1)
                    GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(2).Value = arrSetting(ii + 2)
                    ' Only rows after the first show connector text; the first row's cell 0 stays
                    ' empty but still holds its tag.
                    If GridSearch.Rows.Count - 1 > 0 Then
                        GridSearch.Rows(GridSearch.Rows.Count - 1).Cells(0).Value = ComboCondition.Items(Val(arrSetting(ii)))
                    End If
                Next
            Catch ex As Exception
            End Try
            ComboCustomValues.Visible = False
            ComboCustomTitles.Visible = False
            ComboCondition.Visible = False
            GridSearch.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Every row needs a property name before saving; an empty value is allowed, since
    ''' verifyCustomDataCriterion treats it as "any value".
    ''' </summary>
    Private Sub tsSaveSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSaveSearch.Click
        Dim cFormDlg As dlgSettingName
        Dim strSearchTitle As String
        For ii As Integer = 0 To GridSearch.Rows.Count - 1
            If GridSearch.Rows(ii).Cells(1).Value Is Nothing Then
                GridSearch.CurrentCell = GridSearch.Rows(ii).Cells(1)
                StatusLabel.Text = My.Resources.SN_EMPTYFIELD
                Exit Sub
            End If
        Next

        cFormDlg = New dlgSettingName
        ' The suggested name is the first row's title, plus its value when that is not empty; in
        ' VB a Nothing cell compares equal to "", so a missing value adds nothing.
        strSearchTitle = GridSearch.Rows(0).Cells(1).Value
        If GridSearch.Rows(0).Cells(2).Value <> "" Then
            strSearchTitle = strSearchTitle & " " & GridSearch.Rows(0).Cells(2).Value
        End If
        cFormDlg.txtSettingName.Text = strSearchTitle
        If cFormDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            strSearchTitle = cFormDlg.txtSettingName.Text.Trim
            If strSearchTitle <> "" Then
                ' Reloading the combo makes the new entry selectable and makes it the last item,
                ' which the next save uses to derive its ID.
                If SaveSearchSettings(strSearchTitle) = True Then
                    populateSearchCombo(ComboSavedSearch)
                End If
            End If
        End If
        cFormDlg.Dispose()
    End Sub

    ''' <summary>
    ''' After a successful delete the list is reloaded with no selection, so Apply and Delete are
    ''' disabled until another entry is picked.
    ''' </summary>
    Private Sub tsDeleteSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsDeleteSearch.Click
        Dim iID As Integer
        Dim cItem As SettingInfo

        cItem = ComboSavedSearch.SelectedItem
        iID = cItem.ID
        If iID > 0 Then
            If DeleteSearchSettings(iID) = True Then
                populateSearchCombo(ComboSavedSearch)
                tsApplySettingSearch.Enabled = False
                tsDeleteSearch.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only entries with a positive ID enable Apply and Delete; choosing one also proposes its text
    ''' as the configuration name.
    ''' </summary>
    Private Sub ComboSavedSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSavedSearch.SelectedIndexChanged
        Dim iID As Integer
        Dim cItem As SettingInfo

        cItem = ComboSavedSearch.SelectedItem
        iID = cItem.ID

        If iID > 0 Then
            tsApplySettingSearch.Enabled = True
            tsDeleteSearch.Enabled = True
            txtConfigName.Text = ComboSavedSearch.SelectedItem.ToString
        Else
            tsApplySettingSearch.Enabled = False
            tsDeleteSearch.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The connector text is shown in the cell while its index goes into the Tag, which DoSearch
    ''' reads to choose AND (0) or OR and SaveSearchSettings stores.
    ''' </summary>
    Private Sub ComboCondition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCondition.SelectedIndexChanged
        GridSearch.CurrentCell.Value = ComboCondition.SelectedItem.ToString
        GridSearch.CurrentCell.Tag = ComboCondition.SelectedIndex.ToString
    End Sub

    ''' <summary>
    ''' Every typed or picked value is copied straight into column 2 of the current row, so the grid
    ''' always holds what the overlay shows.
    ''' </summary>
    Private Sub ComboCustomValues_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        If m_bDontUpdate = True Then Exit Sub
        GridSearch.Rows(GridSearch.CurrentRow.Index).Cells(2).Value = ComboCustomValues.Text
    End Sub

    ''' <summary>
    ''' The "new custom" entry only opens the editor in SelectedIndexChanged, so it is never written
    ''' into a row as a property name.
    ''' </summary>
    Private Sub ComboCustomTitles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        If m_bDontUpdate = True Then Exit Sub

        If ComboCustomTitles.Text = My.Resources.SN_NEWCUSTOM Then
            Exit Sub
        End If
        GridSearch.Rows(GridSearch.CurrentRow.Index).Cells(1).Value = ComboCustomTitles.Text
    End Sub

    ''' <summary>
    ''' Choosing the "new custom" entry opens the custom editor on the titles list, then reloads
    ''' this combo so new titles appear and leaves the cell empty; m_bDontUpdate keeps the reload
    ''' and text reset from writing into the grid.
    ''' </summary>
    Private Sub ComboCustomTitles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.SelectedIndexChanged
        Dim cFormDlg As dlgCustoms

        If ComboCustomTitles.Text = My.Resources.SN_NEWCUSTOM Then
            m_bDontUpdate = True
            GridSearch.Rows(GridSearch.CurrentRow.Index).Cells(1).Value = ""
            cFormDlg = New dlgCustoms
            cFormDlg.Customs = "Titles"
            cFormDlg.ShowDialog()
            cFormDlg.Dispose()
            cFormDlg = Nothing

            populateGridComboWithCustomNames(ComboCustomTitles)
            ComboCustomTitles.Text = ""
            GridSearch.Rows(GridSearch.CurrentRow.Index).Cells(1).Value = ""
            m_bDontUpdate = False
        ElseIf txtConfigName.Text = "" Then
            txtConfigName.Text = GridSearch.Rows(0).Cells(1).Value
        End If
    End Sub

    ''' <summary>
    ''' Same default as on selection, so the name is also filled when the user types a title and
    ''' leaves the combo.
    ''' </summary>
    Private Sub ComboCustomTitles_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.LostFocus
        If txtConfigName.Text = "" Then
            txtConfigName.Text = GridSearch.Rows(0).Cells(1).Value
        End If
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Dim cLic As IPROMain.IPROLic
        cLic = New IPROMain.IPROLic()
        ' The version string is built from Major, Minor and Revision only, e.g. 2.1.7.
        cLic.showInformations(GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cLic = Nothing
    End Sub

    ''' <summary>
    ''' When nothing matched, StartSearch has already set the status text and the dialog stays open;
    ''' a config is created and the dialog closed only with at least one match and a name.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        StatusLabel.Text = ""
        StartSearch()
        If m_iFoundList Is Nothing Then
        ElseIf m_iFoundList.Length > 0 Then
            If txtConfigName.Text <> "" Then
                ' ICSceneDoc and LorraRia must have been set before OK or Apply, because
                ' neither is checked here.
                m_cShapeUtils.CreateConfigUsingCustomData(m_cIZSceneDoc, txtConfigName.Text, m_iFoundList)
                Me.Close()
            Else
                StatusLabel.Text = My.Resources.SN_CONFIG_NAME_EMPTY
                txtConfigName.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as OK but the dialog stays open, so several configurations can be created from
    ''' different conditions in one session.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        StatusLabel.Text = ""
        StartSearch()
        If m_iFoundList Is Nothing Then
        ElseIf m_iFoundList.Length > 0 Then
            If txtConfigName.Text <> "" Then
                m_cShapeUtils.CreateConfigUsingCustomData(m_cIZSceneDoc, txtConfigName.Text, m_iFoundList)
            Else
                StatusLabel.Text = My.Resources.SN_CONFIG_NAME_EMPTY
                txtConfigName.Focus()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Column 0 holds the connector at a fixed 48 px, columns 1 and 2 (name, value) share the
    ''' remaining width. AllowUserToAddRows is off, so rows appear only through tsAddCondition or a
    ''' loaded search, and EditOnEnter lets CellEnter react at once.
    ''' </summary>
    Private Sub initGridSearch()
        Dim [cObj] As DataGridView

        Try
            [cObj] = GridSearch

            [cObj].ColumnCount = 3
            [cObj].ColumnHeadersVisible = True
            [cObj].RowHeadersWidth = 22
            [cObj].RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            [cObj].RowHeadersVisible = True
            [cObj].AllowUserToOrderColumns = False
            [cObj].AllowUserToResizeColumns = False
            [cObj].AllowUserToResizeRows = False
            [cObj].AllowUserToAddRows = False
            [cObj].SelectionMode = DataGridViewSelectionMode.CellSelect
            [cObj].EditMode = DataGridViewEditMode.EditOnEnter

            [cObj].Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            [cObj].Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            [cObj].Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            [cObj].Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            [cObj].Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            [cObj].Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable

            ' After clearing, exactly one row exists and its connector cell is made read-only
            ' below.
            [cObj].Rows.Clear()
            [cObj].Rows.Add(1)
            [cObj].Columns(0).Width = 48
            [cObj].Columns(0).Name = ""

            [cObj].Columns(1).Name = My.Resources.SN_NAME
            [cObj].Columns(2).Name = My.Resources.SN_VALUE
            [cObj].Rows(0).Cells(0).ReadOnly = True
            [cObj].ClearSelection()

            [cObj].Refresh()
            [cObj] = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Dropping the selection when focus leaves means the next click always raises CellEnter, even
    ''' on the same cell.
    ''' </summary>
    Private Sub GridSearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSearch.Leave
        GridSearch.ClearSelection()
    End Sub

    ''' <summary>
    ''' Places one of three combos over the entered cell. GetCellDisplayRectangle is relative to the
    ''' grid, so the grid's Left and Top are added to get coordinates in the shared parent. Column 0
    ''' of later rows gets the connector list, column 1 the titles, column 2 the values for that
    ''' row's title.
    ''' </summary>
    Private Sub GridSearch_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridSearch.CellEnter
        Dim rRect As Rectangle
        Dim cG As DataGridViewCellEventArgs

        Try
            rRect = GridSearch.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)

            If e.RowIndex > 0 And e.ColumnIndex = 0 Then
                'Show ComboCondition
                ComboCondition.BringToFront()
                ComboCondition.Left = GridSearch.Left + rRect.Left
                ComboCondition.Top = GridSearch.Top + rRect.Top
                ComboCondition.Width = rRect.Width
                If Not GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                    ' Setting SelectedItem may raise ComboCondition_SelectedIndexChanged, which
                    ' writes the same text and index back into the current cell.
                    ComboCondition.SelectedItem = GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                Else
                    ComboCondition.SelectedIndex = 0
                End If
                ' The drop-down is half again as wide as the cell, e.g. a 48 px connector cell
                ' gives a 72 px list.
                ComboCondition.DropDownWidth = ComboCondition.Width * 1.5
                ComboCondition.Visible = True
                ComboCustomValues.Visible = False
                ComboCustomTitles.Visible = False

            ElseIf e.RowIndex = 0 And e.ColumnIndex = 0 Then
                'prevents first cell destroy
                GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
                GridSearch.EndEdit()
                cG = New DataGridViewCellEventArgs(1, 0)
                GridSearch_CellEnter(GridSearch, cG)

            Else
                If e.RowIndex > 0 Then
                    ' A row entered without a connector (Nothing compares equal to "") gets AND as
                    ' text and "0" as tag before its name or value is edited.
                    If GridSearch.Rows(e.RowIndex).Cells(0).Value = "" Then
                        'populate AND condition cell
                        GridSearch.Rows(e.RowIndex).Cells(0).Value = My.Resources.SN_AND
                        GridSearch.Rows(e.RowIndex).Cells(0).Tag = "0"
                    End If
                End If

                If e.ColumnIndex = 1 Then
                    'Show ComboCustomTitles
                    m_bDontUpdate = True
                    ComboCustomTitles.BringToFront()
                    ComboCustomTitles.Left = GridSearch.Left + rRect.Left
                    ComboCustomTitles.Top = GridSearch.Top + rRect.Top
                    ComboCustomTitles.Width = rRect.Width
                    If Not GridSearch.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
                        ComboCustomTitles.Text = GridSearch.Rows(e.RowIndex).Cells(1).Value
                    Else
                        ComboCustomTitles.Text = ""
                    End If
                    ComboCustomTitles.DropDownWidth = ComboCustomTitles.Width * 1.5
                    ComboCustomTitles.Visible = True
                    ComboCustomValues.Visible = False
                    ComboCondition.Visible = False
                    m_bDontUpdate = False

                ElseIf e.ColumnIndex = 2 Then
                    'Show ComboCustomValues
                    Dim strTitle As String
                    m_bDontUpdate = True
                    ' The values offered depend on the title in column 1 of the same row, so the
                    ' value list is reloaded on every entry into a value cell.
                    strTitle = GridSearch.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value

                    populateComboItems(strTitle, ComboCustomValues)

                    ComboCustomValues.BringToFront()
                    ComboCustomValues.Left = GridSearch.Left + rRect.Left
                    ComboCustomValues.Top = GridSearch.Top + rRect.Top
                    ComboCustomValues.Width = rRect.Width
                    If Not GridSearch.Rows(e.RowIndex).Cells(2).Value Is Nothing Then
                        ComboCustomValues.Text = GridSearch.Rows(e.RowIndex).Cells(2).Value
                    Else
                        ComboCustomValues.Text = ""
                    End If

                    ComboCustomValues.DropDownWidth = ComboCustomValues.Width * 1.5
                    ComboCustomValues.Visible = True
                    ComboCustomTitles.Visible = False
                    ComboCondition.Visible = False
                    m_bDontUpdate = False
                End If
            End If

        Catch ex As Exception
            ' On any failure while placing a combo, all three are hidden so none is left over the
            ' wrong cell.
            ComboCustomValues.Visible = False
            ComboCustomTitles.Visible = False
            ComboCondition.Visible = False
        End Try
    End Sub

    Private Sub GridSearch_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridSearch.CellEndEdit
    End Sub

    ''' <summary>
    ''' Positions come from cell rectangles, which a resize invalidates, so the combos are hidden
    ''' until the next CellEnter.
    ''' </summary>
    Private Sub GridSearch_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridSearch.Resize
        ComboCustomValues.Visible = False
        ComboCustomTitles.Visible = False
        ComboCondition.Visible = False
    End Sub

    ''' <summary>
    ''' The first item is always the "new custom" entry. Titles.dat is tab-delimited and only the
    ''' first field, trimmed, of each line not starting with "#" becomes a title. Returns True only
    ''' when the file was read; a missing file leaves the function's default False and just the one
    ''' entry.
    ''' </summary>
    Private Function populateGridComboWithCustomNames(ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        Dim strP As String
        Dim strS As StreamReader
        Dim strR As String
        Dim cSeparator() As Char
        Dim arrS() As String

        cCombo.Items.Clear()
        cCombo.Items.Add(My.Resources.SN_NEWCUSTOM)

        strP = GetPrefsFolder() + "\Customs\Titles.dat"
        If My.Computer.FileSystem.FileExists(strP) = True Then
            Try
                strS = New StreamReader(strP, System.Text.Encoding.Default)
                ReDim cSeparator(0)
                cSeparator(0) = Chr(9)

                Do
                    strR = strS.ReadLine
                    If Not strR Is Nothing Then
                        If strR.StartsWith("#") = False Then
                            arrS = strR.Split(cSeparator, StringSplitOptions.None)
                            cCombo.Items.Add(arrS(0).Trim)
                        End If
                    End If
                Loop Until strR Is Nothing
                strS.Close()


                populateGridComboWithCustomNames = True

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads the value list file named after the title, adding each line not starting with "#",
    ''' trimmed. The list and text are cleared first, so a missing file or a read error leaves an
    ''' empty combo.
    ''' </summary>
    Private Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As System.Windows.Forms.ComboBox)
        Dim strP As String
        Dim strS As StreamReader
        Dim strR As String

        strP = GetPrefsFolder() + "\Customs\" & strTitle & ".dat"
        cCombo.Items.Clear()
        cCombo.Text = ""
        If My.Computer.FileSystem.FileExists(strP) = True Then
            Try
                strS = New StreamReader(strP, System.Text.Encoding.Default)
                Do
                    strR = strS.ReadLine
                    If Not strR Is Nothing Then
                        If strR.StartsWith("#") = False Then
                            cCombo.Items.Add(strR.Trim)
                        End If
                    End If
                Loop Until strR Is Nothing
                strS.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each line not starting with "#" is id;name;... and becomes a SettingInfo built from the name
    ''' and Val of the id. A line with fewer than two fields throws; the Catch closes the reader and
    ''' reports it, keeping the entries already added.
    ''' </summary>
    Private Function populateSearchCombo(ByVal cCombo As System.Windows.Forms.ToolStripComboBox) As Boolean
        Dim strP As String
        Dim strS As StreamReader = Nothing
        Dim strR As String
        Dim cSeparator() As Char
        Dim arrS() As String

        cCombo.Items.Clear()

        strP = GetPrefsFolder() + "\SearchCustomConditions.dat"
        If My.Computer.FileSystem.FileExists(strP) = True Then
            Try
                strS = New StreamReader(strP, System.Text.Encoding.Default)
                ReDim cSeparator(0)
                cSeparator(0) = ";"

                Do
                    strR = strS.ReadLine
                    If Not strR Is Nothing Then
                        If strR.StartsWith("#") = False Then
                            arrS = strR.Split(cSeparator, StringSplitOptions.None)
                            cCombo.Items.Add(New SettingInfo(arrS(1), Val(arrS(0))))
                        End If
                    End If
                Loop Until strR Is Nothing
                strS.Close()

            Catch ex As Exception
                If Not strS Is Nothing Then
                    strS.Close()
                End If
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Appends to the settings file when it exists, otherwise creates it (the bOk append flag).
    ''' </summary>
    Private Function SaveSearchSettings(ByVal strName As String) As Boolean
        Dim strP As String
        Dim bE As Boolean
        Dim bOk As Boolean
        Dim strS As StreamWriter = Nothing
        Dim iID As Integer
        Dim cItem As SettingInfo
        Dim strStringSetting As String

        strP = GetPrefsFolder() + "\SearchCustomConditions.dat"
        bE = My.Computer.FileSystem.FileExists(strP)
        If bE = True Then
            bOk = True
        Else
            bOk = False
        End If

        Try
            strS = New StreamWriter(strP, bOk, System.Text.Encoding.Default)
            ' The new ID is the last listed entry's ID plus one, e.g. 3 gives 4; an empty list
            ' starts at 1. This matches file order because populateSearchCombo adds lines in order
            ' and saves append.
            If ComboSavedSearch.Items.Count > 0 Then
                cItem = ComboSavedSearch.Items(ComboSavedSearch.Items.Count - 1)
                iID = cItem.ID
                iID = iID + 1
            Else
                iID = 1
            End If
            strStringSetting = ""
            ' Str puts a leading space before a positive number (" 4"); Val ignores it when the
            ' line is read back.
            strStringSetting = Str(iID) & ";" & strName & ";"
            For ii As Integer = 0 To GridSearch.Rows.Count - 1
                ' Each row adds tag;title;value;, e.g. "0;Size;M;", so a two-row search gives the
                ' id;name;triple;triple; layout that tsApplySettingSearch parses.
                strStringSetting = strStringSetting & Val(GridSearch.Rows(ii).Cells(0).Tag) & ";" & GridSearch.Rows(ii).Cells(1).Value & ";" & GridSearch.Rows(ii).Cells(2).Value & ";"
            Next

            strS.WriteLine(strStringSetting)
            strS.Flush()
            strS.Close()
            SaveSearchSettings = True

        Catch ex As Exception
            SaveSearchSettings = False
            If Not strS Is Nothing Then
                strS.Close()
            End If
            MessageBox.Show(ex.ToString, "LorraRia - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Copies every line except the one with the given ID into a .new file, then renames .dat to
    ''' .bak and .new to .dat. Lines starting with "#" give Val 0, never equal to the positive IDs
    ''' callers pass, so they are kept.
    ''' </summary>
    Private Function DeleteSearchSettings(ByVal iID As Integer) As Boolean
        Dim strOld As String
        Dim strNew As String
        Dim strBak As String
        Dim cSeparator() As Char
        Dim arrS() As String
        Dim strR As String
        Dim strS As StreamReader
        Dim strW As StreamWriter

        strOld = GetPrefsFolder() + "\SearchCustomConditions.dat"
        strNew = GetPrefsFolder() + "\SearchCustomConditions.new"
        strBak = GetPrefsFolder() + "\SearchCustomConditions.bak"

        ' Old .new and .bak files are removed first so the writer starts empty and the renames
        ' below have no name to collide with.
        If My.Computer.FileSystem.FileExists(strNew) = True Then
            My.Computer.FileSystem.DeleteFile(strNew)
        End If
        If My.Computer.FileSystem.FileExists(strBak) = True Then
            My.Computer.FileSystem.DeleteFile(strBak)
        End If

        strW = New StreamWriter(strNew, False, System.Text.Encoding.Default)
        Try
            strS = New StreamReader(strOld, System.Text.Encoding.Default)
            ReDim cSeparator(0)
            cSeparator(0) = ";"

            Do
                strR = strS.ReadLine
                If Not strR Is Nothing Then
                    arrS = strR.Split(cSeparator, StringSplitOptions.None)
                    If Not Val(arrS(0)) = iID Then
                        strW.WriteLine(strR)
                    End If
                End If
            Loop Until strR Is Nothing

            strS.Close()
            strW.Close()

            ' RenameFile takes only the new file name, not a path, so both files stay in the
            ' preferences folder.
            My.Computer.FileSystem.RenameFile(strOld, "SearchCustomConditions.bak")
            My.Computer.FileSystem.RenameFile(strNew, "SearchCustomConditions.dat")

            DeleteSearchSettings = True

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            DeleteSearchSettings = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole first line whose leading field has the given ID, or "" when the file is
    ''' missing, no line matches or reading fails.
    ''' </summary>
    Private Function GetSearchSettings(ByVal iID As Integer) As String
        Dim strP As String
        Dim strRet As String
        Dim strS As StreamReader
        Dim strR As String
        Dim cSeparator() As Char
        Dim arrS() As String

        strRet = ""
        strP = GetPrefsFolder() + "\SearchCustomConditions.dat"
        If My.Computer.FileSystem.FileExists(strP) = True Then
            Try
                strS = New StreamReader(strP, System.Text.Encoding.Default)
                ReDim cSeparator(0)
                cSeparator(0) = ";"

                Do
                    strR = strS.ReadLine
                    If Not strR Is Nothing Then
                        If strR.StartsWith("#") = False Then
                            arrS = strR.Split(cSeparator, StringSplitOptions.None)
                            If Val(arrS(0)) = iID Then
                                strRet = strR
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strR Is Nothing
                strS.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LorraRia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        GetSearchSettings = strRet
    End Function

    ''' <summary>
    ''' Clears the previous result, commits any open grid edit, and requires a property name in
    ''' every row before searching. Top-level elements come from the scene's
    ''' GetFirstChild/GetNextChild pair, and DoSearch descends into assemblies from there.
    ''' </summary>
    Private Sub StartSearch()
        Dim cElem As ICApiIronCAD.IZElement

        m_iFoundList = Nothing
        GridSearch.EndEdit()

        For ii As Integer = 0 To GridSearch.Rows.Count - 1
            If GridSearch.Rows(ii).Cells(1).Value Is Nothing Then
                StatusLabel.Text = My.Resources.SN_EMPTYFIELD
                Exit Sub
            End If
        Next

        StatusLabel.Text = ""
        cElem = m_cIZSceneDoc.GetFirstChild
        Do Until cElem Is Nothing
            DoSearch(cElem)
            cElem = m_cIZSceneDoc.GetNextChild
        Loop

        If m_iFoundList Is Nothing Then
            StatusLabel.Text = My.Resources.SN_ELEMENTSNOTFOUND
        Else
            StatusLabel.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Assemblies, parts, facet parts and folded sheet-metal parts are tested against the
    ''' conditions; unfolded sheet-metal parts and other types are not. Children of every assembly
    ''' are searched whether or not the assembly itself matched.
    ''' </summary>
    Private Sub DoSearch(ByVal cIZelem As ICApiIronCAD.IZElement)
        Dim cIZAsm As ICApiIronCAD.IZAssembly
        Dim cIZSceneElem As ICApiIronCAD.IZSceneElement
        Dim cIZPart As ICApiIronCAD.IZPart
        Dim cIZSmtPart As ICApiIronCAD.IZSheetMetalPart
        Dim isSearchable As Boolean
        Dim bSearchOk As Boolean

        If cIZelem Is Nothing Then Exit Sub

        If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            cIZAsm = cIZelem
            isSearchable = True
        ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then
            cIZPart = cIZelem
            isSearchable = True
        ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
            cIZPart = cIZelem
            isSearchable = True
        ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            cIZSmtPart = cIZelem
            If cIZSmtPart.IsFolded = False Then
                isSearchable = False
            Else
                cIZPart = cIZelem
                isSearchable = True
            End If
        Else
            isSearchable = False
        End If

        If isSearchable = True Then
            bSearchOk = True

            'Check data list
            For ii As Integer = 0 To GridSearch.Rows.Count - 1
                ' Rows are combined strictly left to right with no precedence. Example: rows A, B
                ' (AND), C (OR) give ((True And A) And B) Or C, so C alone is enough. The first
                ' row's tag is 0, so the result starts from True And A.
                If Val(GridSearch.Rows(ii).Cells(0).Tag) = 0 Then
                    bSearchOk = bSearchOk And verifyCustomDataCriterion(cIZelem, ii)
                Else
                    bSearchOk = bSearchOk Or verifyCustomDataCriterion(cIZelem, ii)
                End If
            Next

            If bSearchOk = True Then
                'Found element
                cIZSceneElem = cIZelem

                ' The array grows by one per match: Nothing becomes one slot, length n becomes n +
                ' 1 with the new ID in the last slot.
                If m_iFoundList Is Nothing Then
                    ReDim Preserve m_iFoundList(0)
                    m_iFoundList(0) = cIZelem.Id
                Else
                    ReDim Preserve m_iFoundList(m_iFoundList.Length)
                    m_iFoundList(m_iFoundList.Length - 1) = cIZelem.Id
                End If
            End If
        End If

        ' Recursion follows only assemblies, using the assembly's own child iteration.
        If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cSubElem As ICApiIronCAD.IZElement
            cSubElem = cIZelem.GetFirstChild
            Do Until cSubElem Is Nothing
                DoSearch(cSubElem)
                cSubElem = cIZelem.GetNextChild
            Loop
        End If
    End Sub

    ''' <summary>
    ''' A row matches when some custom property's name starts with the row's name, ignoring case,
    ''' and its value starts with the row's value, also ignoring case. An empty value or "*" matches
    ''' any value of such a property. Example: "size" with "m" matches Size Code = Medium. The first
    ''' matching property ends the loop; an element with no property manager never matches.
    ''' </summary>
    Private Function verifyCustomDataCriterion(ByVal cIZelm As ICApiIronCAD.IZElement, ByVal iRow As Integer) As Boolean
        Dim strCustom As String
        Dim strValue As String
        Dim cIZcpm As ICApiIronCAD.IZCustomPropMgr
        verifyCustomDataCriterion = False
        strCustom = GridSearch.Rows(iRow).Cells(1).Value
        strValue = GridSearch.Rows(iRow).Cells(2).Value
        cIZcpm = cIZelm.CustomPropMgr(True)
        If Not cIZcpm Is Nothing Then
            For jj As Integer = 0 To cIZcpm.Count - 1
                Dim strT As String
                Dim strV As String
                strT = ""
                strV = ""
                cIZcpm.GetAt(jj, strT, strV)
                strCustom = strCustom.ToLower
                strT = strT.ToLower
                ' A name match whose value does not match keeps the loop going, so a later
                ' property with a similar name can still satisfy the row.
                If strT.StartsWith(strCustom) Then

                    If strValue <> "" Then
                        If strValue = "*" Then
                            verifyCustomDataCriterion = True
                            Exit For
                        Else
                            strValue = strValue.ToLower
                            strV = strV.ToLower
                            If strV.StartsWith(strValue) Then
                                verifyCustomDataCriterion = True
                                Exit For
                            End If
                        End If
                    Else
                        verifyCustomDataCriterion = True
                        Exit For
                    End If
                End If
            Next
        End If
    End Function
End Class
