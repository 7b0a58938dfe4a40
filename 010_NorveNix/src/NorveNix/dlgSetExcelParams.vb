' Lets the user map an IronCAD element's part number, description and expression-free parameters
' to Excel locations (folder, file, sheet, cell) and stores that mapping on the element. The
' IZElement property must be set before the form loads, because loading reads the element's
' parameters and its "IPROActivePart_DrivedFields" attribute set. Load builds the grid, fills in
' the field names, then overlays any saved mappings. Apply and OK write the complete rows back as
' attributes and add or remove an extension object, depending on whether any row is complete.
' Window position and size are read from the registry through GetSetting on load and written back
' only on OK.
Imports interop.ICApiIronCAD
Imports IPROMain

Namespace NorveNix
Public Class dlgSetExcelParams
    Dim m_cIZBaseApp As IZBaseApp
    Dim m_cIZElement As IZElement

    ''' <summary>
    ''' Caches the element's Application as well, which the Info button later passes to IPROLic.
    ''' </summary>
    Public WriteOnly Property IZElement() As IZElement
        Set(ByVal value As IZElement)
            m_cIZElement = value
            m_cIZBaseApp = m_cIZElement.Application
        End Set
    End Property

    Private Sub dlgSetExcelParams_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Column widths are recomputed only while the grid has a current cell.
        If GridExcelFields.CurrentCell Is Nothing Then Exit Sub
        ResizeExcelGridColumns()
    End Sub

    Public Sub New()

        setActiveLanguage()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub dlgSetExcelParams_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Val parses the stored string, and the form's current value is the default when the key
        ' is absent.
        Me.Top = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height))

        ' A position saved on a larger screen is pulled back on screen. For example, Left 3000 on
        ' a 1920-wide screen becomes 960, and negative coordinates snap to the screen origin.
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

        txtSearchFolders.Text = GetExcelSearchFolders()

        ' Order matters: the grid must have its columns before rows are added, and the field rows
        ' must exist before saved mappings can be matched to them by row.
        initExcelDataGrid()
        AddFieldsToGridExcel()
        LoadFieldDrivedByExcel()


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' Apply stores the mapping but keeps the dialog open and does not save the window
        ' geometry.
        SetExcelSearchFolders(txtSearchFolders.Text)

        SaveFieldDrivedByExcel()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        SetExcelSearchFolders(txtSearchFolders.Text)

        SaveFieldDrivedByExcel()

        SaveSettings()
        Close()

    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        Dim oIPROLic As New IPROLic(m_cIZBaseApp)
        oIPROLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        oIPROLic = Nothing
    End Sub

    Private Sub SaveSettings()

        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Top", Me.Top)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Left", Me.Left)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Width", Me.Width)
        SaveSetting("IronPROXT-PROActiveParts", "DialogSet", "Height", Me.Height)

    End Sub

    Private Sub initExcelDataGrid()

        With GridExcelFields
            .Columns.Clear()
            ' Column 0 holds the read-only field name; columns 1 to 4 hold folder, file, sheet and
            ' cell.
            .ColumnCount = 5
            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Columns(0).ReadOnly = True

            .Columns(0).Name = My.Resources.SN_FIELDNAME
            .Columns(1).Name = My.Resources.SN_FOLDER
            .Columns(2).Name = My.Resources.SN_FILE
            .Columns(3).Name = My.Resources.SN_SHEET
            .Columns(4).Name = My.Resources.SN_CELL


            .Rows.Clear()

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            ResizeExcelGridColumns()

            .ClearSelection()
            .Refresh()

        End With

    End Sub

    Private Sub ResizeExcelGridColumns()
        ' The floating file button was placed for the old column layout, so it is hidden until the
        ' next CellEnter repositions it.
        btnSelectFile.Visible = False

        Dim iColWidth As Integer

        With GridExcelFields
            ' The width is split in 1:3:2:1:1 parts of one eighth. An 800-pixel grid gives 100,
            ' 300, 200, 100 and 100, and 805 gives 100.625, which is rounded to 101 on assignment.
            iColWidth = .Width / 8
            .Columns(0).Width = (iColWidth)
            .Columns(1).Width = (iColWidth) * 3
            .Columns(2).Width = (iColWidth) * 2
            .Columns(3).Width = (iColWidth)
            .Columns(4).Width = (iColWidth)
        End With
    End Sub

    Private Sub AddFieldsToGridExcel()

        Dim cIZPARAMS As IZParameterMgr
        Dim cIZParameter As IZParameter

        ' Rows 0 and 1 are always the part number and description; the save and load routines
        ' identify them by these positions.
        GridExcelFields.Rows.Add(2)

        GridExcelFields.Rows(0).Cells(0).Value = My.Resources.SN_PARTNUMBER
        GridExcelFields.Rows(1).Cells(0).Value = My.Resources.SN_DESCRIPTION

        ' The cast throws if the element is not an IZSceneElement.
        cIZPARAMS = CType(m_cIZElement, IZSceneElement).ParameterMgr

        Dim iProwInd As Integer = 2
        Dim sParamExpression As String

        For lIndex As Integer = 0 To cIZPARAMS.Count - 1
            cIZParameter = cIZPARAMS.GetParameter(lIndex)
            sParamExpression = cIZParameter.Expression
            ' Only parameters without an expression are listed (those the refresh writes).
            If sParamExpression = "" Then
                Dim Pname As String = cIZParameter.Name

                ' The grid starts with only the two fixed rows, so each listed parameter appends
                ' one row.
                If iProwInd > GridExcelFields.Rows.Count - 1 Then GridExcelFields.Rows.Add(1)
                GridExcelFields.Rows(iProwInd).Cells(0).Value = Pname
                iProwInd = iProwInd + 1

            End If

        Next



        GridExcelFields.ClearSelection()

    End Sub


    ''' <summary>
    ''' Writes one attribute per complete row, where a complete row has all four Excel cells
    ''' non-empty, and discards earlier attributes first so removed mappings do not survive.
    ''' </summary>
    Private Sub SaveFieldDrivedByExcel()

        Dim cIZAttrSet As IZAttributeSet = Nothing
        Dim bEmpty As Boolean = False

        ' Untouched cells hold Nothing, which compares equal to "" here, so such rows count as
        ' incomplete. bEmpty becomes True as soon as one complete row is found.
        For l = 0 To GridExcelFields.Rows.Count - 1
            If GridExcelFields.Rows(l).Cells(1).Value <> "" And _
                GridExcelFields.Rows(l).Cells(2).Value <> "" And _
                GridExcelFields.Rows(l).Cells(3).Value <> "" And _
                GridExcelFields.Rows(l).Cells(4).Value <> "" Then
                bEmpty = True
                Exit For
            End If
        Next

        ' With no complete row, the attribute set and the extension object are both removed from
        ' the element.
        If Not bEmpty Then
            Try
                ' A failing lookup is treated like a missing set, leaving cIZAttrSet as Nothing.
                cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception

            End Try

            If Not cIZAttrSet Is Nothing Then m_cIZElement.AttributeMgr.RemoveAttributeSet("IPROActivePart_DrivedFields")
            RemoveEDOToElm(m_cIZElement)
        Else

            Try
                cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception

            End Try

            If cIZAttrSet Is Nothing Then cIZAttrSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")


            If Not cIZAttrSet Is Nothing Then
                ' Deleting from the last item to the first keeps the indexes of the items not yet
                ' visited from shifting.
                For iCodeSet = cIZAttrSet.Count To 1 Step -1
                    Debug.Print(cIZAttrSet.Item(iCodeSet).AttributeName)
                    cIZAttrSet.Delete(cIZAttrSet.Item(iCodeSet).AttributeName)
                Next
            End If

            ' k counts only complete rows, so the names stay contiguous. With rows 0 and 3
            ' complete, they become Field1 and Field2, which is the sequence the load routine
            ' reads back.
            Dim k As Integer = 0
            For l = 0 To GridExcelFields.Rows.Count - 1
                If GridExcelFields.Rows(l).Cells(1).Value <> "" And _
                  GridExcelFields.Rows(l).Cells(2).Value <> "" And _
                  GridExcelFields.Rows(l).Cells(3).Value <> "" And _
                  GridExcelFields.Rows(l).Cells(4).Value <> "" Then
                    k = k + 1

                    Dim ss As String
                    ' The kind tag follows the fixed row layout: row 0 is PartNumber, row 1 is
                    ' Description, and every later row is a Parameter.
                    If l = 0 Then
                        ss = "PartNumber"
                    Else
                        If l = 1 Then
                            ss = "Description"
                        Else
                            ss = "Parameter"
                        End If
                    End If

                    ' The value has the form name|kind|folder|file|sheet|cell, for example
                    ' "Length|Parameter|Data|sizes.xlsx|Sheet1|B2".
                    Dim s As String = GridExcelFields.Rows(l).Cells(0).Value & "|"
                    s = s & ss & "|"

                    s = s & GridExcelFields.Rows(l).Cells(1).Value & "|"
                    s = s & GridExcelFields.Rows(l).Cells(2).Value & "|"
                    s = s & GridExcelFields.Rows(l).Cells(3).Value & "|"
                    s = s & GridExcelFields.Rows(l).Cells(4).Value

                    cIZAttrSet.Add("Field" & k, s, False)

                End If
            Next
            ' Any complete row adds the extension object, whether or not the element already had
            ' one.
            AddEDOToElm(m_cIZElement)
        End If

        GridExcelFields.ClearSelection()

    End Sub

    ''' <summary>
    ''' Restores saved mappings into the grid. PartNumber and Description entries go to their fixed
    ''' rows, and parameter entries go to the row whose name matches field 0.
    ''' </summary>
    Private Sub LoadFieldDrivedByExcel()

        Dim sep(0) As Char
        Dim cIZAttr As IZAttribute
        Dim cIZAttrSet As IZAttributeSet = Nothing
        Dim l As Integer
        Dim sAttrs As String
        Dim sAttrCells() As String
        Dim iRowIndex As Integer

        cIZAttr = Nothing

        Try
            cIZAttrSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try

        Try
            If Not cIZAttrSet Is Nothing Then
                sep(0) = "|"
                ' Reads Field1 to FieldN, where N is the attribute count, matching the contiguous
                ' numbering written on save.
                For iCodeSet = 0 To cIZAttrSet.Count - 1
                    Try
                        cIZAttr = cIZAttrSet.ByName("Field" & iCodeSet + 1)
                        sAttrs = cIZAttr.AttributeValue
                        ' Splitting the value gives six parts; an entry with fewer parts throws on
                        ' the index access below.
                        sAttrCells = sAttrs.Split(sep, StringSplitOptions.None)

                        iRowIndex = -1
                        If sAttrCells(1) = "PartNumber" Then
                            iRowIndex = 0
                        Else
                            If sAttrCells(1) = "Description" Then
                                iRowIndex = 1
                            Else
                                ' An entry for a parameter that no longer appears in the grid
                                ' matches no row, so it is skipped.
                                For l = 2 To GridExcelFields.Rows.Count - 1
                                    If GridExcelFields.Rows(l).Cells(0).Value = sAttrCells(0) Then
                                        iRowIndex = l
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        If iRowIndex >= 0 Then
                            GridExcelFields.Rows(iRowIndex).Cells(1).Value = sAttrCells(2)
                            GridExcelFields.Rows(iRowIndex).Cells(2).Value = sAttrCells(3)
                            GridExcelFields.Rows(iRowIndex).Cells(3).Value = sAttrCells(4)
                            GridExcelFields.Rows(iRowIndex).Cells(4).Value = sAttrCells(5)
                        End If

                    Catch ex As Exception

                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub GridExcelFields_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridExcelFields.CellEnter
        btnSelectFile.Visible = False

        ' Only the folder and file columns get the browse button; leaving for any other cell hides
        ' it.
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then

            Dim r As Rectangle = GridExcelFields.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            btnSelectFile.BringToFront()
            ' The button is aligned to the right edge of the entered cell, in form coordinates, by
            ' offsetting the cell rectangle with the grid's own position.
            btnSelectFile.Left = GridExcelFields.Left + r.Left + r.Width - btnSelectFile.Width
            btnSelectFile.Top = GridExcelFields.Top + r.Top
            btnSelectFile.Visible = True
            ' The row is remembered in Tag because the click handler has no cell context of its
            ' own.
            btnSelectFile.Tag = e.RowIndex

            Exit Sub
        End If

    End Sub

    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click

        Dim sSelFile As String = SelectFileExcelToImport()

        ' An empty result is treated as a cancelled selection and leaves the row unchanged.
        If sSelFile = "" Then Exit Sub

        Dim sFolder As String
        Dim sFileName As String
        Dim iRowIndex As Integer

        ' The chosen path is split so that the folder fills column 1 and the file name fills
        ' column 2. Sheet and cell are still entered by hand.
        sFolder = System.IO.Path.GetDirectoryName(sSelFile)
        sFileName = System.IO.Path.GetFileName(sSelFile)

        iRowIndex = Val(btnSelectFile.Tag)

        GridExcelFields.Rows(iRowIndex).Cells(1).Value = sFolder
        GridExcelFields.Rows(iRowIndex).Cells(2).Value = sFileName

    End Sub

    ''' <summary>
    ''' Returns True when the extension object is added; any exception is swallowed and yields
    ''' False. The caller ignores the result.
    ''' </summary>
    Private Function AddEDOToElm(ByVal cElm As IZElement) As Boolean
        Try

            ' The element is cast implicitly to its IZExtensibility interface so the extension
            ' object can be attached.
            Dim zExtens As IZExtensibility = cElm
            zExtens.AddExtensionObject("IPROActivePart.EDOExcelParams", True)
            AddEDOToElm = True

        Catch ex As Exception
            AddEDOToElm = False
        End Try
    End Function

    Private Function RemoveEDOToElm(ByVal cElm As IZElement) As Boolean
        Try

            Dim zExtens As IZExtensibility = cElm
            ' Called even when no extension object is present; a failure there only makes the
            ' result False.
            zExtens.RemoveExtensionObject("IPROActivePart.EDOExcelParams", True)
            RemoveEDOToElm = True

        Catch ex As Exception
            RemoveEDOToElm = False
        End Try
    End Function
End Class
End Namespace
