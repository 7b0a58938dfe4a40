' Builds and edits a one-band grid of item data for the current CAD element, with an
' UltraDataSource behind it, and manages a preview image for that element. PopulateDataGrid clears
' the data source, sets the grid layout and adds the spreadsheet-driven fields. It then either
' loads the element's existing PROActive data or calls AddNewDataToGrid, which builds a fresh row
' from BOM values, shape parameters and custom properties. Every column key is the name wrapped in
' backslashes, and custom columns also get a _CUSTOM_ prefix. The column's Tag decides whether
' RenameColumn may change it, and both RenameColumn and AddColumnToGrid report duplicate names in
' the status label. The preview methods load an image file into PicturePreview and show a clone of
' it in a separate dialog, and they turn the preview button on or off to match.
Imports System.IO
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Imports ICInterfaceDrill
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Shared
Imports interop.ICApiIronCAD
Imports interop.IcUiAutomation

Imports IPROGetICOpenDialogs
Imports WW.Cad.IC

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

#Region " Attributes "
#End Region

#Region " Methods "


    ''' <summary>
    ''' Renames a grid column through dlgColumnName, using the data-source column's Tag to choose
    ''' the path. "Custom" columns are renamed freely. "Parameter" columns can be renamed only when
    ''' their current name is not a shape parameter, and only to a name that is one. Any other tag,
    ''' such as PartNumber or Description, is refused with the status message.
    ''' </summary>
    Private Sub RenameColumn(ByVal cColumn As UltraGridColumn)
        Dim ultraDataSource As UltraDataSource = DirectCast(Me.ultraGridData.DataSource, UltraDataSource)
        Dim bIsParameter As Boolean = False
        For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
            Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
            ' This key match is case-sensitive. The first matching data column decides the path.
            If Column.Key = cColumn.Key Then
                If Column.Tag = "Parameter" Then
                    ' Removes the wrapping backslashes to get the bare parameter name, so
                    ' "\Length\" becomes "Length".
                    Dim sKey As String = Column.Key.Replace("\", "")
                    If ParameterExist(m_objShape, sKey) Then
                        tsLabelStatus.Text = My.Resources.SN_IMPOSSIBLE_RENAME_SYSTEMPARAM
                        Exit Sub
                    Else
                        ' Remembers the parameter path for after the dialog closes. The custom
                        ' path is the default when this stays False.
                        bIsParameter = True
                    End If
                ElseIf Column.Tag <> "Custom" Then
                    tsLabelStatus.Text = My.Resources.SN_IMPOSSIBLE_RENAME_SYSTEMPARAM
                    Exit Sub
                End If
                Exit For
            End If
        Next
        Using cdlColumnName As New dlgColumnName
        ' The dialog opens with the current header caption, not the internal key.
        cdlColumnName.txtColumnName.Text = cColumn.Header.Caption
        If cdlColumnName.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The raw text is checked first and the trimmed text second. A name of only spaces
            ' passes the first check and then exits at the next one without a message.
            If cdlColumnName.txtColumnName.Text <> "" Then
                Dim sColumnName As String = cdlColumnName.txtColumnName.Text.Trim
                If sColumnName = "" Then Exit Sub
                If bIsParameter = False Then
                    For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
                        Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
                        ' The duplicate test ignores case, so "weight" clashes with
                        ' "\_CUSTOM_Weight\". The column being renamed is included, so entering
                        ' its current name again is reported as already existing.
                        If Column.Key.ToLower = "\_CUSTOM_" & sColumnName.ToLower & "\" Then
                            Dim sMessage As String = My.Resources.SN_COLUMN_ALREADYEXIST.Replace("%s", sColumnName)
                            tsLabelStatus.Text = sMessage
                            Exit Sub
                        End If
                    Next

                    For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
                        Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
                        If Column.Key = cColumn.Key Then
                            ' Only the data-source key changes. The grid layout column is then
                            ' looked up under the new key to update its caption.
                            Column.Key = "\_CUSTOM_" & sColumnName & "\"
                            Exit For
                        End If
                    Next
                    For j As Integer = 0 To Me.ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                        ' This lookup also ignores case. The caption is set to the bare trimmed
                        ' name, without the prefix or backslashes.
                        If Me.ultraGridData.DisplayLayout.Bands(0).Columns(j).Key.ToLower = ("\_CUSTOM_" & sColumnName).ToLower & "\" Then
                            Me.ultraGridData.DisplayLayout.Bands(0).Columns(j).Header.Caption = sColumnName
                            Exit For
                        End If
                    Next
                Else
                    For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
                        Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
                        ' On the parameter path, duplicates are checked against "\name\" keys,
                        ' with no _CUSTOM_ prefix.
                        If Column.Key.ToLower = "\" & sColumnName.ToLower & "\" Then
                            Dim sMessage As String = My.Resources.SN_COLUMN_ALREADYEXIST.Replace("%s", sColumnName)
                            tsLabelStatus.Text = sMessage
                            Exit Sub
                        End If
                    Next
                    ' If the new name is not a parameter of the shape, nothing is renamed and no
                    ' message is shown.
                    If ParameterExist(m_objShape, sColumnName) Then
                        For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
                            Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
                            If Column.Key = cColumn.Key Then
                                Column.Key = "\" & sColumnName & "\"
                                Exit For
                            End If
                        Next
                        For j As Integer = 0 To Me.ultraGridData.DisplayLayout.Bands(0).Columns.Count - 1
                            If Me.ultraGridData.DisplayLayout.Bands(0).Columns(j).Key.ToLower = ("\" & sColumnName).ToLower & "\" Then
                                Me.ultraGridData.DisplayLayout.Bands(0).Columns(j).Header.Caption = sColumnName
                                ' Parameter columns keep the Param icon so they stay visually
                                ' apart from custom (BOMCustom) columns.
                                Me.ultraGridData.DisplayLayout.Bands(0).Columns(j).Header.Appearance.Image = My.Resources.Param
                                Exit For
                            End If
                        Next
                    End If
                End If

            End If
        End If
        End Using
    End Sub


    ''' <summary>
    ''' Prompts for a name and appends an editable string column tagged "Custom" to the data source,
    ''' keyed "\_CUSTOM_name\". Existing rows get no value in the new column.
    ''' </summary>
    Private Sub AddColumnToGrid()
        Using cdlColumnName As New dlgColumnName
        Dim DlgRes As DialogResult
        DlgRes = cdlColumnName.ShowDialog
        If DlgRes = Windows.Forms.DialogResult.OK Then
            If cdlColumnName.txtColumnName.Text <> "" Then
                Dim sColumnName As String = cdlColumnName.txtColumnName.Text.Trim
                ' Whitespace-only input passes the first check and is dropped here after trimming.
                If sColumnName = "" Then Exit Sub
                Dim ultraDataSource As UltraDataSource = DirectCast(Me.ultraGridData.DataSource, UltraDataSource)
                For i As Integer = 0 To ultraDataSource.Band.Columns.Count - 1
                    Dim Column As UltraDataColumn = ultraDataSource.Band.Columns.Item(i)
                    ' Unlike RenameColumn, this duplicate test is case-sensitive, so "Weight" can
                    ' be added next to an existing "weight".
                    If Column.Key = "\_CUSTOM_" & sColumnName & "\" Then
                        Dim sMessage As String = My.Resources.SN_COLUMN_ALREADYEXIST.Replace("%s", sColumnName)
                        tsLabelStatus.Text = sMessage
                        Exit Sub
                    End If
                Next
                Dim Column1 As UltraDataColumn
                Column1 = ultraDataSource.Band.Columns.Add("\_CUSTOM_" & sColumnName & "\", GetType(String))
                Column1.ReadOnly = DefaultableBoolean.False
                Column1.AllowDBNull = DefaultableBoolean.True
                ' The "Custom" tag is what lets RenameColumn rename this column later.
                Column1.Tag = "Custom"

                ' The new data column is reached straight away in the grid layout by the same key,
                ' to set its caption and icon.
                Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & sColumnName & "\").Header.Caption = sColumnName

                Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & sColumnName & "\").Header.Appearance.Image = My.Resources.BOMCustom
            End If
        End If
        End Using
    End Sub


    ''' <summary>
    ''' Rebuilds the whole grid for m_cIZElement. The data source is cleared, the layout is set, the
    ''' spreadsheet-driven fields are added, and then one of two loading paths fills the values.
    ''' </summary>
    Private Sub PopulateDataGrid()

        Dim gridData As UltraGrid = Me.ultraGridData
        ' Name of the cad part
        gridData.Text = m_cIZElement.Name

        Dim ultraDataSource As UltraDataSource = DirectCast(gridData.DataSource, UltraDataSource)
        ' Columns and rows are both cleared so that a repeated call does not add columns twice and
        ' does not trip the duplicate key checks.
        ultraDataSource.Band.Columns.Clear()
        ultraDataSource.Rows.Clear()

        gridData.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag
        gridData.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        ' Shows a fixed add-row at the top so the user can always type a new record.
        gridData.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop

        gridData.DisplayLayout.Override.RowAlternateAppearance.BackColor = System.Drawing.Color.LightCyan

        gridData.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns

        gridData.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista
        gridData.DisplayLayout.Override.RowSelectorStyle = Infragistics.Win.HeaderStyle.WindowsVista

        gridData.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True

        gridData.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.All

        gridData.DisplayLayout.Override.RowSelectorNumberStyle = UltraWinGrid.RowSelectorNumberStyle.VisibleIndex
        ' An invalid cell entry goes back to its previous value instead of staying in the cell.
        gridData.DisplayLayout.Override.InvalidValueBehavior = InvalidValueBehavior.RevertValue

        gridData.DisplayLayout.SelectionOverlayColor = System.Drawing.Color.Blue
        gridData.DisplayLayout.SelectionOverlayBorderColor = System.Drawing.Color.Black

        gridData.DisplayLayout.SelectionOverlayBorderThickness = 1

        gridData.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select

        gridData.DisplayLayout.Override.SelectTypeRow = UltraWinGrid.SelectType.Single

        gridData.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Default

        gridData.DisplayLayout.MaxColScrollRegions = 1
        gridData.DisplayLayout.MaxRowScrollRegions = 1

        gridData.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy

        gridData.DisplayLayout.GroupByBox.Hidden = True

        ' Runs before either branch, so the spreadsheet fields are always in place before element
        ' data is added.
        AddFieldsToGridExcel()

        ' Existing data goes to AddAttributeElementToGrid, which may also fill
        ' PicturePreview.Image. Without existing data, defaults come from the element itself.
        If HasElementPROActiveData() Then
            ' Exist PROActive data
            If AddAttributeElementToGrid(m_cIZElement, m_objShape, Me.ultraGridData, Me.PicturePreview.Image) Then
                ' There is an image
                If Not PicturePreview.Image Is Nothing Then
                    ' The preview button is enabled only when loading reported success and an
                    ' image was actually set.
                    Me.tsBtnImgPreview.Enabled = True
                End If
            End If

            ' GetUOM's result is used directly as the combo index, so it must fall inside the
            ' combo's item range.
            ComboUOM.SelectedIndex = GetUOM(m_cIZElement)


            ' Add field driven below by excel content
            LoadFieldDrivedByExcel()
        Else
            ' New data starts at the first unit-of-measure entry.
            ComboUOM.SelectedIndex = 0
            ' The PROActive data do not exist
            AddNewDataToGrid()
        End If

        ' This releases only the local reference. The grid itself is untouched.
        gridData = Nothing

    End Sub


    ''' <summary>
    ''' Add Elements Parameters and CustomProperties of the part to the Grid
    ''' </summary>
    Private Sub AddNewDataToGrid()

        ' Collects the shape's parameter holders. The False flag is passed through to
        ' GetParamsInShape as given.
        Dim m_objParams As New ArrayList
        GetParamsInShape(m_objShape, m_objParams, False)

        Dim ultraDataSource As UltraDataSource = DirectCast(Me.ultraGridData.DataSource, UltraDataSource)

        ' A single data row is created first, and every value below (part number, description,
        ' parameters, custom properties) is written into it.
        Dim ultraDataRow As UltraDataRow = ultraDataSource.Rows.Add()
        Dim m_cIZBaseAppOptions As IZBaseAppOptions = m_cIZBaseApp
        ' The application's dialog precision sets the number of decimals for rounding. With
        ' precision 3, 12.34567 becomes 12.346.
        Dim iDialogAccApp As Integer = m_cIZBaseAppOptions.General.DialogPrecision
        Dim sPartNumber As String = ""
        Dim sDescription As String = ""

        ' If reading the BOM fields fails, the exception is swallowed and part number and
        ' description stay empty strings.
        Try
            ' Assemblies and the four part types expose BOM fields through different interfaces.
            ' Any other element type leaves both values empty.
            If m_cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                ' This element is an assembly
                Dim m_cIZAssembly As IZAssembly = DirectCast(m_cIZElement, IZAssembly)
                sPartNumber = m_cIZAssembly.BOMPartNumber
                sDescription = m_cIZAssembly.BOMDescription
            ElseIf m_cIZElement.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                   m_cIZElement.Type = eZElementType.Z_ELEMENT_PART Or _
                   m_cIZElement.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or _
                   m_cIZElement.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim m_cIZPartCustom As IZPart = DirectCast(m_cIZElement, IZPart)
                sPartNumber = m_cIZPartCustom.BOMPartNumber
                sDescription = m_cIZPartCustom.BOMDescription
            End If
        Catch ex As Exception
        End Try

        Dim Column As UltraDataColumn = Nothing
        ' The key is the localized resource text in backslashes, so the column key depends on the
        ' UI language.
        Column = ultraDataSource.Band.Columns.Add("\" & My.Resources.SN_PARTNUMBER & "\", GetType(String))
        Column.ReadOnly = DefaultableBoolean.False
        Column.AllowDBNull = DefaultableBoolean.True
        Column.Tag = "PartNumber"
        Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Caption = My.Resources.SN_PARTNUMBER
        Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_PARTNUMBER & "\").Header.Appearance.Image = My.Resources.BOMData
        ultraDataRow("\" & My.Resources.SN_PARTNUMBER & "\") = sPartNumber

        Column = Nothing
        Column = ultraDataSource.Band.Columns.Add("\" & My.Resources.SN_DESCRIPTION & "\", GetType(String))
        Column.ReadOnly = DefaultableBoolean.False
        Column.AllowDBNull = DefaultableBoolean.True
        Column.Tag = "Description"
        Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Caption = My.Resources.SN_DESCRIPTION
        Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & My.Resources.SN_DESCRIPTION & "\").Header.Appearance.Image = My.Resources.BOMData
        ultraDataRow("\" & My.Resources.SN_DESCRIPTION & "\") = sDescription

        ' Parameter holders are late-bound Objects, so the member calls below are resolved at run
        ' time.
        For i As Integer = 0 To m_objParams.Count - 1

            Dim m_objParam As Object = m_objParams.Item(i)

            ' Parameter positions run from 1 to NumberOfParameters. Each position is mapped to a
            ' parameter index before use.
            For j As Integer = 1 To m_objParam.NumberOfParameters
                Dim lParameterIndex As Long = m_objParam.GetParameterAt(CInt(j))
                Dim sParameterExpr As String = m_objParam.ParameterExpression(lParameterIndex).ToString
                ' Only parameters with an empty expression get a column. Parameters defined by an
                ' expression are skipped.
                If sParameterExpr = "" Then
                    Dim sName As String = m_objParam.ParameterName(lParameterIndex)
                    Dim dValue As Double = System.Math.Round(m_objParam.Parametervalue(lParameterIndex), iDialogAccApp)

                    Column = Nothing
                    Column = ultraDataSource.Band.Columns.Add("\" & sName & "\", GetType(String))
                    Column.ReadOnly = DefaultableBoolean.False
                    Column.AllowDBNull = DefaultableBoolean.True
                    Column.Tag = "Parameter"
                    Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & sName & "\").Header.Caption = sName
                    Me.ultraGridData.DisplayLayout.Bands(0).Columns("\" & sName & "\").Header.Appearance.Image = My.Resources.Param

                    ' The rounded Double is stored in a column declared as String.
                    ultraDataRow("\" & sName & "\") = dValue
                End If
            Next
        Next
        ' Reads the element's custom property manager. Each name/value pair becomes a "Custom"
        ' column in the same row.
        Dim cIZCustomPropMgr As IZCustomPropMgr = m_cIZElement.CustomPropMgr(True)

        For i As Integer = 0 To cIZCustomPropMgr.Count - 1
            Dim sPropName As String = ""
            Dim sPropValue As String = ""
            cIZCustomPropMgr.GetAt(i, sPropName, sPropValue)
            Column = Nothing
            ' A property name that matches an existing column key would make this Add collide.
            ' Names are used exactly as stored.
            Column = ultraDataSource.Band.Columns.Add("\_CUSTOM_" & sPropName & "\", GetType(String))
            Column.ReadOnly = DefaultableBoolean.False
            Column.AllowDBNull = DefaultableBoolean.True
            Column.Tag = "Custom"
            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & sPropName & "\").Header.Caption = sPropName
            Me.ultraGridData.DisplayLayout.Bands(0).Columns("\_CUSTOM_" & sPropName & "\").Header.Appearance.Image = My.Resources.BOMCustom

            ultraDataRow("\_CUSTOM_" & sPropName & "\") = sPropValue
        Next

        ' Add an empty line
        For j As Integer = 0 To 0
            ' The single-pass loop adds one blank row after the data row, ready for input.
            ultraDataRow = ultraDataSource.Rows.Add()
        Next

        ' Empties the local list once its parameters have been copied into the grid.
        m_objParams.Clear()

    End Sub


    ''' <summary>
    ''' Open Dialog to select the image to preview
    ''' </summary>
    Private Sub SelectPreviewImageFile()

        ' Lets the user choose an image file and makes it the preview image, replacing any current
        ' image.
        Dim dlgPreviewImageFileName As New OpenFileDialog

        dlgPreviewImageFileName.Title = "NorveNix - Select Image file to open"
        dlgPreviewImageFileName.Filter = "JPG|*.jpg|TIF|*.tif|PNG|*.png|BMP|*.bmp|GIF|*.gif"

        If dlgPreviewImageFileName.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' The old image is disposed before loading to free its resources. If loading then
                ' fails, the preview is left empty.
                If Not Me.PicturePreview.Image Is Nothing Then
                    Me.PicturePreview.Image.Dispose()
                    Me.PicturePreview.Image = Nothing
                End If
                ' Image.FromFile keeps the file open for as long as the image exists, which is
                ' another reason to dispose the previous image.
                Me.PicturePreview.Image = Image.FromFile(dlgPreviewImageFileName.FileName)
                Me.tsBtnImgPreview.Enabled = True
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Dialog Preview Image
    ''' </summary>
    Private Sub DisplayPreviewImage()

        ' Shows the preview in a modal dialog, or turns the preview button off when there is no
        ' image.
        If Not Me.PicturePreview.Image Is Nothing Then

            Dim dlgPreviewImage As New dlgPreviewImage
            ' The dialog gets a clone, so disposing the dialog and the clone afterwards leaves
            ' PicturePreview's own image intact.
            Dim ImageClone As Image = CType(PicturePreview.Image.Clone, Image)

            dlgPreviewImage.PicPreview.Image = ImageClone
            dlgPreviewImage.ShowDialog()

            ' Both are disposed only after ShowDialog returns, so the image stays valid while the
            ' dialog is open.
            dlgPreviewImage.Dispose()
            ImageClone.Dispose()
        Else
            ' Turning the button off here keeps it in step with an empty preview.
            Me.tsBtnImgPreview.Enabled = False
        End If

    End Sub


#End Region


End Class
End Namespace
