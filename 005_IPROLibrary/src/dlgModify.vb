''' <summary>
''' Dialog that lets the user choose a library key, up to three sub-keys and some editable values
''' from a data table, then applies them to every element in the active selection. The caller must
''' set IPROActions and ActiveSelection before the form loads, because Load reads from the actions
''' object at once. Load reads the table into GridData, lists its first column in ComboKey and
''' selects the element's key. Selecting a key fills the sub-key combos and then GridParams, and
''' values read from the shape are written over that grid. Apply and OK call ModifySelectedElements,
''' which sorts each selected item into a library element or an active part. For library elements it
''' reloads GridData, ComboKey and GridParams from that element's own data, so Apply reloads them
''' for the dialog's own element afterwards.
''' </summary>
Public Class dlgModify

#Region "Declaration Area"

    ''' <summary>
    ''' Actions object for the element the dialog was opened on. It supplies the data directory and
    ''' file, the unit of measure, the current key codes, the shape and the application object. It
    ''' is only read here; each library element in the selection gets its own actions object.
    ''' </summary>
    Private m_cLibActions As IPROLibraryActions
    ''' <summary>
    ''' Late-bound selection collection. The code reads Count and item(i) for i from 1 to Count, and
    ''' each item exposes instanceshape.
    ''' </summary>
    Private m_objTActiveSelection As Object
    ''' <summary>
    ''' Key of the dialog's element, set on Load and again after each Apply.
    ''' ModifyIPROLibraryElement compares an element's key against it to decide whether to run the X
    ''' lookup.
    ''' </summary>
    Private m_strPreviousKey As String
    ''' <summary>
    ''' Copy of the GridParams cell values, one two-element array (name, value) per row, taken at
    ''' the start of ModifySelectedElements.
    ''' </summary>
    Private m_lstUserGridRows As ArrayList
    ''' <summary>
    ''' Compared by exact string equality with the class-ID variable of a shape's first add-on
    ''' component in IsIPROActivePart.
    ''' </summary>
    Const CLASS_PROACTIVEPART_ID As String = "{FA748AB7-1C1B-4F4A-B29B-7779DD4C786A}"
#End Region

#Region "Constructor/Destructor"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

#Region "Property Area"
    ''' <summary>
    ''' Write-only. Load and every grid method dereference this object without a null check, so it
    ''' must be set before the form is shown.
    ''' </summary>
    Public WriteOnly Property IPROActions() As IPROLibraryActions
        Set(ByVal value As IPROLibraryActions)
            m_cLibActions = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. ModifySelectedElements reads Count and item(i) through late binding, so any
    ''' object offering those members is accepted.
    ''' </summary>
    Public WriteOnly Property ActiveSelection() As Object
        Set(ByVal value As Object)
            m_objTActiveSelection = value
        End Set
    End Property

#End Region

#Region "Form Events"

    Private Sub dlgModify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetSetting returns the stored string, or the current position when nothing is stored,
        ' and Val turns it into a number. A stored value that is not numeric becomes 0.
        Me.Top = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROLibrary", "Dialog", "Left", Me.Left))
        ' The stored position is clamped to the primary screen's bounds. For example, Left 3000 on
        ' a 1920-wide screen becomes 960, and a value below the bounds' X or Y snaps to that edge.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If
        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If


        ' The parameter grid needs its two columns before the key selection below fills it.
        initGridParams()

        ' Remembered here so that the first Apply or OK compares selected elements against the key
        ' the dialog opened on.
        m_strPreviousKey = m_cLibActions.KeyCode
        Dim strLibraryPath As String = m_cLibActions.NormativeDir
        Dim strLibName = Utils.GetLibraryFolder()
        If Not strLibName.EndsWith("\") Then
            strLibName = strLibName + "\"
        End If

        GridData.Rows.Clear()
        ' The file path is NormativeDir, then "\", then FileData. If populateGridData returns
        ' False, nothing below runs and the combos and parameter grid stay empty.
        If DataUtils.populateGridData(strLibraryPath + "\" + m_cLibActions.FileData, GridData, m_cLibActions.UnitOfMeasure) Then
            ' The key column is the first column: its header becomes the label, and its cells
            ' become the ComboKey items.
            lblKey.Text = GridData.Columns(0).Name
            populateComboKey()

            Dim strKey = m_cLibActions.KeyCode
            If ComboKey.Items.Count > 0 Then
                If strKey <> "" Then
                    ' FindString matches the first item that starts with the text, ignoring case.
                    ' With items "100" and "10" in that order, key "10" selects "100". If nothing
                    ' matches, the first item is used.
                    Dim intIndex = ComboKey.FindString(strKey)
                    If intIndex >= 0 Then
                        ' Changing the selection raises ComboKey_SelectedIndexChanged, which
                        ' builds the sub-key combos and GridParams for this key.
                        ComboKey.SelectedIndex = intIndex
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If
            ' The sub-key combos are set from the element's stored sub-keys before the shape's
            ' live parameter values are written over the grid.
            UpdateDialogItems()
            updateDialogGridByShapeParameters(m_cLibActions.Shape)
        End If
    End Sub

    ''' <summary>
    ''' After modifying the selection, the grids and combos are reloaded for the dialog's own
    ''' element. ModifyIPROLibraryElement may have filled them with another element's data.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ModifySelectedElements()

        Dim strLibraryPath As String = m_cLibActions.NormativeDir
        Dim strLibName = Utils.GetLibraryFolder()
        If Not strLibName.EndsWith("\") Then
            strLibName = strLibName + "\"
        End If

        GridData.Rows.Clear()

        ' The element is re-read after modification, and its new key becomes the reference for the
        ' next Apply's X lookup.
        m_cLibActions.UpdateData()
        m_strPreviousKey = m_cLibActions.KeyCode

        If DataUtils.populateGridData(strLibraryPath + "\" + m_cLibActions.FileData, GridData, m_cLibActions.UnitOfMeasure) Then
            ' Unlike Load, UpdateDialogItems is not called here. The sub-key combos are restored
            ' by ComboKey_SelectedIndexChanged from whatever they held before the reload.
            initGridParams()

            lblKey.Text = GridData.Columns(0).Name
            populateComboKey()

            Dim strKey = m_cLibActions.KeyCode
            If ComboKey.Items.Count > 0 Then
                If strKey <> "" Then
                    Dim intIndex = ComboKey.FindString(strKey)
                    If intIndex >= 0 Then
                        ComboKey.SelectedIndex = intIndex
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If
            updateDialogGridByShapeParameters(m_cLibActions.Shape)
        End If
    End Sub

    ''' <summary>
    ''' Applies to the selection and closes without reloading the grids.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ModifySelectedElements()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without touching the selection; changes already made by Apply remain.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The selection is a 1-based collection. An exception from one part is shown to the user and
    ''' the loop goes on with the next part.
    ''' </summary>
    Private Sub ModifySelectedElements()
        Try

            ' Read once before the loop, because each library element reloads ComboKey and may
            ' move its selection.
            Dim strSelKey As String = ComboKey.SelectedItem
            ' The grid rows as the user left them, for active parts handled after a library element.
            m_lstUserGridRows = New ArrayList
            For Each objRow As DataGridViewRow In GridParams.Rows
                ' Cell values are copied rather than row objects, because library elements clear
                ' and rebuild GridParams during the loop.
                m_lstUserGridRows.Add(New Object() {objRow.Cells(0).Value, objRow.Cells(1).Value})
            Next
            Dim objTShape As Object
            ' When the selection is empty the loop does nothing and no message appears.
            For i As Integer = 1 To m_objTActiveSelection.Count Step 1
                Try
                    Dim item As Object = m_objTActiveSelection.item(i)
                    ' The shape is only used for the type test; the handlers receive the selection
                    ' item itself.
                    objTShape = item.instanceshape
                    ' The library test runs first, so a shape that passes both tests is treated as
                    ' a library element. A shape that passes neither is skipped silently.
                    If IsIPROLibraryElement(objTShape) Then
                        ModifyIPROLibraryElement(item, strSelKey)
                    ElseIf IsIPROActivePart(objTShape) Then
                        ModifyIPROActivePartElement(item, strSelKey)
                    End If
                Catch exItem As Exception
                    MsgBox(exItem.Message, MsgBoxStyle.Exclamation)
                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' objTShape here is the selection item, not its shape. A new actions object is built from the
    ''' item's element and shape, and GridData is reloaded from that element's own data file. A key
    ''' is chosen, GridParams is built and the shape's values are laid over it. The grid is then
    ''' applied to the shape, and BOM information is written. If the data file does not load, the
    ''' element is left unchanged and no message is shown.
    ''' </summary>
    Private Sub ModifyIPROLibraryElement(ByVal objTShape As Object, ByVal strSelKey As String)
        Dim oBaseApp As interop.ICApiIronCAD.IZBaseApp = m_cLibActions.ICBaseApp




        ' Converts the selection item into an element of the active document for the actions
        ' object's constructor.
        Dim oIZEl As interop.ICApiIronCAD.IZElement = Utils.XFormTShapeToIZElement(oBaseApp.ActiveDoc, objTShape)
        Dim oIRShape As Object = objTShape.instanceshape

        ' m_cLibActions stays untouched; all reads and writes for this element go through
        ' libAction.
        Dim libAction As IPROLibraryActions = New IPROLibraryActions(oIZEl, oIRShape)


        Dim strLibraryPath As String = libAction.NormativeDir
        Dim strLibName = Utils.GetLibraryFolder()
        If Not strLibName.EndsWith("\") Then
            strLibName = strLibName + "\"
        End If

        GridData.Rows.Clear()
        If DataUtils.populateGridData(strLibraryPath + "\" + libAction.FileData, GridData, libAction.UnitOfMeasure) Then
            initGridParams()

            lblKey.Text = GridData.Columns(0).Name
            populateComboKey()

            Dim strKey = strSelKey
            ' Keys that contain x or X get another lookup when the element's key does not start
            ' with the key the dialog opened on. Pick the item whose part after the first X has
            ' the same numeric value as the chosen key. For example, a chosen key "25" selects
            ' "10x25" from "10x20", "10x25". An item without an X is skipped.
            If libAction.KeyCode.Contains("x") Or libAction.KeyCode.Contains("X") Then
                ' This is a prefix test. For example, element key "10x20" with previous key "10"
                ' skips the lookup, while "12x20" runs it.
                If Not libAction.KeyCode.StartsWith(m_strPreviousKey) Then
                    For zk As Integer = 0 To ComboKey.Items.Count - 1
                        Dim strCodeParticular As String = ComboKey.Items(zk).ToString.Replace("x", "X")

                        Dim strSplCombo As String() = strCodeParticular.Split("X"c)

                        ' Val reads the leading number, so "25.0" and "25" compare equal. Items
                        ' are uppercased on x first, so "10x25" splits into "10" and "25".
                        If strSplCombo.Length > 1 AndAlso Val(strSplCombo(1)) = Val(strSelKey) Then
                            strKey = ComboKey.Items(zk).ToString
                            Exit For
                        End If
                    Next
                End If
            End If


            If ComboKey.Items.Count > 0 Then
                ' The test is on the chosen key, not the looked-up one. An empty chosen key
                ' selects the first item.
                If strSelKey <> "" Then
                    Dim intIndex = ComboKey.FindString(strKey)
                    If intIndex >= 0 Then
                        ComboKey.SelectedIndex = intIndex
                    Else
                        ComboKey.SelectedIndex = 0
                    End If
                Else
                    ComboKey.SelectedIndex = 0
                End If
            End If



            ' The first pass fills the grid from the table row. The shape's values are then
            ' written into rows whose name matches a shape parameter.
            PopulateGridParams()
            updateDialogGridByShapeParameters(oIRShape)


            ' The second pass puts table values back into fixed rows. Editable rows keep the
            ' shape's value, because PopulateGridParams only refills an editable cell whose value
            ' reads as 0. The user's earlier grid edits are not used for library elements.
            PopulateGridParams()

            Dim zParamsArray As ArrayList = New ArrayList
            ParamUtils.GetParamsInShape(oIRShape, zParamsArray, True)


            ' Sub-keys are taken from Text, so a value typed into an editable combo is stored even
            ' if it matches no list item.
            libAction.KeyCode = ComboKey.SelectedItem
            libAction.SubKeyCode1 = ComboSubKey1.Text
            libAction.SubKeyCode2 = ComboSubKey2.Text
            libAction.SubKeyCode3 = ComboSubKey3.Text

            libAction.ApplyParameterUsingGrid(GridParams, zParamsArray)
            libAction.SetBOMInformations(False)

            zParamsArray.Clear()
            oIRShape.update()
        End If


    End Sub


    ''' <summary>
    ''' GridParams is refilled from the snapshot, and only the shape's "D" parameter is written from
    ''' it. The result is therefore the same whether or not library elements were handled earlier in
    ''' the loop.
    ''' </summary>
    Private Sub ModifyIPROActivePartElement(ByVal objTShape As Object, ByVal strSelKey As String)
        Dim oIRShape As Object = objTShape.instanceshape

        ' The grid is set back to the rows the user left, since library elements reload it.
        GridParams.Rows.Clear()
        For Each objRow As Object() In m_lstUserGridRows
            GridParams.Rows.Add(objRow)
        Next

        ' The Boolean result is ignored; a shape without a matching "D" row is left as it was.
        updateIPROActiveParametersUsingGrid(oIRShape)

    End Sub

#End Region

#Region "Combo Events"

    ''' <summary>
    ''' The sub-key selections are read before populateComboSubKey clears the combos, then matched
    ''' by prefix in the rebuilt lists. For example, a previous "20.0" among new items "10.0",
    ''' "20.0", "30.0" selects index 1. An unmatched value falls back to the first item. With no
    ''' previous value, a list-style combo selects its first item and an editable one gets that item
    ''' as text.
    ''' </summary>
    Private Sub ComboKey_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboKey.SelectedIndexChanged
        Dim strSubKey1 As String = ""
        Dim strSubKey2 As String = ""
        Dim strSubKey3 As String = ""

        If ComboSubKey1.SelectedItem IsNot Nothing Then
            strSubKey1 = ComboSubKey1.SelectedItem
        End If
        If ComboSubKey2.SelectedItem IsNot Nothing Then
            strSubKey2 = ComboSubKey2.SelectedItem
        End If
        If ComboSubKey3.SelectedItem IsNot Nothing Then
            strSubKey3 = ComboSubKey3.SelectedItem
        End If

        ' Restoring only runs when at least one sub-key item was added. PopulateGridParams below
        ' runs in either case.
        If populateComboSubKey() Then

            If strSubKey1 <> "" Then
                Dim intIndex = ComboSubKey1.FindString(strSubKey1)
                If intIndex >= 0 Then
                    ComboSubKey1.SelectedIndex = intIndex
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If
                End If
            Else
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey1.Items.Count > 0 Then
                        ComboSubKey1.Text = ComboSubKey1.Items(0)
                    End If
                End If
            End If

            If strSubKey2 <> "" Then
                Dim intIndex = ComboSubKey2.FindString(strSubKey2)
                If intIndex >= 0 Then
                    ComboSubKey2.SelectedIndex = intIndex
                Else
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If
                End If
            Else
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey2.Items.Count > 0 Then
                        ComboSubKey2.Text = ComboSubKey2.Items(0)
                    End If
                End If

            End If
            If strSubKey3 <> "" Then
                Dim intIndex = ComboSubKey3.FindString(strSubKey3)
                If intIndex >= 0 Then
                    ComboSubKey3.SelectedIndex = intIndex
                Else
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If
                End If
            Else
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.SelectedIndex = 0
                    End If
                Else
                    If ComboSubKey3.Items.Count > 0 Then
                        ComboSubKey3.Text = ComboSubKey3.Items(0)
                    End If
                End If

            End If
        End If

        ' Runs whether or not there are sub-keys, so the fixed and editable values of the new key
        ' always reach the grid.
        PopulateGridParams()
    End Sub

    ''' <summary>
    ''' List-style combos copy their selected item into Text, because PopulateGridParams reads Text.
    ''' Editable combos are handled in Validating instead, so their grid row updates when focus
    ''' leaves. Exceptions are ignored.
    ''' </summary>
    Private Sub ComboSubKeys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSubKey1.SelectedIndexChanged, ComboSubKey2.SelectedIndexChanged, ComboSubKey3.SelectedIndexChanged
        Try
            Dim objCBox As ComboBox = CType(sender, ComboBox)
            If objCBox.DropDownStyle = ComboBoxStyle.DropDownList Then
                objCBox.Text = objCBox.SelectedItem
                PopulateGridParams()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For editable combos the typed text is pushed to SelectedItem and the grid is rebuilt, so a
    ''' typed sub-key reaches its row. e.Cancel is never set, so focus is never held.
    ''' </summary>
    Private Sub ComboSubKeys_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboSubKey1.Validating, ComboSubKey2.Validating, ComboSubKey3.Validating
        Try
            Dim objCBox As ComboBox = CType(sender, ComboBox)
            If objCBox.DropDownStyle = ComboBoxStyle.DropDown Then
                objCBox.SelectedItem = objCBox.Text
                PopulateGridParams()
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Combo and Grid Methods"
    ''' <summary>
    ''' Clears every row and sets two fill-width columns named from resources, with the first one
    ''' shaded. Both columns are set read-only at column level. Called before each reload so no
    ''' values from the previous data remain.
    ''' </summary>
    Private Sub initGridParams()
        With GridParams
            .ColumnCount = 2
            .Rows.Clear()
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
    End Sub

    ''' <summary>
    ''' Adds one item per GridData row, in row order, including any duplicate keys.
    ''' </summary>
    Private Sub populateComboKey()
        ComboKey.Items.Clear()
        For i As Integer = 0 To GridData.Rows.Count - 1
            ComboKey.Items.Add(GridData.Rows(i).Cells(0).Value)
        Next
    End Sub

    ''' <summary>
    ''' Finds the first row whose key cell equals the selected key and scans all its columns left to
    ''' right. Each cell whose text starts with "[" is a sub-key list: the brackets are removed, the
    ''' rest is split on ";", each entry is trimmed, and ".0" is added when there is no dot. For
    ''' example, "[10; 12.5;20]" gives "10.0", "12.5", "20.0". The nth such column feeds ComboSubKey
    ''' n; a fourth or later one is counted but unused. Returns True when any item was added.
    ''' </summary>
    Private Function populateComboSubKey() As Boolean
        populateComboSubKey = False

        ComboSubKey1.Items.Clear()
        ComboSubKey2.Items.Clear()
        ComboSubKey3.Items.Clear()

        Dim strKey As String = ComboKey.SelectedItem
        ' When the key is empty or not found, the items are cleared, but label text and visibility
        ' are left as they were.
        If strKey <> "" Then
            Dim intIndex = -1
            For i As Integer = 0 To GridData.Rows.Count - 1
                If GridData.Rows(i).Cells(0).Value = strKey Then
                    intIndex = i
                    Exit For
                End If
            Next
            If intIndex >= 0 Then
                Dim intSubKeys As Integer = 1
                Dim delimeter As Char() = {";"c}
                For j As Integer = 0 To GridData.Columns.Count - 1
                    ' Convert.ToString turns Nothing into an empty string, so empty cells are
                    ' skipped without error.
                    If Convert.ToString(GridData.Rows(intIndex).Cells(j).Value).StartsWith("[") Then
                        Dim strSubKey As String = GridData.Rows(intIndex).Cells(j).Value
                        strSubKey = strSubKey.Replace("[", "")
                        strSubKey = strSubKey.Replace("]", "")
                        Dim strSplitted As String() = strSubKey.Split(delimeter, StringSplitOptions.None)
                        Select Case intSubKeys
                            Case 1
                                lblSubKey1.Text = GridData.Columns(j).Name
                                For i As Integer = 0 To strSplitted.Length - 1
                                    Dim strTempo As String = strSplitted(i).Trim
                                    ' An empty list "[]" still yields one entry, which becomes
                                    ' ".0".
                                    If Not strTempo.Contains(".") Then
                                        strTempo = strTempo + ".0"
                                    End If
                                    ComboSubKey1.Items.Add(strTempo)
                                    populateComboSubKey = True
                                Next
                                ' A column tagged "@" makes its combo editable; any other tag
                                ' makes it list-only.
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDown
                                Else

                                    ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                            Case 2
                                lblSubKey2.Text = GridData.Columns(j).Name
                                For i As Integer = 0 To strSplitted.Length - 1
                                    Dim strTempo As String = strSplitted(i).Trim
                                    If Not strTempo.Contains(".") Then
                                        strTempo = strTempo + ".0"
                                    End If
                                    ComboSubKey2.Items.Add(strTempo)
                                    populateComboSubKey = True
                                Next
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDown
                                Else

                                    ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                            Case 3
                                lblSubKey3.Text = GridData.Columns(j).Name
                                For i As Integer = 0 To strSplitted.Length - 1
                                    Dim strTempo As String = strSplitted(i).Trim
                                    If Not strTempo.Contains(".") Then
                                        strTempo = strTempo + ".0"
                                    End If
                                    ComboSubKey3.Items.Add(strTempo)
                                    populateComboSubKey = True
                                Next
                                If GridData.Columns(j).Tag = "@" Then
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDown
                                Else
                                    ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                        End Select

                        intSubKeys += 1
                    End If
                Next
                ' Visibility cascades: the second combo shows only when the first has items, and
                ' the third only when the second does.
                If ComboSubKey1.Items.Count = 0 Then
                    lblSubKey1.Visible = False
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False

                    ComboSubKey1.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    ComboSubKey1.Visible = False

                Else
                    lblSubKey1.Visible = True
                    ComboSubKey1.Visible = True
                    lblSubKey2.Visible = False
                    lblSubKey3.Visible = False
                    ComboSubKey2.Visible = False
                    ComboSubKey3.Visible = False
                    If ComboSubKey2.Items.Count > 0 Then
                        lblSubKey2.Visible = True
                        ComboSubKey2.Visible = True
                        If ComboSubKey3.Items.Count > 0 Then
                            lblSubKey3.Visible = True
                            ComboSubKey3.Visible = True
                        End If
                    End If
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Builds one grid row for each column tagged "" (fixed) or "@" (editable) of the selected
    ''' key's row; other tags are skipped. Rows are reused by position and added when missing. Rows
    ''' beyond the count written in this pass are left as they are. Cells starting with "[" take the
    ''' Text of the sub-key combo in the order those cells are met here.
    ''' </summary>
    Private Sub PopulateGridParams()
        With GridParams
            Dim strKey As String = ComboKey.SelectedItem
            Dim intIndex = -1
            For i As Integer = 0 To GridData.Rows.Count - 1
                If GridData.Rows(i).Cells(0).Value = strKey Then
                    intIndex = i
                    Exit For
                End If
            Next
            If intIndex >= 0 Then
                Dim intParams As Integer = 0
                Dim intSubKeys As String = 1
                For j As Integer = 0 To GridData.Columns.Count - 1
                    If GridData.Columns(j).Tag = "" Then
                        If intParams >= .Rows.Count Then
                            .Rows.Add(1)
                        End If
                        .Rows(intParams).Cells(0).Value = GridData.Columns(j).Name
                        Dim strTempo As String = GridData.Rows(intIndex).Cells(j).Value
                        ' When the cell is Nothing, the row index is not advanced, so the next
                        ' column's name overwrites that row.
                        If strTempo IsNot Nothing Then
                            If strTempo.StartsWith("[") Then
                                Select Case intSubKeys
                                    Case 1
                                        .Rows(intParams).Cells(1).Value = ComboSubKey1.Text
                                    Case 2
                                        .Rows(intParams).Cells(1).Value = ComboSubKey2.Text
                                    Case 3
                                        .Rows(intParams).Cells(1).Value = ComboSubKey3.Text
                                End Select
                                intSubKeys = intSubKeys + 1
                            Else
                                .Rows(intParams).Cells(1).Value = GridData.Rows(intIndex).Cells(j).Value
                            End If
                            ' Fixed values are shown as read-only cells.
                            .Rows(intParams).Cells(1).ReadOnly = True
                            intParams += 1
                        End If

                    ElseIf GridData.Columns(j).Tag = "@" Then
                        If intParams >= .Rows.Count Then
                            .Rows.Add(1)
                        End If
                        .Rows(intParams).Cells(0).Value = GridData.Columns(j).Name
                        Dim strTempo As String = GridData.Rows(intIndex).Cells(j).Value
                        If strTempo IsNot Nothing Then
                            If strTempo.StartsWith("[") Then
                                Select Case intSubKeys
                                    Case 1
                                        .Rows(intParams).Cells(1).Value = ComboSubKey1.Text
                                    Case 2
                                        .Rows(intParams).Cells(1).Value = ComboSubKey2.Text
                                    Case 3
                                        .Rows(intParams).Cells(1).Value = ComboSubKey3.Text
                                End Select
                                intSubKeys = intSubKeys + 1
                                .Rows(intParams).Cells(1).ReadOnly = True
                                intParams += 1
                            Else
                                If intParams >= .Rows.Count Then
                                    .Rows.Add(1)
                                End If
                                .Rows(intParams).Cells(0).Value = GridData.Columns(j).Name
                                ' An editable cell keeps an existing value unless Val reads it as
                                ' 0. A cell holding "150" stays; an empty or non-numeric cell
                                ' takes the table value.
                                If Val(.Rows(intParams).Cells(1).Value) = 0 Then
                                    .Rows(intParams).Cells(1).Value = GridData.Rows(intIndex).Cells(j).Value
                                End If
                                .Rows(intParams).Cells(1).ReadOnly = False
                                ' Editable cells are marked in bold.
                                .Rows(intParams).Cells(1).Style.Font = New Font(.Font, FontStyle.Bold)
                                intParams += 1
                            End If
                        End If
                    End If
                Next
                .Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Selects the element's key, then restores each stored sub-key. List-style combos are matched
    ''' by number after unit conversion; editable combos get the stored text as is. Any exception
    ''' stops the remaining steps silently.
    ''' </summary>
    Private Sub UpdateDialogItems()
        Try
            ComboKey.SelectedItem = m_cLibActions.KeyCode

            If m_cLibActions.SubKeyCode1 <> "" Then
                If ComboSubKey1.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey1.Items.Count > 0 Then
                        ' Val only accepts "." as the decimal separator, so "12,5" is changed to
                        ' "12.5" to give 12.5 instead of 12.
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode1.Replace(",", "."))

                        Dim zConv As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils
                        ' The stored sub-key is treated as millimetres and converted to the data
                        ' file's unit before matching.
                        dValue = zConv.ConvertUnits(m_cLibActions.Shape.page, dValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_cLibActions.UnitOfMeasure)
                        Dim intIndex = SynchCombo(ComboSubKey1, dValue)
                        If intIndex >= 0 Then
                            ComboSubKey1.SelectedIndex = intIndex
                        End If
                    End If
                Else
                    ComboSubKey1.Text = m_cLibActions.SubKeyCode1
                End If

            End If

            If m_cLibActions.SubKeyCode2 <> "" Then
                If ComboSubKey2.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey2.Items.Count > 0 Then
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode2.Replace(",", "."))

                        Dim zConv As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils
                        dValue = zConv.ConvertUnits(m_cLibActions.Shape.page, dValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_cLibActions.UnitOfMeasure)
                        Dim intIndex = SynchCombo(ComboSubKey2, dValue)
                        If intIndex >= 0 Then
                            ComboSubKey2.SelectedIndex = intIndex
                        End If
                    End If
                Else
                    ComboSubKey2.Text = m_cLibActions.SubKeyCode2
                End If
            End If

            If m_cLibActions.SubKeyCode3 <> "" Then
                If ComboSubKey3.DropDownStyle = ComboBoxStyle.DropDownList Then
                    If ComboSubKey3.Items.Count > 0 Then
                        Dim dValue As Double = Val(m_cLibActions.SubKeyCode3.Replace(",", "."))

                        Dim zConv As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils
                        dValue = zConv.ConvertUnits(m_cLibActions.Shape.page, dValue, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, m_cLibActions.UnitOfMeasure)
                        Dim intIndex = SynchCombo(ComboSubKey3, dValue)
                        If intIndex >= 0 Then
                            ComboSubKey3.SelectedIndex = intIndex
                        End If
                    End If
                Else
                    ComboSubKey3.Text = m_cLibActions.SubKeyCode3
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Compares Val of each item with the value, both rounded to 5 decimals; for example, "12.50"
    ''' matches 12.500000001. Returns the first match, or 0 when none matches. Callers' &gt;= 0
    ''' check therefore always passes, and an unmatched value selects the first item.
    ''' </summary>
    Private Function SynchCombo(ByVal cCombo As ComboBox, ByVal dValue As Double) As Integer
        For i As Integer = 0 To cCombo.Items.Count - 1
            If Math.Round(Val(cCombo.Items(i)), 5) = Math.Round(dValue, 5) Then
                Return i
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Collects the shape's parameter objects and writes each parameter's value, rounded to the
    ''' application's dialog precision, into the first grid row whose name cell equals the parameter
    ''' name exactly. For example, 12.34567 at precision 2 becomes 12.35. Parameters without a
    ''' matching row are ignored. Returns True if any row was written, and False if no parameters
    ''' could be read.
    ''' </summary>
    Private Function updateDialogGridByShapeParameters(ByVal objShape As Object) As Boolean
        Dim blReturn As Boolean = False

        ' ICBaseApp is used through the application-options interface to read the dialog
        ' precision.
        Dim ICOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cLibActions.ICBaseApp
        Dim decPrec As Integer = ICOptions.General.DialogPrecision

        Dim objParamList As ArrayList = New ArrayList
        If ParamUtils.GetParamsInShape(objShape, objParamList, True) Then

            Dim intCount As Integer = 0
            Dim intEmpCount As Integer = 0

            For i As Integer = 0 To objParamList.Count - 1
                Dim objParam As Object = objParamList(i)

                ' Positions run from 1 to NumberOfParameters. GetParameterAt maps each position to
                ' the index used for both name and value.
                For k As Integer = 1 To objParam.NumberOfParameters
                    Dim lIndice As Long = objParam.GetParameterAt(k)
                    Dim strParname As String = objParam.ParameterName(lIndice)

                    For kk As Integer = 0 To GridParams.Rows.Count - 1
                        If strParname = GridParams.Rows(kk).Cells(intCount).Value Then
                            Dim varValue As Object = objParam
                            GridParams.Rows(kk).Cells(intCount + 1).Value = Math.Round(varValue.Parametervalue(lIndice), decPrec)
                            intEmpCount += 1
                            blReturn = True
                            Exit For
                        End If
                    Next
                Next
            Next

        End If

        Return blReturn
    End Function

    ''' <summary>
    ''' Only a parameter named "D", in any case, is considered, but the grid lookup compares the
    ''' exact name. The first such parameter with a grid row gets Val of the row's value. The COM
    ''' object created from the ProgID shown then updates the shape, and the method returns at once.
    ''' A "D" parameter without a matching row lets the search continue through the remaining
    ''' parameter objects.
    ''' </summary>
    Private Function updateIPROActiveParametersUsingGrid(ByVal objShape As Object) As Boolean
        Dim blReturn As Boolean = False

        Dim ICOptions As interop.ICApiIronCAD.IZBaseAppOptions = m_cLibActions.ICBaseApp
        Dim decPrec As Integer = ICOptions.General.DialogPrecision

        Dim objParamList As ArrayList = New ArrayList
        If ParamUtils.GetParamsInShape(objShape, objParamList, True) Then
            Dim intCount As Integer = 0
            Dim intEmpCount As Integer = 0

            For i As Integer = 0 To objParamList.Count - 1
                Dim objParam As Object = objParamList(i)

                For k As Integer = 1 To objParam.NumberOfParameters
                    Dim lIndice As Long = objParam.GetParameterAt(k)
                    Dim strParname As String = objParam.ParameterName(lIndice)

                    If strParname.ToUpper = "D" Then
                        For kk As Integer = 0 To GridParams.Rows.Count - 1
                            If strParname = GridParams.Rows(kk).Cells(intCount).Value Then
                                ' Val turns empty or non-numeric grid text into 0.
                                objParam.Parametervalue(lIndice) = Val(GridParams.Rows(kk).Cells(intCount + 1).Value)
                                blReturn = True
                                Exit For
                            End If
                        Next

                        If blReturn Then
                            ' If the ProgID cannot be created, the exception reaches the per-item
                            ' handler in ModifySelectedElements and is shown to the user.
                            Dim zSamplePartUpdater As Object = CreateObject("NorveNix.IPROActivePart")
                            zSamplePartUpdater.UpdateParamsUsingKey(objShape)
                            Return blReturn
                        End If
                    End If
                Next
            Next

        End If

        Return blReturn

    End Function

    ''' <summary>
    ''' Only the first variable component is checked. Its name variable must equal "IPROLibrary"
    ''' exactly; a shape with no variable components returns False.
    ''' </summary>
    Private Function IsIPROLibraryElement(ByVal objShape As Object) As Boolean
        IsIPROLibraryElement = False
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim objComp As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If objComp.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "IPROLibrary" Then
                IsIPROLibraryElement = True
            Else
            End If
        Else
        End If

    End Function

    ''' <summary>
    ''' Only the first add-on component is checked; a shape with no add-on components returns False.
    ''' </summary>
    Private Function IsIPROActivePart(ByVal objShape As Object) As Boolean
        IsIPROActivePart = False
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).count > 0 Then

            Dim objComp As Object = objShape.Components(DordaTra.EyeShapeComponentTypes.triAddOn).Item(1)
            If objComp.Variable(DordaTra.EyeAddOnComponentVariables.triClassID).Value = CLASS_PROACTIVEPART_ID Then
                IsIPROActivePart = True
            Else
            End If
        Else
        End If

    End Function

#End Region


End Class
