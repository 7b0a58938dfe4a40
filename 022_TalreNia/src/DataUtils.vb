' Loads and saves the tab-separated numbering files in the FileNumbering subfolder of the
' numbering folder, plus a category list from the preferences folder. Project.dat holds name and
' value pairs. Serials.dat holds up to six fields per serial: name, numbering target, length, fill
' character, prefix and postfix. SerialsCount.dat holds a project, a serial name and the current
' count. The populate routines fill grids and combo boxes for editing, the Save routines write the
' grids back in the layout the readers expect, and the Get/Set routines look up or update single
' entries, with lines starting with # read as comments.
Imports System.io

Module DataUtils
    ''' <summary>
    ''' Copies each non-comment line of Project.dat into consecutive grid rows, with the first field
    ''' in column 0 and the second in column 1. The grid must already hold at least one row, because
    ''' the first line is written into row 0 before any row is added. After each line, a row is
    ''' appended once the index reaches the row count, so a row is ready for the next line. A line
    ''' without a tab has no second field and throws; the error is shown and the remaining lines are
    ''' not loaded.
    ''' </summary>
    Public Sub populateProjectNumberingGrid(cGrid As DataGridView)
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Project.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Only a # in the very first column marks a comment, so leading whitespace
                        ' makes the line data.
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            cGrid.Rows.Item(iLine).Cells(0).Value = line(0).Trim
                            cGrid.Rows.Item(iLine).Cells(1).Value = line(1).Trim

                            iLine = iLine + 1
                            If (iLine >= cGrid.Rows.Count) Then
                                cGrid.Rows.Add(1)
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from Project.dat, adding one ComboNumbering item per non-comment line
    ''' from its first two trimmed fields. Items are cleared before the file check, so a missing
    ''' file leaves the combo empty.
    ''' </summary>
    Public Sub populateProjectNumberingCombo(cCombo As ComboBox)
        cCombo.Items.Clear()
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Project.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            Dim enumlet As New ComboNumbering(line(0).Trim, line(1).Trim)
                            cCombo.Items.Add(enumlet)
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads Serials.dat into a six-column grid, growing rows the same way as the project grid.
    ''' Two-field lines get length 3 and fill character 0, and lines with four or fewer fields get
    ''' an empty prefix and postfix, matching the defaults in GetSerialNumberProp and
    ''' SaveSerialsData.
    ''' </summary>
    Public Sub populateSerialsNumberingGrid(cGrid As DataGridView)
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Serials.dat"
        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            cGrid.Rows.Item(iLine).Cells(0).Value = line(0).Trim
                            cGrid.Rows.Item(iLine).Cells(1).Value = line(1).Trim
                            ' Optional fields come in pairs: a line with more than two fields must
                            ' also have a fourth, and one with more than four must have a sixth,
                            ' or the index throws and loading stops at that line.
                            If (line.Length > 2) Then
                                cGrid.Rows.Item(iLine).Cells(2).Value = line(2).Trim
                                cGrid.Rows.Item(iLine).Cells(3).Value = line(3).Trim
                            Else
                                cGrid.Rows.Item(iLine).Cells(2).Value = "3"
                                cGrid.Rows.Item(iLine).Cells(3).Value = "0"
                            End If

                            If (line.Length > 4) Then
                                cGrid.Rows.Item(iLine).Cells(4).Value = line(4).Trim
                                cGrid.Rows.Item(iLine).Cells(5).Value = line(5).Trim
                            Else
                                cGrid.Rows.Item(iLine).Cells(4).Value = ""
                                cGrid.Rows.Item(iLine).Cells(5).Value = ""
                            End If

                            iLine = iLine + 1
                            If (iLine >= cGrid.Rows.Count) Then
                                cGrid.Rows.Add(1)
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works like the project combo but reads Serials.dat, and only the name and second field go
    ''' into each item.
    ''' </summary>
    Public Sub populateSerialsNumberingCombo(cCombo As ComboBox)
        cCombo.Items.Clear()
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Serials.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            Dim enumlet As New ComboNumbering(line(0).Trim, line(1).Trim)
                            cCombo.Items.Add(enumlet)
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the second field of the first Serials.dat line whose trimmed name equals
    ''' strSerialName. Val takes the leading number, so 100 gives 100 and 12abc gives 12. The result
    ''' stays 0 when the file is missing, no line matches or reading fails.
    ''' </summary>
    Public Function GetSerialNumberStart(strSerialName As String) As Integer
        Dim res As Integer = 0
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Serials.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                Dim srName, srVal As String
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            srName = line(0).Trim
                            srVal = Val(line(1).Trim)
                            If (srName = strSerialName) Then
                                res = CInt(srVal)
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return res
    End Function

    ''' <summary>
    ''' Fills the formatting settings for one serial from its first matching Serials.dat line.
    ''' Length and fill character are reset to 3 and 0 before the search. strPrefix and strPostFix
    ''' are only assigned when the line has more than four fields, so otherwise they keep the
    ''' caller's values.
    ''' </summary>
    Public Sub GetSerialNumberProp(strSerialName As String, ByRef iLength As Integer, ByRef strFillChar As String, ByRef strPrefix As String, ByRef strPostFix As String)
        iLength = 3
        strFillChar = "0"
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\Serials.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                Dim srName As String
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            srName = line(0).Trim
                            If (srName = strSerialName) Then
                                If (line.Length > 2) Then
                                    ' Val ignores surrounding spaces, so the length field needs no
                                    ' trim, and non-numeric text gives a length of 0.
                                    iLength = Val(line(2))
                                    strFillChar = line(3).Trim
                                    ' Only one fill character is used, so a stored 00 becomes 0.
                                    If (strFillChar.Length > 1) Then
                                        strFillChar = strFillChar.Substring(0, 1)
                                    End If
                                End If

                                If (line.Length > 4) Then
                                    strPrefix = line(4).Trim
                                    strPostFix = line(5).Trim
                                End If
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes each grid row with a non-empty first cell to Project.dat as name, tab, value. EndEdit
    ''' first commits a cell still being edited so its text is saved. An unset cell compares equal
    ''' to an empty string in VB, so the spare row the loader appends is skipped.
    ''' </summary>
    Public Sub SaveProjectData(cGrid As DataGridView)
        Dim dirName As String = GetNumberingFolder() + "\FileNumbering\"
        If (Not System.IO.Directory.Exists(dirName)) Then
            System.IO.Directory.CreateDirectory(dirName)
        End If

        Dim strFilename As String = dirName + "\Project.dat"
        cGrid.EndEdit()

        Try
            ' CreateText creates or empties the file. It is then reopened without append in
            ' Encoding.Default, the encoding all the readers here use.
            Dim objWriter As StreamWriter = File.CreateText(strFilename)
            objWriter.Flush()
            objWriter.Close()
            objWriter = New StreamWriter(strFilename, False, System.Text.Encoding.Default)
            Dim iLine As Integer
            For iLine = 0 To cGrid.Rows.Count - 1
                If (cGrid.Rows.Item(iLine).Cells(0).Value <> "") Then
                    objWriter.Write(cGrid.Rows.Item(iLine).Cells(0).Value.ToString)
                    objWriter.Write(Chr(9))
                    objWriter.Write(cGrid.Rows.Item(iLine).Cells(1).Value.ToString)
                    objWriter.WriteLine()
                End If
            Next iLine
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "TalreNia - File Writing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each named grid row to Serials.dat as six tab-separated fields, replacing empty cells
    ''' with the loader's defaults. Every saved line therefore has all six fields and reloads
    ''' through the longer branches of the readers.
    ''' </summary>
    Public Sub SaveSerialsData(cGrid As DataGridView)
        Dim dirName As String = GetNumberingFolder() + "\FileNumbering\"
        If (Not System.IO.Directory.Exists(dirName)) Then
            System.IO.Directory.CreateDirectory(dirName)
        End If

        Dim strFilename As String = dirName + "\Serials.dat"
        cGrid.EndEdit()

        Try
            Dim objWriter As StreamWriter = File.CreateText(strFilename)
            objWriter.Flush()
            objWriter.Close()
            objWriter = New StreamWriter(strFilename, False, System.Text.Encoding.Default)
            Dim iLine As Integer
            Dim iLength As Integer
            Dim strChar, srPrefix, srPostfix, srNumbFor As String
            For iLine = 0 To cGrid.Rows.Count - 1
                If (cGrid.Rows.Item(iLine).Cells(0).Value <> "") Then
                    iLength = 3
                    strChar = "0"
                    ' Length falls back to 3 unless the cell holds a number above zero, so 5 is
                    ' kept while 0, -2 or abc become 3.
                    If (cGrid.Rows.Item(iLine).Cells(2).Value <> "") Then
                        If (Val(cGrid.Rows.Item(iLine).Cells(2).Value) > 0) Then
                            iLength = Val(cGrid.Rows.Item(iLine).Cells(2).Value)
                        End If
                    End If
                    ' The fill character is stored as typed, and GetSerialNumberProp keeps only
                    ' its first character.
                    If (cGrid.Rows.Item(iLine).Cells(3).Value <> "") Then
                        strChar = cGrid.Rows.Item(iLine).Cells(3).Value
                    End If

                    srPrefix = ""
                    srPostfix = ""
                    If (cGrid.Rows.Item(iLine).Cells(4).Value <> "") Then
                        srPrefix = cGrid.Rows.Item(iLine).Cells(4).Value
                    End If
                    If (cGrid.Rows.Item(iLine).Cells(5).Value <> "") Then
                        srPostfix = cGrid.Rows.Item(iLine).Cells(5).Value
                    End If

                    srNumbFor = ""
                    If (cGrid.Rows.Item(iLine).Cells(1).Value <> "") Then
                        srNumbFor = cGrid.Rows.Item(iLine).Cells(1).Value
                    End If

                    objWriter.Write(cGrid.Rows.Item(iLine).Cells(0).Value.ToString)
                    objWriter.Write(Chr(9))
                    objWriter.Write(srNumbFor)
                    objWriter.Write(Chr(9))
                    objWriter.Write(iLength)
                    objWriter.Write(Chr(9))
                    objWriter.Write(strChar)
                    objWriter.Write(Chr(9))
                    objWriter.Write(srPrefix)
                    objWriter.Write(Chr(9))
                    objWriter.Write(srPostfix)
                    objWriter.WriteLine()
                End If
            Next iLine
            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "TalreNia - File Writing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the count for a project and serial pair in SerialsCount.dat by matching both
    ''' trimmed fields. It returns -1 when the file is missing, nothing matches or reading fails, so
    ''' an unused pair differs from a stored 0. Data lines need at least three fields, or the lookup
    ''' stops with an error message.
    ''' </summary>
    Public Function GetSerialNumberCount(strProjectName As String, strSerialsName As String) As Integer
        Dim res As Integer = -1
        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\SerialsCount.dat"

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim spSep() As Char = {Chr(9)}
                Dim strLine As String
                Dim iLine As Integer
                Dim srCaller, srUsage, srVal As String
                iLine = 0
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                            srCaller = line(0).Trim
                            srUsage = line(1).Trim
                            srVal = line(2).Trim
                            If (srCaller = strProjectName And srUsage = strSerialsName) Then
                                res = Val(srVal)
                                Exit Do
                            End If
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "TalreNia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return res
    End Function

    ''' <summary>
    ''' Stores a count by rewriting SerialsCount.dat. The current file is renamed to
    ''' SerialsCount.bak and copied back line by line, with every line for the pair replaced by the
    ''' new count. Lines starting with # are not carried over. There is no error handling here, so
    ''' failures reach the caller.
    ''' </summary>
    Public Sub SetSerialNumberCount(strProjectName As String, strSerialsName As String, iCount As Integer)
        Dim dirName As String = GetNumberingFolder() + "\FileNumbering\"
        If (Not System.IO.Directory.Exists(dirName)) Then
            System.IO.Directory.CreateDirectory(dirName)
        End If

        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\SerialsCount.dat"
        Dim strBACKFilename As String = GetNumberingFolder() + "\FileNumbering\SerialsCount.bak"

        ' The old backup is removed first because File.Move throws when the destination exists.
        If (System.IO.File.Exists(strBACKFilename)) Then
            System.IO.File.Delete(strBACKFilename)
        End If

        If (System.IO.File.Exists(strFilename)) Then
            System.IO.File.Move(strFilename, strBACKFilename)

            Dim objWriter As StreamWriter = File.CreateText(strFilename)
            objWriter.Flush()
            objWriter.Close()

            objWriter = New StreamWriter(strFilename, False, System.Text.Encoding.Default)
            Dim objReader As New StreamReader(strBACKFilename, System.Text.Encoding.Default)
            Dim spSep() As Char = {Chr(9)}
            Dim strLine As String = ""

            Dim srCaller, srUsage As String
            Dim bFound As Boolean = False
            Do
                strLine = objReader.ReadLine()
                If Not strLine Is Nothing Then
                    If Not strLine.StartsWith("#") Then
                        Dim line As String() = strLine.Split(spSep, System.StringSplitOptions.None)
                        srCaller = line(0).Trim
                        srUsage = line(1).Trim
                        If (srCaller = strProjectName And srUsage = strSerialsName) Then
                            objWriter.Write(srCaller)
                            objWriter.Write(Chr(9))
                            objWriter.Write(srUsage)
                            objWriter.Write(Chr(9))
                            objWriter.Write(iCount.ToString)
                            objWriter.WriteLine()
                            bFound = True
                        Else
                            ' Other pairs are copied verbatim, without trimming.
                            objWriter.WriteLine(strLine)
                        End If
                    End If
                End If
            Loop Until strLine Is Nothing
            ' If no line matched, the pair is appended; setting project A, serial B to 7 adds A,
            ' tab, B, tab, 7 at the end.
            If (Not bFound) Then
                objWriter.Write(strProjectName)
                objWriter.Write(Chr(9))
                objWriter.Write(strSerialsName)
                objWriter.Write(Chr(9))
                objWriter.Write(iCount.ToString)
                objWriter.WriteLine()
            End If

            objReader.Close()
            objWriter.Flush()
            objWriter.Close()
        Else
            ' Without an existing file there is nothing to merge, so the new file holds just this
            ' pair.
            Dim objWriter As StreamWriter = File.CreateText(strFilename)
            objWriter.Flush()
            objWriter.Close()

            objWriter = New StreamWriter(strFilename, False, System.Text.Encoding.Default)
            objWriter.Write(strProjectName)
            objWriter.Write(Chr(9))
            objWriter.Write(strSerialsName)
            objWriter.Write(Chr(9))
            objWriter.Write(iCount.ToString)
            objWriter.WriteLine()
            objWriter.Flush()
            objWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo from Categories.dat in the preferences folder, one trimmed item per
    ''' non-comment line. An empty first item lets no category be chosen and is the only item when
    ''' the file is missing. Read errors are ignored, keeping the items added before the failure.
    ''' </summary>
    Public Sub populateCategoryCombo(cCombo As ComboBox)
        Dim strFilename As String = GetPrefsFolder() + "\Categories.dat"
        cCombo.Items.Clear()

        cCombo.Items.Add("")

        If (My.Computer.FileSystem.FileExists(strFilename)) Then
            Try
                Dim objReader As New StreamReader(strFilename, System.Text.Encoding.Default)
                Dim strLine As String
                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            cCombo.Items.Add(strLine.Trim)
                        End If
                    End If
                Loop Until strLine Is Nothing
                objReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

End Module
