' Manages a grid on the data dialog that links the part number, the description and each parameter
' without an expression to an Excel file, and stores those links on the element.
' AddFieldsToGridExcel has to fill column 0 first, because LoadFieldDrivedByExcel writes saved
' values back only into rows it can find by position or by name. SaveFieldDrivedByExcel turns each
' complete row into a numbered attribute in the "IPROActivePart_DrivedFields" set, and the load
' method reads that set back. The cell-enter handler and the button click let the user pick the
' file for a row, keeping the row index in the button's Tag.
Imports System.Windows.Forms
Imports System.IO
Imports interop.ICApiIronCAD

Namespace NorveNix
Partial Public Class dlgSetData
    Inherits System.Windows.Forms.Form

    Private Sub AddFieldsToGridExcel()
        Dim listNative As New ArrayList
        ' Fills listNative with the shape's parameter holders. Each item is then used late-bound
        ' through NumberOfParameters, GetParameterAt and the related members.
        Utils.GetParamsInShape(m_objShape, listNative, False)
        ' Rows 0 and 1 are fixed for part number and description. The save and load methods rely
        ' on these exact indices to tag and find those two fields.
        GridExcelFields.Rows.Add(2)
        GridExcelFields.Rows(0).Cells(0).Value = My.Resources.SN_PARTNUMBER
        GridExcelFields.Rows(1).Cells(0).Value = My.Resources.SN_DESCRIPTION

        Dim nRow As Integer = 2
        For i As Integer = 0 To listNative.Count - 1
            Dim csNative As Object = listNative(i)
            ' Parameters are read 1-based, from 1 to NumberOfParameters.
            For j As Integer = 1 To csNative.NumberOfParameters
                Dim nIdParam As Long = csNative.GetParameterAt(j)
                Dim nameParameter As String = csNative.ParameterExpression(nIdParam).ToString
                ' Only parameters with an empty expression get a row. Parameters driven by a
                ' formula are left out.
                If nameParameter = "" Then
                    Dim name As String = csNative.ParameterName(nIdParam)
                    ' Rows are added only as needed, so any rows the grid already has beyond the
                    ' first two are reused.
                    If nRow > GridExcelFields.Rows.Count - 1 Then GridExcelFields.Rows.Add(1)
                    GridExcelFields.Rows(nRow).Cells(0).Value = name
                    nRow = nRow + 1
                End If
            Next
        Next
        listNative.Clear()
        GridExcelFields.ClearSelection()
    End Sub

    Private Sub SaveFieldDrivedByExcel()

        Dim attSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        ' Set to True as soon as any row has all of columns 1 to 4 filled. A cell whose Value is
        ' Nothing compares equal to "" here, so it counts as empty.
        Dim bRowVacia As Boolean = False
        For i As Integer = 0 To GridExcelFields.Rows.Count - 1
            If GridExcelFields.Rows(i).Cells(1).Value <> "" And GridExcelFields.Rows(i).Cells(2).Value <> "" And
                GridExcelFields.Rows(i).Cells(3).Value <> "" And GridExcelFields.Rows(i).Cells(4).Value <> "" Then
                bRowVacia = True
                Exit For
            End If
        Next
        ' With no complete row, the whole attribute set is removed rather than kept empty.
        If Not bRowVacia Then
            Try
                attSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception
            End Try
            If attSet IsNot Nothing Then
                m_cIZElement.AttributeMgr.RemoveAttributeSet("IPROActivePart_DrivedFields")
            End If
        Else
            Try
                attSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
            Catch ex As Exception
            End Try

            If attSet Is Nothing Then
                attSet = m_cIZElement.AttributeMgr.CreateAttributeSet("IPROActivePart_DrivedFields")
            End If

            If attSet IsNot Nothing Then
                ' Deletes existing attributes from the end, so removing one does not shift the
                ' items still to be visited.
                For i As Integer = attSet.Count To 1 Step -1
                    Debug.Print(attSet.Item(i).AttributeName)
                    attSet.Delete(attSet.Item(i).AttributeName)
                Next i
            End If

            Dim nAdds As Integer = 0
            For i As Integer = 0 To GridExcelFields.Rows.Count - 1
                If GridExcelFields.Rows(i).Cells(1).Value <> "" And GridExcelFields.Rows(i).Cells(2).Value <> "" And
                    GridExcelFields.Rows(i).Cells(3).Value <> "" And GridExcelFields.Rows(i).Cells(4).Value <> "" Then
                    ' Numbering counts only saved rows. The names therefore stay Field1, Field2
                    ' and so on with no gaps, which is what the load loop expects.
                    nAdds = nAdds + 1
                    Dim sTypeParam As String
                    If i = 0 Then
                        sTypeParam = "PartNumber"
                    ElseIf i = 1 Then
                        sTypeParam = "Description"
                    Else
                        sTypeParam = "Parameter"
                    End If

                    ' Stored form is name|type|col1|col2|col3|col4. For example, row 5 named Width
                    ' becomes "Width|Parameter|" followed by its four cells.
                    Dim sValue As String = GridExcelFields.Rows(i).Cells(0).Value & "|"
                    sValue = sValue & sTypeParam & "|"
                    sValue = sValue & GridExcelFields.Rows(i).Cells(1).Value & "|"
                    sValue = sValue & GridExcelFields.Rows(i).Cells(2).Value & "|"
                    sValue = sValue & GridExcelFields.Rows(i).Cells(3).Value & "|"
                    sValue = sValue & GridExcelFields.Rows(i).Cells(4).Value
                    attSet.Add("Field" & nAdds, sValue, False)
                End If
            Next
        End If
        GridExcelFields.ClearSelection()
    End Sub

    Private Sub LoadFieldDrivedByExcel()

        Dim attSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim attOne As interop.ICApiIronCAD.IZAttribute = Nothing
        Try
            attSet = m_cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try
        Try
            If attSet IsNot Nothing Then
                Dim separador() As Char = {"|"}
                ' Builds names Field1 to FieldCount. This matches the gap-free numbering written
                ' by SaveFieldDrivedByExcel.
                For i As Integer = 0 To attSet.Count - 1
                    ' Errors are caught per attribute, so a malformed value with fewer than six
                    ' parts skips only that entry.
                    Try
                        attOne = attSet.ByName("Field" & i + 1)
                        Dim sValue As String = attOne.AttributeValue
                        Dim listValue() As String = sValue.Split(separador, System.StringSplitOptions.None)
                        Dim iRow As Integer = -1
                        If listValue(1) = "PartNumber" Then
                            iRow = 0
                        ElseIf listValue(1) = "Description" Then
                            iRow = 1
                        Else
                            ' Parameter rows are matched by name in column 0, starting after the
                            ' two fixed rows. A parameter missing from the grid leaves iRow at -1
                            ' and is ignored.
                            For j As Integer = 2 To GridExcelFields.Rows.Count - 1
                                If GridExcelFields.Rows(j).Cells(0).Value = listValue(0) Then
                                    iRow = j
                                    Exit For
                                End If
                            Next
                        End If
                        If iRow >= 0 Then
                            GridExcelFields.Rows(iRow).Cells(1).Value = listValue(2)
                            GridExcelFields.Rows(iRow).Cells(2).Value = listValue(3)
                            GridExcelFields.Rows(iRow).Cells(3).Value = listValue(4)
                            GridExcelFields.Rows(iRow).Cells(4).Value = listValue(5)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub GridExcelFields_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GridExcelFields.CellEnter
        btnSelectFile.Visible = False
        ' Only the columns holding the folder and file name get the picker button. Entering any
        ' other cell hides it.
        If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
            Dim rect As Rectangle = GridExcelFields.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            btnSelectFile.BringToFront()
            ' The cell rectangle is relative to the grid, so the grid's Left and Top are added to
            ' place the button at the cell's right edge in the parent's coordinates.
            btnSelectFile.Left = GridExcelFields.Left + rect.Left + rect.Width - btnSelectFile.Width
            btnSelectFile.Top = GridExcelFields.Top + rect.Top
            btnSelectFile.Visible = True
            btnSelectFile.Tag = e.RowIndex
        End If
    End Sub

    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        Dim sFile As String = Utils.SelectFileExcelToImport()
        If sFile <> "" Then
            Dim row As Integer
            Dim sPath As String = Path.GetDirectoryName(sFile)
            Dim sName As String = Path.GetFileName(sFile)
            ' Recovers the row index stored by the cell-enter handler, so the chosen file goes to
            ' the row that was last entered.
            row = CInt(Val(btnSelectFile.Tag))
            ' Column 1 receives the folder and column 2 the file name, the same split that is
            ' saved as the third and fourth stored parts.
            GridExcelFields.Rows(row).Cells(1).Value = sPath
            GridExcelFields.Rows(row).Cells(2).Value = sName
        End If
    End Sub


End Class
End Namespace
