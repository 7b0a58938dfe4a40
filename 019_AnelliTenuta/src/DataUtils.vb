' Fills Windows Forms combo boxes and looks up single records from the registry and from plain
' text data files. Each routine opens its own StreamReader, reads line by line, skips lines
' starting with "#", and splits the rest on "|", ";", "=" or a tab. No state is shared between
' calls, but the diameter routines chain through their parameters: a shaft diameter from
' populateComboShaftDiameter selects torus diameters, the pair selects a code in
' FindCodeUsingDiameters, and GetComponentData returns that code's row. The Boolean functions
' return False unless a branch sets the function name or returns True, so False can mean a missing
' file, a missing match or an exception.
Imports ICAOCommon

Module DataUtils
    ''' <summary>
    ''' Lists the standards named by registry values Norme#0, Norme#1 and so on, stopping at the
    ''' first index whose value is missing or empty. Numbering must have no gaps: with Norme#0 and
    ''' Norme#2 only Norme#0 is listed. If the key itself is absent, "DIN" is the only entry. The
    ''' result is True unless an exception is raised.
    ''' </summary>
    Public Function populateComboNorme(cCombo As Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        Try
            'recuperare prima il folder delle librerie
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
            If regKey IsNot Nothing Then
                Dim idx As Integer = 0
                While True
                    Dim strNorme As String = ""
                    ' A missing value comes back as Nothing, and VB compares Nothing equal to "",
                    ' so the Else branch ends the loop.
                    strNorme = CType(regKey.GetValue("Norme#" & CStr(idx)), String)
                    If strNorme <> "" Then
                        cCombo.Items.Add(strNorme)
                    Else
                        Exit While
                    End If
                    idx = idx + 1
                End While
                ' The key is closed only on this path; when regKey is Nothing there is nothing to
                ' close.
                regKey.Close()
            Else
                cCombo.Items.Add("DIN")
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills the combo with NormativeData objects from the section of an INI-style file whose
    ''' header is "[iIDComp]". The result is True only if at least one row was added, so a missing
    ''' section or a section with no usable rows gives False, as does any exception.
    ''' </summary>
    Public Function populateComboNormative(strPathFileINI As String, iIDComp As Integer, cCombo As Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strPathFileINI) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strPathFileINI, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim bFound As Boolean = False
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        ' The header must begin the line with no leading spaces, because this
                        ' search does not trim. The closing bracket makes the match exact: for
                        ' iIDComp = 1, a line starting with "[12]" fails, since its third
                        ' character is "2" rather than "]".
                        If strTmp.StartsWith("[" & CStr(iIDComp) & "]") Then
                            bFound = True
                            Exit Do
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                If bFound Then
                    Do
                        strTmp = objReader.ReadLine()
                        If Not strTmp Is Nothing Then
                            strTmp = strTmp.Trim()
                            ' Inside the section, lines are trimmed first, so indented comment
                            ' lines are skipped and an indented "[" header still ends the section.
                            If strTmp.StartsWith("#") = False Then
                                If strTmp.StartsWith("[") = False Then
                                    strTmp = strTmp.Replace(Chr(9), "")
                                    ' Only rows with exactly three "|" fields are used. "A|B|C"
                                    ' becomes NormativeData("B", "A", "C", ""), so the second
                                    ' field is passed first. Rows with two or four fields are
                                    ' skipped without ending the section.
                                    Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                    If values.Length = 3 Then
                                        cCombo.Items.Add(New NormativeData(values(1), values(0), values(2), ""))
                                        populateComboNormative = True
                                    End If
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
                    Loop While Not strTmp Is Nothing
                End If
                objReader.Close()
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Finds the row in IPRO_BOM.INI whose first field equals strINIFile (ignoring case) and whose
    ''' fourth field has the numeric value iIDComp, and returns its part number and description
    ''' through the ByRef arguments. strPathINIFile is joined directly to the file name, so it must
    ''' already end with a path separator. The result is True only when a row matches. On a miss
    ''' both ByRef strings keep the values they had on entry.
    ''' </summary>
    Public Function GetPartNumberAndDescription(strPathINIFile As String, strINIFile As String, iIDComp As Integer, ByRef strPN As String, ByRef strDescr As String) As Boolean
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {";"c}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If strTmp.StartsWith("#") = False Then
                            ' Empty fields are removed before counting, so a row with a blank part
                            ' number has only three fields and is skipped; a fifth field names the
                            ' custom-property file that GetCustomDefined reads.
                            Dim values As String() = strTmp.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                            If values.Length > 3 Then
                                ' Val reads only the leading number, so a fourth field of " 7 " or
                                ' "7abc" matches iIDComp = 7. The file name comparison is on
                                ' trimmed, upper-cased text.
                                If values(0).Trim().ToUpper = strINIFile.ToUpper And Val(values(3)) = iIDComp Then
                                    strDescr = values(2).Trim()
                                    strPN = values(1).Trim()
                                    GetPartNumberAndDescription = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                ' Read errors are shown to the user rather than returned. The function then
                ' returns False unless a match had already been set.
                MessageBox.Show(ex.ToString(), "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Uses the same IPRO_BOM.INI row lookup as GetPartNumberAndDescription, then reads the file
    ''' named in that row's fifth field, taken from the same folder, as "title=value" pairs. It
    ''' copies these into tCustoms starting at iStartIndex. iStartIndex is passed ByVal, so the
    ''' caller cannot see how far the writes went. The result is True if at least one pair was
    ''' counted.
    ''' </summary>
    Public Function GetCustomDefined(strPathINIFile As String, strINIFile As String, iIDComp As Integer, ByRef tCustoms() As tCustomData, iStartIndex As Integer) As Boolean
        If My.Computer.FileSystem.FileExists(strPathINIFile & "IPRO_BOM.INI") = True Then
            Dim strCustomFile As String = ""
            Try
                Dim objReader As New System.IO.StreamReader(strPathINIFile & "IPRO_BOM.INI", System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {";"c}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If strTmp.StartsWith("#") = False Then
                            Dim values As String() = strTmp.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                            If values.Length > 3 Then
                                ' Only the first matching row is used. If it has no fifth field,
                                ' strCustomFile stays empty and no custom data is read.
                                If values(0).Trim().ToUpper = strINIFile.ToUpper And Val(values(3)) = iIDComp Then
                                    If values.Length > 4 Then
                                        strCustomFile = values(4).Trim()
                                    End If
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
                If strCustomFile <> "" Then
                    If My.Computer.FileSystem.FileExists(strPathINIFile & strCustomFile) Then
                        objReader = New System.IO.StreamReader(strPathINIFile & strCustomFile, System.Text.Encoding.Default)
                        separators = New Char() {"="c}
                        Do
                            strTmp = objReader.ReadLine()
                            If Not strTmp Is Nothing Then
                                strTmp = strTmp.Replace(Chr(9), "")
                                If strTmp.StartsWith("#") = False Then
                                    ' Empty pieces are dropped, so "Key=" gives one field and is
                                    ' skipped. "Key=A=B" gives three fields; only "A" is kept as
                                    ' the value.
                                    Dim values As String() = strTmp.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                                    If values.Length > 1 Then
                                        ' The array grows when the write position reaches its last
                                        ' slot. For example, with tCustoms(0 To 9) and iStartIndex
                                        ' = 9, ReDim Preserve makes it tCustoms(0 To 18), adding
                                        ' nine slots. Because tCustoms is ByRef, the caller's
                                        ' array is replaced by the larger one.
                                        If iStartIndex = tCustoms.Length - 1 Then
                                            ReDim Preserve tCustoms(iStartIndex + 9)
                                        End If
                                        ' An entry already holding the same title keeps its
                                        ' current value. The index still advances, so the file's
                                        ' line order maps one-to-one onto array slots.
                                        If tCustoms(iStartIndex).strTitle <> values(0).Trim() Then
                                            tCustoms(iStartIndex).strTitle = values(0).Trim()
                                            tCustoms(iStartIndex).strValue = values(1).Trim()
                                        End If
                                        iStartIndex = iStartIndex + 1
                                        GetCustomDefined = True
                                    End If
                                End If
                            End If
                        Loop While Not strTmp Is Nothing
                        objReader.Close()
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Finds the row of a ";"-separated material file whose first field equals strMaterial exactly,
    ''' with case and spaces counting. It returns that row's part number and description. Rows must
    ''' have exactly three fields. Exceptions are swallowed, so a read error looks the same as no
    ''' match: the result is False.
    ''' </summary>
    Public Function GetMaterialInfo(strPathMatFile As String, strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
        If My.Computer.FileSystem.FileExists(strPathMatFile) Then
            Try
                Dim objReader As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {";"c}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False Then
                            Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                            If values.Length = 3 Then
                                If values(0) = strMaterial Then
                                    strDescr = values(2).Trim()
                                    strPN = values(1).Trim()
                                    GetMaterialInfo = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Lists the first "|" field of every data row, collapsing only consecutive repeats. Rows with
    ''' first fields Steel, Steel, Brass, Steel give the items Steel, Brass, Steel, so the file must
    ''' be grouped by that field to list each material once.
    ''' </summary>
    Public Function populateComboMaterial(strFileData As String, cCombo As Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Dim strPrevType As String = ""
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If Not strTmp Is Nothing Then
                            If strTmp.StartsWith("#") = False Then
                                Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                ' A blank line splits into a single empty field and is skipped
                                ' here. A field of only spaces passes this test, because it is
                                ' trimmed only afterwards.
                                If values(0) <> "" Then
                                    If values(0).Trim() <> strPrevType Then
                                        cCombo.Items.Add(values(0).Trim())
                                        strPrevType = values(0).Trim()
                                        populateComboMaterial = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Lists the second "|" field of each data row, collapsing consecutive repeats the same way
    ''' populateComboMaterial does. Lines starting with "&lt;", such as a unit header, are skipped
    ''' along with comment lines.
    ''' </summary>
    Public Function populateComboShaftDiameter(strFileData As String, cCombo As Windows.Forms.ComboBox) As Boolean

        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Dim strPrevValue As String = ""
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If Not strTmp Is Nothing Then
                            If strTmp.StartsWith("#") = False And strTmp.StartsWith("<") = False Then
                                Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                ' Rows with no "|" have one field and are ignored, so they do not
                                ' stop the scan.
                                If values.Length > 1 Then
                                    If values(1).Trim() <> "" Then
                                        If values(1).Trim() <> strPrevValue Then
                                            cCombo.Items.Add(values(1).Trim())
                                            strPrevValue = values(1).Trim()
                                            populateComboShaftDiameter = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Lists the third field of every row whose trimmed second field equals strShaftDiam. The
    ''' comparison is on text, so "20" and "20.0" do not match. Passing the trimmed text that
    ''' populateComboShaftDiameter listed matches its rows.
    ''' </summary>
    Public Function populateComboTorusDiameter(strFileData As String, strShaftDiam As String, cCombo As Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If Not strTmp Is Nothing Then
                            If strTmp <> "" Then
                                If strTmp.StartsWith("#") = False And strTmp.StartsWith("<") = False Then
                                    Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                    ' A non-blank line with no "|" has no second field, so
                                    ' indexing it raises an exception. The Catch then returns
                                    ' False and keeps the items added up to that point.
                                    If values(1).Trim() = strShaftDiam Then
                                        cCombo.Items.Add(values(2).Trim())
                                        populateComboTorusDiameter = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Returns the first field (the code) of the row with index iIdx among the rows matching both
    ''' diameters, counting from zero. With matches X, Y, Z: iIdx = 0 gives X and iIdx = 1 gives Y.
    ''' If there are fewer matches than iIdx + 1, for example iIdx = 5 with only X and Y, the last
    ''' match (Y) is returned. The result is "" when nothing matches, the file is missing or reading
    ''' fails.
    ''' </summary>
    Public Function FindCodeUsingDiameters(strFileData As String, strShaftDiam As String, strTorusDiam As String, iIdx As Integer) As String
        Dim iCurrentDuplicate As Integer = 0
        Dim strCode As String = ""
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        strTmp = strTmp.Replace(Chr(9), "")
                        If Not strTmp Is Nothing Then
                            If strTmp <> "" Then
                                If strTmp.StartsWith("#") = False And strTmp.StartsWith("<") = False Then
                                    Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                    If values(1).Trim() = strShaftDiam And values(2).Trim() = strTorusDiam Then
                                        ' The count is increased before the comparison, so after
                                        ' the first match it is 1, which exceeds iIdx = 0.
                                        iCurrentDuplicate = iCurrentDuplicate + 1
                                        strCode = values(0).Trim()
                                        If iCurrentDuplicate > iIdx Then
                                            ' Leaving the loop here still reaches the reader Close
                                            ' call, and strCode keeps the code just found.
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                strCode = ""
            End Try
        End If
        Return strCode
    End Function

    ''' <summary>
    ''' Returns the second field of a row, as trimmed text. With bEqual set, it returns the first
    ''' row whose value equals dDiam rounded to two decimals; for example 22.004 rounds to 22 and
    ''' matches a field of "22". Otherwise it returns the largest value not above dDiam, scanning
    ''' rows that must be in ascending order.
    ''' </summary>
    Public Function FindShaftDiameter(strFileData As String, dDiam As Double, bEqual As Boolean) As String
        Dim strCode As String = ""
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                ' The starting difference is larger than any real gap, so the first value not
                ' above dDiam is always taken.
                Dim dDiff As Double = 10 ^ 18

                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False And strTmp.StartsWith("<") = False Then
                            Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                            ' Only the first field is tested for emptiness. The value read is the
                            ' second field, and Val of a missing or empty field counts as 0.
                            If values(0) <> "" Then
                                If bEqual Then
                                    Debug.Print(values(1))
                                    If Val(values(1)) = System.Math.Round(dDiam, 2) Then
                                        strCode = values(1).Trim()
                                        Exit Do
                                    End If
                                Else
                                    ' A value above dDiam gives a negative difference, which
                                    ' always passes this test. The Else branch then ends the scan.
                                    ' For dDiam = 23 with rows 20, 22, 25: 20 is kept (difference
                                    ' 3), 22 replaces it (difference 1), and 25 stops the loop, so
                                    ' "22" is returned.
                                    If dDiam - Val(values(1)) < dDiff Then
                                        If Val(values(1)) <= dDiam Then
                                            dDiff = dDiam - Val(values(1))
                                            strCode = values(1).Trim()
                                        Else
                                            Exit Do
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                strCode = ""
            End Try
        End If
        Return strCode
    End Function
    ''' <summary>
    ''' Returns, through strValues, every "|" field of the first row whose trimmed first field
    ''' equals strCode. Fields are not trimmed, but tabs are removed. It also reports in iUnit the
    ''' unit given by any "&lt;UNIT&gt;" line read before that row. The unit starts as millimetres,
    ''' so a file without a unit line, or with the unit line after the matching row, reports
    ''' millimetres. The result is True only when the code is found.
    ''' </summary>
    Public Function GetComponentData(strPathFile As String, strCode As String, ByRef iUnit As ICAOCommon.UnitUtils.ICUnit, ByRef strValues() As String) As Boolean
        iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Dim strTmpUnit As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False Then
                            If strTmp.StartsWith("<UNIT>") = False Then
                                strTmp = strTmp.Replace(Chr(9), "")
                                Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                                If values(0).Trim() = strCode Then
                                    strValues = values
                                    GetComponentData = True
                                    Exit Do
                                End If
                            Else
                                ' Text after the tag is trimmed and compared in upper case:
                                ' "<UNIT> MM" selects millimetres. An unknown word leaves the unit
                                ' as it was.
                                strTmpUnit = strTmp.Replace("<UNIT>", "")
                                If strTmpUnit.Trim() = "INCHES" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_INCHES
                                ElseIf strTmpUnit.Trim() = "MILLIMETERS" Or strTmpUnit.Trim() = "MM" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
                                ElseIf strTmpUnit.Trim() = "FEET" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_FEET
                                End If
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns the unit from the first "&lt;UNIT&gt;" line, with millimetres as the default when
    ''' the file, the line or a known word is missing. It reads no further than that line.
    ''' </summary>
    Public Function GetUnitOfMeasure(strPathFile As String) As ICAOCommon.UnitUtils.ICUnit
        Dim iUnit As UnitUtils.ICUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {"|"c}
                Dim strTmp As String
                Dim strTmpUnit As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False Then
                            If strTmp.StartsWith("<UNIT>") Then
                                strTmpUnit = strTmp.Replace("<UNIT>", "")
                                If strTmpUnit.Trim() = "INCHES" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_INCHES
                                ElseIf strTmpUnit.Trim() = "MILLIMETERS" Or strTmpUnit.Trim() = "MM" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
                                ElseIf strTmpUnit.Trim() = "FEET" Then
                                    iUnit = UnitUtils.ICUnit.UNIT_FEET
                                End If
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROBearing - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return iUnit
    End Function

    ''' <summary>
    ''' Builds the path of the "Norme" subfolder under Utils.GetNormeFolder, adding a backslash only
    ''' when one is not already there. The returned path has no trailing separator.
    ''' </summary>
    Private Function GetLibraryHoleFolder() As String
        Dim strLibraryFolder As String = Utils.GetNormeFolder
        If strLibraryFolder.EndsWith("\") = False Then strLibraryFolder = strLibraryFolder & "\"
        strLibraryFolder = strLibraryFolder & "Norme"
        Return strLibraryFolder
    End Function

    ''' <summary>
    ''' Lists the first tab-separated field of each non-comment line in Customs\Titles.dat under the
    ''' preferences folder. That is the same folder where populateComboItems reads
    ''' "&lt;title&gt;.dat", so a listed title can be passed to it. The result is True once the
    ''' whole file has been read, even if it lists nothing, and False when the file is missing or
    ''' reading fails.
    ''' </summary>
    Public Function populateGridComboWithCustomNames(cCombo As Windows.Forms.ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strCustomFolder As String = Utils.GetPrefsFolder()
        If strCustomFolder.EndsWith("\") = False Then strCustomFolder = strCustomFolder & "\"
        Dim strFullPath As String = strCustomFolder & "Customs\Titles.dat"
        If My.Computer.FileSystem.FileExists(strFullPath) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFullPath, System.Text.Encoding.Default)
                Dim separators As Char() = New Char() {CChar(Chr(9))}
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False Then
                            Dim values As String() = strTmp.Split(separators, StringSplitOptions.None)
                            ' A blank line adds an empty item, because only "#" lines are skipped.
                            cCombo.Items.Add(values(0).Trim())
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
                populateGridComboWithCustomNames = True
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "IPROHolderRings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Replaces the combo's items with the trimmed lines of Customs\&lt;strTitle&gt;.dat, skipping
    ''' comment lines. Blank lines are added as empty items.
    ''' </summary>
    Public Sub populateComboItems(strTitle As String, cCombo As Windows.Forms.ComboBox)
        Dim strCustomFolder As String = Utils.GetPrefsFolder
        If strCustomFolder.EndsWith("\") = False Then strCustomFolder = strCustomFolder & "\"
        Dim strFullPath As String = strCustomFolder & "Customs\" & strTitle & ".dat"

        If My.Computer.FileSystem.FileExists(strFullPath) = True Then
            Try
                Dim objReader As New System.IO.StreamReader(strFullPath, System.Text.Encoding.Default)
                ' Clearing happens only after the file opens, so a missing file leaves the
                ' previous items in place. Errors are swallowed, which can leave a partly filled
                ' list.
                cCombo.Items.Clear()
                Dim strTmp As String
                Do
                    strTmp = objReader.ReadLine()
                    If Not strTmp Is Nothing Then
                        If strTmp.StartsWith("#") = False Then
                            cCombo.Items.Add(strTmp.Trim())
                        End If
                    End If
                Loop While Not strTmp Is Nothing
                objReader.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
End Module
