' Reads pipe-separated text files, usually from the folder returned by GetLibraryFolder, and
' either loads their rows into WinForms ComboBox and DataGridView controls or looks up one row by
' its position. Each function opens the file with a StreamReader, reads lines until ReadLine
' returns Nothing, skips lines starting with "#", and returns True only when at least one row was
' used. Index files hold five-field rows: populateComboNormative lists them, and GetDataFileName
' and GetCompINIFields count the same rows, so an index matches the position of the combo item.
' Nothing is shared between calls, and every call reads its file again.
Imports Infragistics.Win.UltraWinEditors
Imports ICAOCommon

Friend Module DataUtils

  ''' <summary>
  ''' Populate Combobox according to Component INI file
  ''' </summary>
  ''' <param name="strFileINI">File to read</param>
  ''' <returns>True if at least one row is readed</returns>
  Public Function populateComboNormative(ByVal strFileINI As String, ByVal cCombo As ComboBox) As Boolean
    ' Starts as False, so a missing file or a file with no five-field row returns False and leaves
    ' the combo empty.
    Dim bRes As Boolean

    cCombo.Items.Clear()

    'complete filename
    Dim strFullPath As String = GetLibraryFolder()
    ' Adds the separator only when it is missing, so "C:\Lib" and "C:\Lib\" both give "C:\Lib\"
    ' plus the file name.
    If Not strFullPath.EndsWith("\") Then strFullPath += "\"
    Dim strPathFileINI As String = strFullPath + strFileINI


    If My.Computer.FileSystem.FileExists(strPathFileINI) Then

      Dim sSr As System.IO.StreamReader
      Dim seps As Char() = {"|"}
      Dim sRow As String
      Try
        ' Encoding.Default reads the file in the system's ANSI code page.
        sSr = New System.IO.StreamReader(strPathFileINI, System.Text.Encoding.Default)
        Dim strValues() As String
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              strValues = sRow.Split(seps, StringSplitOptions.None)
              ' Split with StringSplitOptions.None keeps empty fields, so "a||c|d|e" still has
              ' five fields, while a row with four or six fields is skipped silently.
              If strValues.Length = 5 Then
                ' LibraryData gets the raw fields without trimming, unlike the lookup functions
                ' below, which trim.
                cCombo.Items.Add(New LibraryData(strValues(0), strValues(1), strValues(2), strValues(3), strValues(4)))
                bRes = True
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
        ' Rows added before the exception stay in the combo, but the function still returns False.
        bRes = False
      End Try
    End If

    populateComboNormative = bRes
  End Function

  ''' <summary>
  ''' strFileData is used as the full path, with no library folder prepended.
  ''' </summary>
  Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
    Dim bRes As Boolean

    cCombo.Items.Clear()
    If My.Computer.FileSystem.FileExists(strFileData) Then

      Dim sSr As System.IO.StreamReader
      Dim sRow As String
      Dim seps As Char() = {"|"}
      Try
        sSr = New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
        Dim strValues() As String
        Dim strPrecMat As String = ""
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            ' Removes tabs anywhere in the line before the prefix checks, so tab-indented lines
            ' are treated like unindented ones.
            sRow = sRow.Replace(ControlChars.Tab, "")
            If Not sRow Is Nothing Then
              ' Skips comments, "@" lines and the "<UNIT>" line, leaving only material rows.
              If Not sRow.StartsWith("#") And Not sRow.StartsWith("@") And Not sRow.StartsWith("<UNIT>") Then
                strValues = sRow.Split(seps, StringSplitOptions.None)
                ' A blank line splits into one empty field and is skipped here.
                If strValues(0) <> "" Then
                  ' Skips only consecutive repeats: names A, A, B, A add the items A, B, A,
                  ' because strPrecMat holds only the last name added.
                  If strValues(0).Trim() <> strPrecMat Then
                    ' Needs at least three fields, or the IndexOutOfRangeException is caught and
                    ' the function returns False. Val reads the leading number with "." as the
                    ' decimal point, so "7.85" gives 7.85 and "abc" gives 0.
                    cCombo.Items.Add(New MaterialData(strValues(0).Trim(), Val(strValues(1)), strValues(2).Trim()))
                    strPrecMat = strValues(0).Trim()
                    bRes = True
                  End If
                End If
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
        If sSr IsNot Nothing Then sSr.Close()
        bRes = False
      End Try
    End If
    populateComboMaterial = bRes
  End Function

  Public Function populateGridData(ByVal strFileData As String, ByVal cGrid As DataGridView, ByRef iUnit As ICAOCommon.UnitUtils.ICUnit) As Boolean
    Dim bRes As Boolean
    ' Millimeters is the result when the file has no "<UNIT>" line or names an unknown unit.
    iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
    With cGrid
      ' Two columns are the default layout; a header line in the file replaces this count.
      .ColumnCount = 2
      .ColumnHeadersVisible = True
      .RowHeadersVisible = False
      'set change column order
      .AllowUserToOrderColumns = False
      'set change column size
      .AllowUserToResizeColumns = False
      'set change row size
      .AllowUserToResizeRows = False
      'set no allow add rows from user
      .AllowUserToAddRows = False

      'complete filename
      Dim strFullPath As String = GetLibraryFolder()
      If Not strFullPath.EndsWith("\") Then strFullPath += "\"
      Dim strPathFileData As String = strFullPath + strFileData
      If My.Computer.FileSystem.FileExists(strPathFileData) Then

        Dim sSr As System.IO.StreamReader
        Dim seps As Char() = {"|"}
        Dim sRow As String


        Try
          sSr = New System.IO.StreamReader(strPathFileData, System.Text.Encoding.Default)
          Dim strValues() As String
          Dim iCount As Integer = 0
          Do
            sRow = sSr.ReadLine
            If Not sRow Is Nothing Then
              If Not sRow.StartsWith("#") Then

                'INTESTAZIONE COLONNE, UNITA' DI MISURA
                If sRow.StartsWith("<") Then
                  If sRow.StartsWith("<UNIT>") Then
                    ' The text after the tag is compared trimmed and case-sensitively, so "<UNIT>
                    ' INCHES" sets inches, while "<UNIT>inches" leaves the previous unit.
                    Dim strConversionFactor As String = sRow.Replace("<UNIT>", "")
                    If strConversionFactor.Trim = "INCHES" Then
                      iUnit = UnitUtils.ICUnit.UNIT_INCHES
                    ElseIf strConversionFactor.Trim = "MILLIMETERS" Or strConversionFactor.Trim = "MM" Then
                      iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
                    ElseIf strConversionFactor.Trim = "FEET" Then
                      iUnit = UnitUtils.ICUnit.UNIT_FEET
                    End If
                  Else
                    ' For a header such as "<DN|@OD|WT>" the brackets are removed and three
                    ' columns are made: DN, OD and WT. OD gets Tag "@", which marks that column
                    ' for other code.
                    sRow = sRow.Replace(">", "")
                    sRow = sRow.Replace("<", "")
                    strValues = sRow.Split(seps, StringSplitOptions.None)
                    ' Resetting ColumnCount means a later header line changes the layout for the
                    ' rows that follow it.
                    .ColumnCount = strValues.Length
                    For j As Integer = 0 To strValues.Length - 1
                      If strValues(j).Trim.StartsWith("@") Then
                        .Columns(j).Name = strValues(j).Trim.Replace("@", "")
                        .Columns(j).Tag = "@"
                      Else
                        .Columns(j).Name = strValues(j).Trim
                      End If
                    Next

                  End If

                ElseIf Not sRow.StartsWith("[") Then
                  'READ VALUES
                  strValues = sRow.Split(seps, StringSplitOptions.None)
                  strValues = sRow.Split(seps, StringSplitOptions.None)
                  ' Adds one empty row at the end and then fills its cells by position. If a row
                  ' has fewer fields than there are columns, its last cells stay empty. If it has
                  ' more, the exception is caught and the function returns False.
                  .Rows.Add(1)
                  strValues = sRow.Split(seps, StringSplitOptions.None)
                  For j As Integer = 0 To strValues.Length - 1
                    .Rows(.Rows.Count - 1).Cells(j).Value = strValues(j).Trim
                  Next
                  ' Lines starting with "[" never reach this branch, so they add no rows.
                  bRes = True
                End If
              End If
            End If
          Loop While Not sRow Is Nothing
          sSr.Close()
        Catch ex As Exception
          ' Closes the reader on failure, but rows and columns loaded before the error stay in the
          ' grid.
          If sSr IsNot Nothing Then sSr.Close()
          bRes = False
        End Try
      End If
      ' Refresh runs even when the file is missing, so the cleared two-column layout is still
      ' drawn.
      .Refresh()
    End With
    populateGridData = bRes
  End Function

  ''' <summary>
  ''' Populate Combobox with custom names
  ''' </summary>
  Public Function populateComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
    Dim bRes As Boolean

    cCombo.Items.Clear()

    'complete filename
    Dim strPathFileINI As String = GetPrefsFolder() + "\Customs\Titles.dat"

    ' The path is built by appending "\Customs\Titles.dat" directly, with no trailing-separator
    ' check like the library paths have.
    If My.Computer.FileSystem.FileExists(strPathFileINI) Then

      Dim sSr As System.IO.StreamReader
      ' Fields are tab-separated here, and only the first one is used.
      Dim seps As Char() = {ControlChars.Tab}
      Dim sRow As String
      Try
        sSr = New System.IO.StreamReader(strPathFileINI, System.Text.Encoding.Default)
        Dim strValues() As String
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              strValues = sRow.Split(seps, StringSplitOptions.None)
              ' Every non-comment line adds an item, so a blank line adds an empty string.
              cCombo.Items.Add(strValues(0).Trim())
              bRes = True
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
        ' Errors are shown to the user instead of being returned; bRes keeps its value, so rows
        ' read before the error still give True.
        Windows.Forms.MessageBox.Show(ex.ToString, "IPROLibrary - File Reading", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
      End Try
    End If
    populateComboWithCustomNames = bRes
  End Function

  ''' <summary>
  ''' Returns the trimmed second field of the zero-based iIndex-th five-field row. It returns ""
  ''' when the file is missing, the index is out of range or reading fails.
  ''' </summary>
  Public Function GetDataFileName(ByVal strFileINI As String, ByVal iIndex As Integer) As String
    GetDataFileName = ""
    'complete filename
    Dim strFullPathFileINI As String = GetLibraryFolder()
    If Not strFullPathFileINI.EndsWith("\") Then strFullPathFileINI += "\"
    strFullPathFileINI += strFileINI

    Dim iLoopIndex As Integer = 0

    If My.Computer.FileSystem.FileExists(strFullPathFileINI) Then

      Dim sSr As System.IO.StreamReader
      Dim seps As Char() = {"|"}
      Dim sRow As String
      Try
        sSr = New System.IO.StreamReader(strFullPathFileINI, System.Text.Encoding.Default)
        Dim strValues() As String
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              strValues = sRow.Split(seps, StringSplitOptions.None)
              ' Counts only the non-comment rows that have exactly five fields, the same filter
              ' populateComboNormative uses, so index 2 means the third combo item.
              If strValues.Length = 5 Then
                If iLoopIndex = iIndex Then
                  GetDataFileName = strValues(1).Trim()
                  ' Exit Do still runs the Close call after the loop.
                  Exit Do
                End If
                iLoopIndex += 1
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
      End Try
    End If
  End Function

  ''' <param name="strFileINI">File to read</param>
  ''' <returns>True if at least one row is readed</returns>
  Public Function GetCompINIFields(ByVal strFileINI As String, ByVal iIndex As Integer, ByRef strNormaDescr As String, ByRef strPNSchema As String, ByRef strPNDescr As String, ByRef strFileMat As String) As Boolean
    ' The ByRef outputs are changed only when a matching row is found; otherwise the caller's
    ' values stay as they were.
    GetCompINIFields = False
    'complete filename
    Dim strFullPathFileINI As String = GetLibraryFolder()
    If Not strFullPathFileINI.EndsWith("\") Then strFullPathFileINI += "\"
    strFullPathFileINI += strFileINI

    Dim iLoopIndex As Integer = 0

    If My.Computer.FileSystem.FileExists(strFullPathFileINI) Then

      Dim sSr As System.IO.StreamReader
      Dim seps As Char() = {"|"}
      Dim sRow As String
      Try
        sSr = New System.IO.StreamReader(strFullPathFileINI, System.Text.Encoding.Default)
        Dim strValues() As String
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              strValues = sRow.Split(seps, StringSplitOptions.None)
              If strValues.Length = 5 Then
                ' Returns fields 0, 2, 3 and 4 trimmed. Field 1, the data file name, comes from
                ' GetDataFileName.
                If iLoopIndex = iIndex Then
                  strNormaDescr = strValues(0).Trim()
                  strPNSchema = strValues(2).Trim()
                  strPNDescr = strValues(3).Trim()
                  strFileMat = strValues(4).Trim()
                  GetCompINIFields = True
                  Exit Do
                End If
                iLoopIndex += 1
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
      End Try
    End If
  End Function

  ''' <summary>
  ''' Get info reading component data file combining with INI file fields
  ''' </summary>
  ''' <param name="strFileData">File to read</param>
  ''' <param name="iIdx">Normative row index</param>
  ''' <param name="strMatName">Normative material name</param>
  ''' <param name="dblDensity">Return normative density</param>
  ''' <param name="strTexture">Return block name normative (texture)</param>
  ''' <returns>True if at least one row is readed</returns>
  Public Function GetMaterialInfo(ByVal strFileData As String, ByVal iIdx As Integer, ByRef strMatName As String, ByRef dblDensity As Double, ByRef strTexture As String) As Boolean

    ' Uses strFileData as a full path. A missing file returns False (the function's default value)
    ' and leaves the ByRef outputs unchanged.
    If My.Computer.FileSystem.FileExists(strFileData) Then

      Dim sSr As System.IO.StreamReader
      Dim sRow As String
      Dim seps As Char() = {"|"}
      Dim iLoopIndex As Integer
      Dim strValues() As String
      Try
        iLoopIndex = 0
        sSr = New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            sRow = sRow.Replace(ControlChars.Tab, "")
            If Not sRow Is Nothing Then
              If Not sRow.StartsWith("#") And Not sRow.StartsWith("@") And Not sRow.StartsWith("<UNIT>") Then
                strValues = sRow.Split(seps, StringSplitOptions.None)
                ' Counts every material row with a non-empty first field, including repeated
                ' names. For rows A, A, B, an iIdx of 1 returns the second A, while
                ' populateComboMaterial lists only A and B.
                If strValues(0) <> "" Then
                  If iLoopIndex = iIdx Then
                    strMatName = strValues(0).Trim()
                    ' Val gives 0 when the density field does not start with a number.
                    dblDensity = Val(strValues(1))
                    strTexture = strValues(2).Trim()
                    GetMaterialInfo = True
                    Exit Do
                  End If
                  iLoopIndex += 1
                End If
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
        GetMaterialInfo = False
      End Try
    End If
  End Function

  ''' <summary>
  ''' The function returns False unless at least one value row is added to the combo.
  ''' </summary>
  Public Function populateComboKey(ByVal strFileData As String, ByVal cCombo As ComboBox, ByRef strKeyName As String) As Boolean
    cCombo.Items.Clear()

    'complete filename
    Dim strFullPath As String = GetLibraryFolder()
    If Not strFullPath.EndsWith("\") Then strFullPath += "\"
    Dim strPathFileData As String = strFullPath + strFileData

    If My.Computer.FileSystem.FileExists(strPathFileData) Then

      Dim sSr As System.IO.StreamReader
      Dim seps As Char() = {"|"}
      Dim sRow As String = ""
      Dim iLoopIndex As Integer
      Try
        iLoopIndex = 0
        sSr = New System.IO.StreamReader(strPathFileData, System.Text.Encoding.Default)
        Dim strValues() As String
        Dim strPrecMat As String = ""
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              ' The header's first field becomes strKeyName; if there is more than one header
              ' line, the last one wins.
              If sRow.StartsWith("<") Then
                sRow = sRow.Replace(">", "")
                sRow = sRow.Replace("<", "")
                strValues = sRow.Split(seps, StringSplitOptions.None)
                strKeyName = strValues(0).Trim
              Else
                ' Section lines in square brackets are skipped. Every other row adds its first
                ' field, with no check for duplicates.
                If Not sRow.StartsWith("[") Then
                  strValues = sRow.Split(seps, StringSplitOptions.None)
                  cCombo.Items.Add(strValues(0).Trim())
                  populateComboKey = True
                End If
              End If
            End If
          End If
        Loop While Not sRow Is Nothing
        sSr.Close()
      Catch ex As Exception
        populateComboKey = False
      End Try
    End If
  End Function

  Public Function populateComboSubKey(ByVal strFileData As String, ByVal cCombo As ComboBox, ByVal iIndex As Integer, ByRef strKeyName As String) As Boolean
    cCombo.Items.Clear()

    'complete filename
    Dim strFullPath As String = GetLibraryFolder()
    If Not strFullPath.EndsWith("\") Then strFullPath += "\"
    Dim strPathFileData As String = strFullPath + strFileData

    If My.Computer.FileSystem.FileExists(strPathFileData) Then

      Dim sSr As System.IO.StreamReader
      Dim seps As Char() = {"|"}
      Dim sRow As String = ""
      Dim iLoopIndex, iPos As Integer
      Dim strRow As String = ""
      Try
        iLoopIndex = 0
        sSr = New System.IO.StreamReader(strPathFileData, System.Text.Encoding.Default)
        Dim strValues() As String
        Dim strPrecMat As String = ""
        Do
          sRow = sSr.ReadLine
          If Not sRow Is Nothing Then
            If Not sRow.StartsWith("#") Then
              ' The prefix match is on text, so iIndex 1 also matches a "[SubKey_12]" line. The
              ' first line in the file that matches is used.
              If sRow.StartsWith("[SubKey_" & iIndex) Then
                ' Requires an "=" after the first character; lines without it are skipped, and the
                ' search goes on.
                iPos = sRow.IndexOf("=")
                If iPos > 0 Then
                  strRow = sRow.Substring(iPos + 1).Trim()
                  ' For "[SubKey_2]=Class|150|300" strKeyName becomes "Class" and the combo gets
                  ' "150" and "300".
                  strValues = strRow.Split(seps, StringSplitOptions.None)
                  If strValues.Length > 0 Then
                    strKeyName = strValues(0).Trim()
                    For idx As Integer = 1 To strValues.Length - 1
                      cCombo.Items.Add(strValues(idx).Trim())
                    Next
                    populateComboSubKey = True
                    ' Stops at the first matching line, so later SubKey lines for the same index
                    ' are ignored.
                    Exit Do
                  End If
                End If
              End If
            End If
          End If
        Loop While Not sRow Is Nothing

        sSr.Close()
      Catch ex As Exception
        ' Items added before the exception stay in the combo even though the function returns
        ' False.
        populateComboSubKey = False
      End Try
    End If
  End Function

End Module
