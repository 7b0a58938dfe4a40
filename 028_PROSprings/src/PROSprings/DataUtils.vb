' Reads pipe-delimited text data files line by line, either to fill a ComboBox with the distinct
' values of a column or to find the first row whose numeric keys match and return its other fields
' through ByRef parameters. Every routine opens a StreamReader with the system default encoding,
' skips lines starting with "#" and compares numbers through Val, which reads only a leading
' number with "." as decimal point and gives 0 for text. The spring and BOM lookups build their
' path from GetNormeFolder plus Norme\Springs, and the custom-name routines use GetPrefsFolder
' plus Customs. Most routines return True only when at least one item was added or a row matched,
' and skip a line that fails to parse without stopping the scan.
Imports IPROMain.Utils

Namespace PROSprings
Module DataUtils

    ''' <summary>
    ''' Fills cCombo with the distinct first-column values of the file, in file order; duplicates
    ''' are found with FindStringExact, which ignores case, so "A" and "a" give one item.
    ''' </summary>
    Public Function populateComboDW(ByVal cCombo As ComboBox, ByVal strPathFile As String) As Boolean
        Dim bOk As Boolean
        ' The combo is emptied even when the file is missing, so a missing file leaves an empty
        ' list and returns False.
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        ' Lines starting with "<" are skipped here as well as "#" lines; the
                        ' lookup functions below skip only "#".
                        If line.StartsWith("#") = False And line.StartsWith("<") = False Then  'sta commentata

                            ' Tabs are removed anywhere in the line, not only at the edges, so
                            ' "2\t.5|x" gives the value "2.5".
                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Dim strVal As String = ""
                            Try
                                strVal = arVal1(0).Trim
                                ' A line with an empty first field, such as "|20", adds nothing.
                                If strVal <> "" Then
                                    'verifica che non sia presente nella combo e aggiungilo
                                    If cCombo.FindStringExact(strVal) < 0 Then
                                        cCombo.Items.Add(strVal)
                                        bOk = True
                                    End If
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                ' An error opening or reading the file returns False even if some items were
                ' already added to the combo.
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    ''' <summary>
    ''' Lists the second-column values of the rows whose first column equals dblDw. This lets the
    ''' first-column values listed by populateComboDW act as keys for this list.
    ''' </summary>
    Public Function populateComboD(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal dblDw As Double) As Boolean
        Dim bOk As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        If line.StartsWith("#") = False And line.StartsWith("<") = False Then  'sta commentata

                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Try
                                Dim strVal As String = arVal1(0).Trim
                                ' Val makes the match numeric rather than textual: with dblDw = 2,
                                ' the rows "2|20", "2.0|25" and "2 mm|30" all match. A text first
                                ' field gives 0, so it matches only when dblDw is 0.
                                If Val(strVal) = dblDw Then
                                    'verifica che non sia presente nella combo e aggiungilo
                                    If cCombo.FindStringExact(arVal1(1).Trim) < 0 Then
                                        cCombo.Items.Add(arVal1(1).Trim)
                                        bOk = True
                                    End If
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    'prende i dati da file relativamente a molle compresione 
    Public Function GetCompressionData(ByVal dblDw As Double, ByVal dblD As Double, ByVal iUOM As Integer, _
                                       ByRef dS As Double, ByRef dL0 As Double, ByRef dLn As Double) As Boolean
        Dim bOk As Boolean
        ' iUOM = 0 picks the ".uni" file and any other value picks the "_ENG.dat" file, so both
        ' files must share the same column layout.
        Dim strDataFile As String = GetNormeFolder()
        ' The separator is added only when missing, so a folder given with or without a trailing
        ' "\" yields the same path.
        If strDataFile.EndsWith("\") = False Then strDataFile += "\"
        If iUOM = 0 Then
            strDataFile += "Norme\Springs\Compression.uni"
        Else
            strDataFile += "Norme\Springs\Compression_ENG.dat"
        End If
        ' When the file is missing or no row matches, the ByRef outputs keep whatever values the
        ' caller passed in, so callers must check the return value.
        If My.Computer.FileSystem.FileExists(strDataFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strDataFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        If line.StartsWith("#") = False Then  'sta commentata

                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Try
                                ' Keys are compared as Doubles with exact equality, so the file
                                ' must hold the same value that Val produces from the caller's
                                ' number: "20.0" matches 20, but "19.999" does not.
                                If Val(arVal1(0)) = dblDw And Val(arVal1(1)) = dblD Then
                                    dS = Val(arVal1(2))
                                    dL0 = Val(arVal1(3))
                                    dLn = Val(arVal1(4))
                                    bOk = True
                                    ' The first matching row wins; later rows with the same keys
                                    ' are never read. Exit Do still reaches sr.Close below.
                                    Exit Do
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    'prende i dati da file relativamente a molle trazione
    Public Function GetExtensionData(ByVal dblDw As Double, ByVal dblD As Double, ByVal iUOM As Integer, _
                                     ByRef dLH As Double, ByRef dm As Double, ByRef dL0 As Double, ByRef dLn As Double) As Boolean
        Dim bOk As Boolean
        Dim strDataFile As String = GetNormeFolder()

        If strDataFile.EndsWith("\") = False Then strDataFile += "\"
        If iUOM = 0 Then
            strDataFile += "Norme\Springs\Extension.uni"
        Else
            strDataFile += "Norme\Springs\Extension_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strDataFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strDataFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        If line.StartsWith("#") = False Then  'sta commentata

                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Try
                                ' A row with fewer than six fields cannot return data: indexing
                                ' past the end throws and the inner Catch skips that line.
                                If Val(arVal1(0)) = dblDw And Val(arVal1(1)) = dblD Then
                                    dLH = Val(arVal1(2))
                                    dm = Val(arVal1(3))
                                    dL0 = Val(arVal1(4))
                                    dLn = Val(arVal1(5))
                                    bOk = True
                                    Exit Do
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    'prende i dati da file relativamente a molle torsione
    Public Function GetTorsionData(ByVal dblDw As Double, ByVal dblD As Double, ByVal dblAlfa As Double, ByVal iUOM As Integer, _
                                   ByRef dS As Double, ByRef dLk0 As Double, ByRef dLs As Double, ByRef dAn As Double) As Boolean
        Dim bOk As Boolean
        Dim strDataFile As String = GetNormeFolder()
        If strDataFile.EndsWith("\") = False Then strDataFile += "\"
        If iUOM = 0 Then
            strDataFile += "Norme\Springs\Torsion.uni"
        Else
            strDataFile += "Norme\Springs\Torsion_ENG.dat"
        End If
        If My.Computer.FileSystem.FileExists(strDataFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strDataFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        If line.StartsWith("#") = False Then  'sta commentata

                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Try

                                ' With Dw = 1, D = 10 and Alfa = 90, the row "1|10|2|5|8|90|3"
                                ' gives dS = 2, dLk0 = 5, dLs = 8 and dAn = 3.
                                If Val(arVal1(0)) = dblDw And Val(arVal1(1)) = dblD And Val(arVal1(5)) = dblAlfa Then
                                    dS = Val(arVal1(2))
                                    dLk0 = Val(arVal1(3))
                                    dLs = Val(arVal1(4))
                                    dAn = Val(arVal1(6))
                                    bOk = True
                                    Exit Do
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    'prende i dati delle configurazioni di BOM
    Public Function GetBOMConfigData(ByVal iID As Integer, ByRef strCodeConf As String, ByRef strDescr As String) As Boolean
        Dim bOk As Boolean
        Dim strDataFile As String = GetNormeFolder()
        If strDataFile.EndsWith("\") = False Then strDataFile += "\"
        strDataFile += "Norme\Springs\BOMConfig.ini"
        If My.Computer.FileSystem.FileExists(strDataFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strDataFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        line = line.Trim
                        If line.StartsWith("#") = False Then  'sta commentata

                            line = line.Replace(vbTab, "")
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)

                            Try

                                ' iID is widened to Double for the comparison, so an ID field of
                                ' "3" or "3.0" matches 3. A non-numeric ID field gives 0 and
                                ' matches only iID = 0.
                                If Val(arVal1(0)) = iID Then
                                    strDescr = arVal1(1).Trim
                                    strCodeConf = arVal1(2).Trim
                                    bOk = True
                                    Exit Do
                                End If

                            Catch ex As Exception
                            End Try

                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    ''' <summary>
    ''' The parameter order is reversed here: the file comes first and the combo second. Unlike
    ''' populateComboDW, only consecutive repeats of the first column are dropped: the names A, A,
    ''' B, A give the items A, B, A. The file is expected to be grouped by material.
    ''' </summary>
    Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
        Dim bOk As Boolean
        cCombo.Items.Clear()
        If My.Computer.FileSystem.FileExists(strFileData) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String
                Dim strOld As String = ""


                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        ' The line is not trimmed before the "#" test, so a comment indented with
                        ' tabs is skipped, because the tabs are removed first, but one indented
                        ' with spaces is not.
                        line = line.Replace(vbTab, "")
                        If line Is Nothing = False Then
                            If line.StartsWith("#") = False Then
                                arVal1 = line.Split(delimiter1, StringSplitOptions.None)
                                ' The emptiness check runs on the untrimmed field and the
                                ' comparison on the trimmed one. Because strOld starts as "", a
                                ' leading field of only spaces adds nothing until a real name has
                                ' been read.
                                If arVal1(0) <> "" Then
                                    If arVal1(0).Trim <> strOld Then
                                        cCombo.Items.Add(arVal1(0).Trim)
                                        strOld = arVal1(0).Trim
                                        bOk = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
                bOk = False
            End Try
        End If
        Return bOk

    End Function

    'popola una combo con i nomi dei gruppi utente e gli attributi
    Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
        Dim bOk As Boolean
        cCombo.Items.Clear()
        ' The folder and file name are joined with a fixed "\", so GetPrefsFolder is expected to
        ' return the folder without a trailing separator.
        Dim strFilePath As String = GetPrefsFolder() & "\Customs\Titles.dat"
        If My.Computer.FileSystem.FileExists(strFilePath) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {vbTab}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If Not line Is Nothing Then
                        If line.StartsWith("#") = False Then
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)
                            cCombo.Items.Add(arVal1(0).Trim)
                            bOk = True
                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()
            Catch ex As Exception
                ' This is the only routine that reports a read error to the user; it then returns
                ' True or False depending on whether any item was added before the failure.
                MessageBox.Show(ex.ToString, "IPROSprings - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        Return bOk
    End Function

    'popola le cella combo del grid del foglio
    Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)

        ' The file name comes from strTitle, so a title listed from Titles.dat by
        ' populateGridComboWithCustomNames maps to the file of that name in the same Customs
        ' folder.
        Dim strFilePath As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
        If My.Computer.FileSystem.FileExists(strFilePath) = True Then
            Try

                Dim sr As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
                ' The combo is cleared only after the file opens. A missing or unreadable file
                ' leaves the previous items in place, unlike the other combo routines, which clear
                ' first.
                cCombo.Items.Clear()
                Dim line As String
                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        If line.StartsWith("#") = False Then
                            ' Each non-comment line is added whole and trimmed, with no splitting
                            ' and no duplicate check.
                            cCombo.Items.Add(line.Trim)
                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()
            Catch ex As Exception
            End Try
        End If

    End Sub

    'torna la densita' del materiale richiesto
    Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String) As Double
        Dim dblDensity As Double
        If My.Computer.FileSystem.FileExists(strPathMatFile) = True Then
            Try
                Dim sr As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
                Dim delimiter1 As Char() = {"|"}
                Dim line As String
                Dim arVal1() As String

                Do
                    line = sr.ReadLine()
                    If line IsNot Nothing Then
                        If line.StartsWith("#") = False Then
                            arVal1 = line.Split(delimiter1, StringSplitOptions.None)
                            ' Lines without a "|" are skipped before indexing, so this lookup
                            ' needs no per-line Try.
                            If arVal1.Length > 1 Then
                                If arVal1(0).Trim = strMaterial Then
                                    ' Commas become dots because Val accepts only "." as decimal
                                    ' point: "7,85" becomes 7.85, where Val("7,85") alone would
                                    ' give 7.
                                    dblDensity = Val(arVal1(1).Trim.Replace(",", "."))
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()

            Catch ex As Exception
            End Try
        End If
        Return dblDensity

    End Function
End Module
End Namespace
