Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports Infragistics.Win.UltraWinGrid

Public Class dlgCoords
    '---------------------------------------------------------------------------------------
    '
    '   Project Name:       IronPROXT - IPROGetCoordinates
    '
    '   Document Name:     CoordsForm.vb
    '
    '   Description:        Implement the dialog class form 
    ' 
    '   Created:            06/2013                
    '---------------------------------------------------------------------------------------

    Private m_cIPROGetCoord As IPROGetCoordinates

    ''' <summary>
    ''' setActiveLanguage runs before InitializeComponent because ApplyResources loads the localized
    ''' captions and layout during that call.
    ''' </summary>
    Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    Public WriteOnly Property IPROGetCoords() As IPROGetCoordinates
        Set(ByVal value As IPROGetCoordinates)
            m_cIPROGetCoord = value
        End Set
    End Property


    Private Sub dlgCoords_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' load co-ords
        Me.Top = Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-PROGetCoordinates", "Dialog", "Height", Me.Height))

        'Fix for dialog box going off screen
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y

        ' The columns are added on Load, which runs once for each form instance.
        initDataGrid()

    End Sub

    Private Sub dlgCoords_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '---------------------------------------------------------------------------------------
        '   NAME:        dlgCoords_FormClosed
        '                Save the position and size of the dialog and terminate the command.
        '   RESULT:      VOID
        '
        '   PARAMETERS:
        '                sender                Object
        '                e                     FormClosedEventArgs
        '
        '   MODIFICHE : created      03/10/2012

        '---------------------------------------------------------------------------------------
        If m_cIPROGetCoord IsNot Nothing Then
            ' Position and size are saved only when a command object was attached. Terminate then
            ' ends that command when the dialog closes.
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Top", Me.Top.ToString)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Left", Me.Left.ToString)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Width", Me.Width.ToString)
            SaveSetting("IronPROXT-PROGetCoordinates", "Dialog", "Height", Me.Height.ToString)

            m_cIPROGetCoord.Terminate()
        End If
    End Sub
    Private Sub tsBtnDeleteRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnDeleteRows.Click
        '---------------------------------------------------------------------------------------
        '   NAME:       tsBtnDeleteRows_Click
        '                Delete the selected rows of the datagrid
        '   RESULT:      VOID
        '   MODIFICHE : created      25/06/2013
        '---------------------------------------------------------------------------------------

        UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.False
        GridCoords.DeleteSelectedRows(False)
        UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.True

    End Sub

    Private Sub tsDisplayArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDisplayArrow.Click
        '---------------------------------------------------------------------------------------
        '   NAME:       tsDisplayArrow_Click
        '                set the property to destroy and create an arrow after a selection
        '                of a entity
        '   RESULT:      VOID
        '   MODIFICHE : created      29/07/2013
        '---------------------------------------------------------------------------------------
        m_cIPROGetCoord.DisplayArrow = tsDisplayArrow.Checked
        ' m_cIPROGetCoord must be assigned through IPROGetCoords before this button is clicked,
        ' because it is used here without a check.
        If m_cIPROGetCoord.DisplayArrow Then
            If Not GridCoords.ActiveRow Is Nothing Then
                If m_cIPROGetCoord.DisplayArrow Then
                    With GridCoords
                        Dim sep() As Char = {";"c}
                        ' The row Tag must hold at least four semicolon-separated fields:
                        ' direction X, Y, Z and then the arrow size. For example, "0;0;1;25" gives
                        ' direction (0,0,1) and size 25. Val always reads a dot as the decimal
                        ' separator and returns 0 for text that isn't numeric.
                        Dim Pdir() As String = GridCoords.ActiveRow.Tag.Split(sep, StringSplitOptions.None)
                        Dim PdirX As Double = Val(Pdir(0))
                        Dim PdirY As Double = Val(Pdir(1))
                        Dim PdirZ As Double = Val(Pdir(2))
                        Dim [dim] As Double = Val(Pdir(3))
                        ' The arrow is anchored at the global coordinates of the row, not the
                        ' local ones.
                        Dim PX As Double = GridCoords.ActiveRow.Cells("GX").Value
                        Dim PY As Double = GridCoords.ActiveRow.Cells("GY").Value
                        Dim PZ As Double = GridCoords.ActiveRow.Cells("GZ").Value

                        m_cIPROGetCoord.createArrow(PX, PY, PZ, PdirX, PdirY, PdirZ, [dim])
                    End With
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' One handler serves both buttons and re-applies both states each time, so clicking either one
    ''' also keeps the other group in sync.
    ''' </summary>
    Private Sub tsShowGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBtnShowGlobal.Click, tsBtnShowLocal.Click
        '---------------------------------------------------------------------------------------
        '   NAME:       tsShowGlobal_Click
        '                if the global or local triade is checked show the columns GX,GY,GZ or 
        '                LX,LY,LZ respectively
        '   RESULT:      VOID
        '   MODIFICHE : created      01/07/2013
        '---------------------------------------------------------------------------------------
        With GridCoords
            If tsBtnShowGlobal.Checked Then
                .DisplayLayout.Bands(0).Groups("Global").Hidden = False
            Else
                .DisplayLayout.Bands(0).Groups("Global").Hidden = True
            End If
            If tsBtnShowLocal.Checked Then
                .DisplayLayout.Bands(0).Groups("Local").Hidden = False
            Else
                .DisplayLayout.Bands(0).Groups("Local").Hidden = True
            End If
        End With
    End Sub

    Private Sub tsExportTOExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExportTOExcel.Click
        '---------------------------------------------------------------------------------------
        '   NAME:       tsExportTOExcel_Click
        '                export to Excel the grid
        '   RESULT:      VOID
        '   MODIFICHE : created      02/07/2013
        '---------------------------------------------------------------------------------------
        Dim strFile As String = SelectFileExcelToSave("")

        ' An empty string means the user cancelled the save dialog, so nothing is exported.
        If strFile <> "" Then
            ' Export the grid contents to the Excel workbook
            UltraGridExcelExporter.Export(GridCoords, strFile)
        End If
    End Sub

    Private Sub tsExportTODXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExportTODXF.Click
        exportToDXF()
    End Sub



    Private Sub GridCoords_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles GridCoords.AfterRowActivate

        ' This runs on every row activation, so m_cIPROGetCoord must already be set before the
        ' grid gets any rows. The arrow is recreated only while DisplayArrow is on.
        If m_cIPROGetCoord.DisplayArrow Then
            If Not GridCoords.ActiveRow Is Nothing Then
                If m_cIPROGetCoord.DisplayArrow Then
                    With GridCoords
                        Dim sep() As Char = {";"c}
                        Dim Pdir() As String = GridCoords.ActiveRow.Tag.Split(sep, StringSplitOptions.None)
                        Dim PdirX As Double = Val(Pdir(0))
                        Dim PdirY As Double = Val(Pdir(1))
                        Dim PdirZ As Double = Val(Pdir(2))
                        Dim [dim] As Double = Val(Pdir(3))
                        Dim PX As Double = GridCoords.ActiveRow.Cells("GX").Value
                        Dim PY As Double = GridCoords.ActiveRow.Cells("GY").Value
                        Dim PZ As Double = GridCoords.ActiveRow.Cells("GZ").Value

                        m_cIPROGetCoord.createArrow(PX, PY, PZ, PdirX, PdirY, PdirZ, [dim])
                    End With
                End If
            End If
        End If
    End Sub
    Private Sub initDataGrid()
        '---------------------------------------------------------------------------------------
        '   NAME:       initDataGrid
        '                initialize the datagrid with the columns of the global and local
        '                coordinates and of the element, grouped in three groups
        '   RESULT:      VOID
        '   MODIFICHE : created      09/07/2013
        '---------------------------------------------------------------------------------------

        GridCoords.DataSource = UltraDataSource
        ' A read-only band stops users from editing picked coordinates. Deletion works only
        ' because the delete button lifts this setting for a moment.
        UltraDataSource.Band.ReadOnly = Infragistics.Win.DefaultableBoolean.True
        '   Create the columns in the datasource's band object.
        '   global coordinates X,Y,Z  and local coordinates LX,LY,LZ for the 3d point clicked by the user and the name of the element
        UltraDataSource.Band.Columns.Add("GX", GetType(Double))
        UltraDataSource.Band.Columns.Add("GY", GetType(Double))
        UltraDataSource.Band.Columns.Add("GZ", GetType(Double))
        UltraDataSource.Band.Columns.Add("LX", GetType(Double))
        UltraDataSource.Band.Columns.Add("LY", GetType(Double))
        UltraDataSource.Band.Columns.Add("LZ", GetType(Double))
        UltraDataSource.Band.Columns.Add("ELM", GetType(String))

        With GridCoords.DisplayLayout.Bands(0)
            ' GroupLayout is needed for the ParentGroup assignments below to place columns under
            ' the three group headers.
            .RowLayoutStyle = RowLayoutStyle.GroupLayout
            GridCoords.DisplayLayout.Override.AllowRowLayoutColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None
            GridCoords.DisplayLayout.GroupByBox.Hidden = True
            GridCoords.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn

            GridCoords.DisplayLayout.Override.RowSizing = RowSizing.Fixed
            ' Set row selection style to single so we can delete rows easily.
            GridCoords.DisplayLayout.Override.SelectTypeRow = SelectType.Single

            ' The keys "Global" and "Local" are looked up by tsShowGlobal_Click to hide the
            ' groups, so they must match.
            Dim groupGlobal As UltraGridGroup = .Groups.Add("Global", My.Resources.SNGLOBAL)
            Dim groupLocal As UltraGridGroup = .Groups.Add("Local", My.Resources.SNLOCAL)
            Dim groupElement As UltraGridGroup = .Groups.Add("Element", " ")

            .Columns("GX").Header.Caption = "X"
            .Columns("GY").Header.Caption = "Y"
            .Columns("GZ").Header.Caption = "Z"

            .Columns("LX").Header.Caption = "X"
            .Columns("LY").Header.Caption = "Y"
            .Columns("LZ").Header.Caption = "Z"

            .Columns("ELM").Header.Caption = My.Resources.SNPATHNAME

            .Columns("GX").RowLayoutColumnInfo.ParentGroup = groupGlobal
            .Columns("GY").RowLayoutColumnInfo.ParentGroup = groupGlobal
            .Columns("GZ").RowLayoutColumnInfo.ParentGroup = groupGlobal

            .Columns("LX").RowLayoutColumnInfo.ParentGroup = groupLocal
            .Columns("LY").RowLayoutColumnInfo.ParentGroup = groupLocal
            .Columns("LZ").RowLayoutColumnInfo.ParentGroup = groupLocal

            .Columns("ELM").RowLayoutColumnInfo.ParentGroup = groupElement

        End With
    End Sub

    Private Sub exportToDXF()
        '---------------------------------------------------------------------------------------
        '   NAME:        exportToDXF
        '                export the list of points in the grid as POINT entities to a
        '                dxf file
        '   RESULT:      VOID
        '---------------------------------------------------------------------------------------
        Dim strDXFTemplateFileName As String
        Dim strDXFTemplatePath As String
        Dim sReader As StreamReader
        Dim sWriter As StreamWriter
        Dim inputLine As String
        Dim strFile As String
        Dim sEntHandle As Integer
        Dim index As Integer

        strDXFTemplatePath = Utils.GetTemplateFolder()
        ' A trailing backslash is added so the relative template path can be appended directly.
        If strDXFTemplatePath.EndsWith("\") = False Then
            strDXFTemplatePath = strDXFTemplatePath & "\"
        End If

        strDXFTemplateFileName = strDXFTemplatePath & "Drawing\DXFTemplate.dxf"

        strFile = SelectFileDXFToSave("")
        If strFile <> "" Then
            ' When the template file is missing, nothing is written and the user gets no message.
            If My.Computer.FileSystem.FileExists(strDXFTemplateFileName) Then
                Try
                    ' Passing False overwrites any existing file. Both streams use
                    ' Encoding.Default, so template text is copied in the system code page.
                    sWriter = New StreamWriter(strFile, False, System.Text.Encoding.Default)
                    sReader = New StreamReader(strDXFTemplateFileName, System.Text.Encoding.Default)
                    '
                    Do
                        inputLine = sReader.ReadLine
                        '
                        If inputLine IsNot Nothing Then
                            ' The points are inserted right after the first template line starting
                            ' with "ENTITIES". Every other template line is copied unchanged, so a
                            ' template without that line produces a file with no points.
                            If inputLine.StartsWith("ENTITIES") Then
                                sWriter.WriteLine(inputLine)
                                sWriter.WriteLine("0")

                                ' DXF entity handles (group code 5) are written in hexadecimal and
                                ' numbered from &H3C upward, one per grid row. For example, row 0
                                ' gets "3C" and row 5 gets "41".
                                sEntHandle = &H3C
                                For index = 0 To GridCoords.Rows.Count - 1

                                    ' Each POINT record is preceded by a "0" group code, written
                                    ' once before the loop and again at the end of every record.
                                    ' Codes 10, 20 and 30 carry X, Y and Z, and only the global
                                    ' coordinates are exported.
                                    sWriter.WriteLine("POINT")
                                    sWriter.WriteLine("5")
                                    sWriter.WriteLine(Hex(sEntHandle + index))
                                    ' The owner handle (330) and the layer name (8) are fixed, so
                                    ' every exported point shares the same owner and goes on the
                                    ' INTERSECTION layer.
                                    sWriter.WriteLine("330")
                                    sWriter.WriteLine("1F")
                                    sWriter.WriteLine("100")
                                    sWriter.WriteLine("AcDbEntity")
                                    sWriter.WriteLine("8")
                                    sWriter.WriteLine("INTERSECTION")
                                    sWriter.WriteLine("100")
                                    sWriter.WriteLine("AcDbPoint")
                                    sWriter.WriteLine("10")
                                    ' Double.ToString follows the current culture, so a comma
                                    ' decimal separator becomes a dot, which DXF requires. For
                                    ' example, "12,5" is written as "12.5".
                                    sWriter.WriteLine(GridCoords.Rows(index).Cells("GX").Value.ToString.Replace(",", "."))
                                    sWriter.WriteLine("20")
                                    sWriter.WriteLine(GridCoords.Rows(index).Cells("GY").Value.ToString.Replace(",", "."))
                                    sWriter.WriteLine("30")
                                    sWriter.WriteLine(GridCoords.Rows(index).Cells("GZ").Value.ToString.Replace(",", "."))

                                    sWriter.WriteLine("0")

                                Next

                            Else
                                sWriter.WriteLine(inputLine)
                            End If
                        End If
                    Loop While inputLine IsNot Nothing
                    sReader.Close()
                    ' The writer is closed after the whole template has been copied, so the output
                    ' is complete only once Close runs.
                    sWriter.Close()
                Catch err As Exception
                    MessageBox.Show(err.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    If sReader IsNot Nothing Then sReader.Close()
                    If sWriter IsNot Nothing Then sWriter.Close()
                End Try
            End If
        End If
    End Sub

    Private Function SelectFileDXFToSave(ByVal strSuggestedFile As String) As String
        '---------------------------------------------------------------------------------------
        '   NAME:        SelectFileDXFToSave
        '                Open the dialog box and select the folder and insert the file name for 
        '                the points to export as dxf file.
        '   RESULT:      STRING
        '
        '   PARAMETERS:
        '                strSuggestedFile     STRING
        '
        '   MODIFICHE : created      17/06/2013
        '---------------------------------------------------------------------------------------

        Dim objFileSelection As New SaveFileDialog

        objFileSelection.FileName = strSuggestedFile
        objFileSelection.RestoreDirectory = True
        objFileSelection.Title = "IPROGetCoordinates - Select DXF file to save"
        objFileSelection.Filter = "DXF files (*.dxf)|*.dxf"

        If objFileSelection.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Copy the selected file name
            Return objFileSelection.FileName
        Else
            ' No file selected in the open file dialog
            Return ""
        End If
    End Function

    Private Function SelectFileExcelToSave(ByVal strSuggestedFile As String) As String
        '
        '   NAME:           SelectFileExcelToSave

        '                   OBJECT -
        '                   Open the dialog box and select the folder and insert the file name for 
        '                   the grid to export as excel xls file.
        '
        '   PARAMETERS:     strSuggestedFile (String) - Suggested string to be reported into the File Name
        '                   box inside the opening dialog box.
        '   OUTPUT:         String - Name of the Excel file (including path) to be created.  If the "Cancel"
        '                   option is pushed inside the dialog box the procedure is terminated and an empty
        '                   string will be returned.
        '
        Dim objFileSelection As New SaveFileDialog

        objFileSelection.FileName = strSuggestedFile
        objFileSelection.RestoreDirectory = True
        objFileSelection.Title = "IPROGetCoordinates - Select XLS file to save"
        objFileSelection.Filter = "MSExcel files (*.xls)|*.xls"

        If objFileSelection.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Copy the selected file name
            Return objFileSelection.FileName
        Else
            ' No file selected in the open file dialog
            Return ""
        End If
    End Function

End Class
