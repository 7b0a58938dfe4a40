' Reads the pipe-separated text tables under a "Norme\Grooves" folder to fill combo boxes and to
' look up numeric groove parameters. Every public function builds its path from GetLibraryFolder
' and reads the file line by line with the system default encoding. It skips lines that begin with
' "#" and splits the rest on "|". In Grooves.ini, field 0 is a numeric id and field 1 a normative
' name: populateComboNormative lists the names, populateComboTypes lists the rows of one chosen
' name, and getNormaInfo fetches one row by id. The GetParameter functions take a data file name
' and return values from the first row whose range contains dD. The module holds no fields, so
' each call reopens its file.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Text

Module DataUtils

    ''' <summary>
    ''' Builds the library root from Utils.GetNormeFolder, adding a backslash only when it is
    ''' missing, so both "C:\Data" and "C:\Data\" give "C:\Data\Norme". The result has no trailing
    ''' backslash, which is why callers prepend "\Grooves\".
    ''' </summary>
    Private Function GetLibraryFolder() As String

        GetLibraryFolder = Utils.GetNormeFolder()
        If Not GetLibraryFolder.EndsWith("\") Then
            GetLibraryFolder = GetLibraryFolder & "\"
        End If
        GetLibraryFolder = GetLibraryFolder & "Norme"

    End Function

    ''' <summary>
    ''' Fills cCombo with one NormativeData per distinct name in field 1 of Grooves.ini, taking
    ''' fields 2 and 3 as text and field 4 through Val and CInt. Returns True once any line has at
    ''' least five fields, even if every such line was a duplicate. Returns False when the file is
    ''' missing, when no line qualifies, or when reading throws.
    ''' </summary>
    Public Function populateComboNormative(ByVal cCombo As ComboBox) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & "Grooves.ini"

        ' Clearing comes before the existence check, so a missing file leaves the combo empty
        ' rather than holding stale items.
        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim index As Integer
                ' ReadLine returns Nothing at end of file, which both skips the loop body and ends
                ' the loop.
                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.None)

                            ' StringSplitOptions.None keeps empty fields, so "3||X|Y|2" still
                            ' yields five parts and each value stays at its column index.
                            If parts.Length > 4 Then

                                ' FindStringExact compares against the text the combo shows for
                                ' each item, so the duplicate check works only as far as a
                                ' NormativeData item displays its field-1 name.
                                index = cCombo.FindStringExact(parts(1).Trim)

                                If index < 0 Then
                                    ' Val reads the leading number and ignores the rest, so "12mm"
                                    ' gives 12 and a non-numeric field gives 0. CInt then rounds
                                    ' fractions to even, so 2.5 becomes 2.
                                    cCombo.Items.Add(New NormativeData(parts(1).Trim, parts(2).Trim, parts(3).Trim, CInt(Val(parts(4).Trim))))
                                End If
                                populateComboNormative = True
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                ' Any exception ends the scan with False, and items already added before the
                ' failure stay in the combo.
                populateComboNormative = False

            End Try

        End If

    End Function

    ''' <summary>
    ''' Lists every Grooves.ini row whose trimmed field 1 equals strNormName as a FormType. Each is
    ''' built from field 0 as an integer id, field 3, field 4 as an integer, and field 2, in that
    ''' argument order. The return value means the same as in populateComboNormative: True once any
    ''' line with five or more fields is read, whether or not it matched the name.
    ''' </summary>
    Public Function populateComboTypes(ByVal cCombo As ComboBox, ByVal strNormName As String) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & "Grooves.ini"

        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.None)

                            If parts.Length > 4 Then
                                ' Only the file field is trimmed, so a strNormName with
                                ' surrounding spaces matches no row.
                                If parts(1).Trim = strNormName Then
                                    cCombo.Items.Add(New FormType(CInt(Val(parts(0).Trim)), parts(3).Trim, CInt(Val(parts(4).Trim)), parts(2).Trim))
                                End If
                                populateComboTypes = True
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                populateComboTypes = False

            End Try

        End If

    End Function

    ''' <summary>
    ''' Scans Grooves.ini for the first row whose field 0 equals iID and returns it as a
    ''' NormativeData; later rows with the same id are never reached. Returns Nothing when the file
    ''' is missing or no row matches, and also after a read error, which is shown in a message box
    ''' rather than passed to the caller.
    ''' </summary>
    Public Function getNormaInfo(ByVal iID As Integer) As NormativeData

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & "Grooves.ini"

        getNormaInfo = Nothing
        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim normData As NormativeData

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                            ' Unlike the combo functions, empty fields are removed here. So
                            ' "7||A|B|3" splits into four parts and is skipped, and any field
                            ' after an empty one shifts left by one index.
                            If parts.Length > 4 Then
                                ' Val ignores blanks, so " 7" still matches an iID of 7; the
                                ' Integer is widened to Double for the comparison.
                                If iID = Val(parts(0)) Then
                                    normData = New NormativeData(parts(1).Trim, parts(2).Trim, parts(3).Trim, CInt(Val(parts(4).Trim)))
                                    getNormaInfo = normData
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Looks up strDataFile in the Grooves folder and sets dA from the last field of the first row
    ''' whose range holds dD. Field 0 is the lower bound and field 1 the upper, both inclusive. With
    ''' rows "10|20|0.5" and "20|30|0.8", dD = 20 gives 0.5 because the first row is checked first.
    ''' dA keeps its incoming value when False is returned.
    ''' </summary>
    Public Function GetParameterA(ByVal strDataFile As String, ByVal dD As Double, ByRef dA As Double) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & strDataFile

        GetParameterA = False
        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim dD1, dD2 As Double

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                            ' Only two fields are required, so for a two-field row such as "10|20"
                            ' the last field is the upper bound itself and dA becomes 20.
                            If parts.Length > 1 Then
                                dD2 = Val(parts(0))
                                dD1 = Val(parts(1))
                                If dD1 >= dD And dD2 <= dD Then
                                    ' Taking parts.Length - 1 picks the last field however many
                                    ' columns the row has, so "10|20|1|0.5" gives 0.5.
                                    dA = Val(parts(parts.Length - 1))
                                    GetParameterA = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                ' Errors are reported in a message box rather than rethrown, and the function then
                ' returns the False set before the loop.
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Uses the same range lookup as GetParameterA, but the row needs at least five fields, and
    ''' fields 2, 3 and 4 go to dR, dT and dB. The outputs are written only on a match, so callers
    ''' should check the return value before using them.
    ''' </summary>
    Public Function GetParametersOfFormE(ByVal strDataFile As String, ByVal dD As Double, ByRef dR As Double, ByRef dT As Double,
                                    ByRef dB As Double) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & strDataFile

        GetParametersOfFormE = False
        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim dD1, dD2 As Double

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                            If parts.Length > 4 Then
                                dD2 = Val(parts(0))
                                dD1 = Val(parts(1))
                                If dD1 >= dD And dD2 <= dD Then
                                    dR = Val(parts(2))
                                    dT = Val(parts(3))
                                    dB = Val(parts(4))
                                    GetParametersOfFormE = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Uses the same range lookup with at least seven fields: fields 2 to 6 go to dR, dT, dB, dC
    ''' and dT1 in that order.
    ''' </summary>
    Public Function GetParametersOfFormF(ByVal strDataFile As String, ByVal dD As Double, ByRef dR As Double, ByRef dT As Double,
                                    ByRef dB As Double, ByRef dC As Double, ByRef dT1 As Double) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & strDataFile

        GetParametersOfFormF = False
        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim dD1, dD2 As Double

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                            If parts.Length > 6 Then
                                dD2 = Val(parts(0))
                                dD1 = Val(parts(1))
                                If dD1 >= dD And dD2 <= dD Then
                                    dR = Val(parts(2))
                                    dT = Val(parts(3))
                                    dB = Val(parts(4))
                                    dC = Val(parts(5))
                                    dT1 = Val(parts(6))
                                    GetParametersOfFormF = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Uses the same range lookup, where each row holds two layouts selected by bInner. Both
    ''' layouts take dR from field 2. The outer layout reads dT, dC and dB from fields 3, 4 and 5,
    ''' and the inner layout reads them from fields 6, 7 and 8.
    ''' </summary>
    Public Function GetParametersOfFormAB(ByVal strDataFile As String, ByVal bInner As Boolean, ByVal dD As Double, ByRef dR As Double, ByRef dT As Double,
                                    ByRef dB As Double, ByRef dC As Double) As Boolean

        Dim strIniFile As String = ""

        strIniFile = GetLibraryFolder() & "\Grooves\" & strDataFile

        GetParametersOfFormAB = False
        If My.Computer.FileSystem.FileExists(strIniFile) Then
            Try

                Dim fp As New System.IO.StreamReader(strIniFile, Encoding.Default)
                ' define the delimiators character
                Dim delimiters As Char() = {"|"c}

                ' define string array of numbers
                Dim parts As String()

                Dim line As String
                Dim dD1, dD2 As Double

                Do
                    line = fp.ReadLine()

                    If Not line Is Nothing Then
                        If Not line.StartsWith("#") Then
                            ' get the parts
                            parts = line.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                            If parts.Length > 6 Then
                                dD2 = Val(parts(0))
                                dD1 = Val(parts(1))
                                If dD1 >= dD And dD2 <= dD Then
                                    ' In both layouts C comes before B in the file, the reverse of
                                    ' the dB-then-dC order in GetParametersOfFormF.
                                    If Not bInner Then
                                        dR = Val(parts(2))
                                        dT = Val(parts(3))
                                        dC = Val(parts(4))
                                        dB = Val(parts(5))
                                    Else
                                        dR = Val(parts(2))
                                        dT = Val(parts(6))
                                        dC = Val(parts(7))
                                        dB = Val(parts(8))
                                    End If
                                    GetParametersOfFormAB = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                Loop While Not line Is Nothing

                fp.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "LanteVo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

End Module
