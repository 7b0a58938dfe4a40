''' <summary>
''' A dialog for reading and writing the parameters of the first selected shape on a page object,
''' which is supplied through ICPage before the buttons are used. Get fills a two-column name/value
''' grid from that shape's parameters. The user can edit, add or delete rows, and Set writes each
''' named row back to the first selected shape at that moment. The window's position and size are
''' stored with GetSetting/SaveSetting under the same section and keys in Load and FormClosing.
''' </summary>
Public Class dlgParams
    ' Form variables
    Private m_objPage As Object

    Public Sub New()
        ' Called before InitializeComponent, so it runs before any designer-built control exists.
        Utils.setActiveLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Write-only; both button handlers make late-bound calls on this object, so it must be
    ''' assigned before either button is clicked.
    ''' </summary>
    Public WriteOnly Property ICPage() As Object
        Set(ByVal value As Object)
            m_objPage = value
        End Set
    End Property
    Private Sub dlgParams_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load the dialog original position
        Me.Top = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-IPROSetParameters", "Dialog", "Height", Me.Height))

        ' A saved position past the screen's right edge is moved to half the width, e.g. a width
        ' of 1920 and a stored Left of 2500 gives 960.
        If Me.Left > My.Computer.Screen.Bounds.Width Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If

        If Me.Top > My.Computer.Screen.Bounds.Height Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If

        ' Positions before the screen origin are pulled back to its X/Y.
        If Me.Left < My.Computer.Screen.Bounds.X Then
            Me.Left = My.Computer.Screen.Bounds.X
        End If

        If Me.Top < My.Computer.Screen.Bounds.Y Then
            Me.Top = My.Computer.Screen.Bounds.Y
        End If
        InitGrid()

    End Sub
    Private Sub dlgParams_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, Cancel included.
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-IPROSetParameters", "Dialog", "Height", Me.Height)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnGetParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetParams.Click
        Dim objFromPos As Object
        Dim aryAllParams As ArrayList


        Dim i As Integer
        Dim strParamName As String
        Dim dValue As Double
        Dim count As Integer

        Dim lIndex As Long

        ' Clears earlier rows so repeated clicks don't append duplicates.
        InitGrid()

        If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
            ' The collection is 1-based; only the first selected shape is read.
            objFromPos = m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).item(1)
            aryAllParams = New ArrayList()
            ParamUtils.GetParamsInShape(objFromPos, aryAllParams, False)
            count = 0


            For Each obj As Object In aryAllParams
                ' Positions run 1 to NumberOfParameters; GetParameterAt maps each to the index
                ' used for both name and value.
                For i = 1 To obj.NumberOfParameters
                    lIndex = obj.GetParameterAt(i)
                    strParamName = obj.ParameterName(lIndex)
                    dValue = obj.Parametervalue(lIndex)

                    ' Rows.Add inserts before the user's new-row placeholder, so index count
                    ' addresses the row just added.
                    GridParams.Rows.Add()
                    GridParams.Rows(count).Cells(0).Value = strParamName
                    GridParams.Rows(count).Cells(1).Value = dValue
                    count += 1
                Next

            Next
        End If

    End Sub
    Private Sub btnSetParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetParams.Click
        Dim objToPos As Object
        Dim value As Double
        Dim strParamName As String

        If m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Count > 0 Then
            objToPos = m_objPage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).item(1)

            ' The empty new row gives a Nothing name, which equals "" in VB and is skipped.
            For idx As Integer = 0 To GridParams.Rows.Count - 1
                ' A row whose value can't convert to Double is skipped and the loop goes on with
                ' the next row.
                Try
                    strParamName = CType(GridParams.Rows(idx).Cells(0).Value, String)
                    value = CType(GridParams.Rows(idx).Cells(1).Value, Double)
                    If strParamName <> "" Then
                        ParamUtils.SetLengthParamInShape(objToPos, strParamName, value, "")
                    End If
                Catch ex As Exception

                End Try

            Next
        End If

    End Sub
    Private Sub InitGrid()
        With GridParams
            .Enabled = True
            ' Column 0 holds the parameter name and column 1 its value.
            .ColumnCount = 2

            .Rows.Clear()

            .Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .RowHeadersWidth = 22

            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            ' Rows typed in by hand are written by Set the same way as fetched ones.
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True

            .Columns(0).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            .Columns(1).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill

            .Columns(0).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable

            .Columns(0).Width = 80

            .ClearSelection()
            .Refresh()

        End With
    End Sub

End Class
