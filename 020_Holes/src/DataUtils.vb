' Reads tab-separated lookup tables from the Holes subfolder of the library database folder and a
' hole-settings file from the preferences folder, and uses them to fill WinForms combo boxes,
' return numeric values and save or restore dialog state. The iUOM argument picks a base file or
' its _ENG twin: the populate wrappers use the base file only for 0, while the value getters
' switch to _ENG only for 1, so a value such as 2 picks different files in the two groups. Data
' lines are scanned in file order, and lines starting with "#" are skipped by most readers.
' Lookups stop at the first row whose column 0 is at least a given diameter, or whose column 1
' matches an item label. The settings functions store one line per saved dlgHoles state, keyed by
' an integer ID in column 0, and the column order written by SaveHoleSettings must match the
' indexes read back by getHoleSettings.
#Region "Imports"

Imports System
Imports System.IO

#End Region

''' <summary>
''' The module keeps no fields, so each call reopens its file and depends only on its arguments, the
''' controls passed in and what is on disk at that moment.
''' </summary>
Module DataUtils

#Region "DBFiles Loading"

    ''' <summary>
    ''' Lists column 0 of the metric or _ENG thread table. The result is whatever populateCombo
    ''' returns.
    ''' </summary>
    Public Function populateThreadDiameterCombo(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            ' Column 0 holds the diameter, which getPassoFilettoValue later compares with Val
            ' against the same metric file.
            populateThreadDiameterCombo = populateCombo(cCombo, "ThreadDiameters.dat", 0)
        Else
            populateThreadDiameterCombo = populateCombo(cCombo, "ThreadDiameters_ENG.dat", 0)
        End If

    End Function

    ''' <summary>
    ''' Lists column 1 of the GAS thread table. That column holds the labels that
    ''' getDiametroFilettatoGasValue and getPassoFilettoGasValue match against their strItem
    ''' argument.
    ''' </summary>
    Public Function populateThreadDiameterGas(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            populateThreadDiameterGas = populateCombo(cCombo, "GASThreadDiameters.dat", 1)
        Else
            populateThreadDiameterGas = populateCombo(cCombo, "GASThreadDiameters_ENG.dat", 1)
        End If

    End Function

    ''' <summary>
    ''' Lists column 0 of the Diameters table. populateCombo skips the "&lt;Toll&gt;" header line of
    ''' this file, which getTollLabels reads instead.
    ''' </summary>
    Public Function populateDiameterCombo(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            populateDiameterCombo = populateCombo(cCombo, "Diameters.dat", 0)
        Else
            populateDiameterCombo = populateCombo(cCombo, "Diameters_ENG.dat", 0)
        End If

    End Function

    Public Function populateLenghtCombo(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            populateLenghtCombo = populateCombo(cCombo, "Length.dat", 0)
        Else
            populateLenghtCombo = populateCombo(cCombo, "Length_ENG.dat", 0)
        End If

    End Function

    ''' <summary>
    ''' NPT lengths come from a single file with no unit variant.
    ''' </summary>
    Public Function populateLenghtNPTCombo(ByVal cCombo As ComboBox) As Boolean

        populateLenghtNPTCombo = populateCombo(cCombo, "NPTLength.dat", 0)

    End Function

    ''' <summary>
    ''' Column 1 holds the labels that getDiametroGasValue later looks up to return the numeric
    ''' column 0.
    ''' </summary>
    Public Function populateDiameterGas(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            populateDiameterGas = populateCombo(cCombo, "GASDiameters.dat", 1)
        Else
            populateDiameterGas = populateCombo(cCombo, "GASDiameters_ENG.dat", 1)
        End If

    End Function

    ''' <summary>
    ''' Column 1 of CDiameters is the same column that getIncassoValue returns through dblDInc, so
    ''' the combo offers the values that the lookup can produce.
    ''' </summary>
    Public Function populateCBoreDiam(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        If iUOM = 0 Then
            populateCBoreDiam = populateCombo(cCombo, "CDiameters.dat", 1)
        Else
            populateCBoreDiam = populateCombo(cCombo, "CDiameters_ENG.dat", 1)
        End If


    End Function

    ''' <summary>
    ''' Reads the same file as populateCBoreDiam but takes column 2, the column getIncassoValue
    ''' returns through dblDepth.
    ''' </summary>
    Public Function populateCBoreLen(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean
        If iUOM = 0 Then
            populateCBoreLen = populateCombo(cCombo, "CDiameters.dat", 2)
        Else
            populateCBoreLen = populateCombo(cCombo, "CDiameters_ENG.dat", 2)
        End If

    End Function

    Public Function populateCounterAngle(ByVal cCombo As ComboBox) As Boolean

        populateCounterAngle = populateCombo(cCombo, "CounterAngle.dat", 0)

    End Function

    ''' <summary>
    ''' Builds ThreadNormative items from the pipe-separated NPTRules.ini. The result stays at its
    ''' default False when the file is missing or has no usable row. It becomes True once a row is
    ''' added. An exception shows a message box and returns False, and items added before the
    ''' failure stay in the combo.
    ''' </summary>
    Public Function populateComboNorme(ByVal cCombo As ComboBox) As Boolean

        Dim cThrNorm As ThreadNormative
        Dim strPath As String

        cCombo.Items.Clear()

        strPath = GetLibraryDBFolder() & "\Holes\NPTRules.ini"

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {"|"c}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' StringSplitOptions.None keeps empty fields, so positions stay fixed.
                            ' For example, "A||C|D" gives four fields, the second one empty.
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.None)
                            ' At least four fields are needed. "A|B|C" is skipped, and fields
                            ' after the fourth are ignored.
                            If aSplittedLine.Length > 3 Then
                                cThrNorm = New ThreadNormative(aSplittedLine(0).Trim, aSplittedLine(1).Trim, aSplittedLine(2).Trim, aSplittedLine(3).Trim)
                                cCombo.Items.Add(cThrNorm)
                                populateComboNorme = True
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

                If cCombo.Items.Count > 0 Then
                    ' Selecting the first item gives the combo a current value as soon as it is
                    ' filled.
                    cCombo.SelectedIndex = 0
                End If

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                populateComboNorme = False
            End Try

        End If

    End Function

    ''' <summary>
    ''' Builds ThreadInfo items from a tab-separated file in the Holes folder. The text label is
    ''' taken from column 1, and columns 0 and 2 to 5 are passed through Val. For example, the row
    ''' "1.5&lt;tab&gt;X&lt;tab&gt;2&lt;tab&gt;3&lt;tab&gt;4&lt;tab&gt;5" gives ThreadInfo("X", 1.5,
    ''' 2, 3, 4, 5). The result is True once any row is added and False on a read error.
    ''' </summary>
    Public Function populateComboNPT(ByVal cCombo As ComboBox, ByVal strFileName As String) As Boolean

        Dim cThreadInfo As ThreadInfo
        Dim strPath As String

        cCombo.Items.Clear()

        strPath = GetLibraryDBFolder() & "\Holes\" & strFileName

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' RemoveEmptyEntries makes a run of tabs act as one separator, so
                            ' column numbers count only non-empty fields.
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            ' Rows with fewer than six fields are skipped silently, and extra
                            ' fields are ignored.
                            If aSplittedLine.Length > 5 Then
                                ' Val reads only the leading numeric part and treats "." as the
                                ' decimal mark, so a non-numeric field becomes 0 instead of
                                ' raising an error.
                                cThreadInfo = New ThreadInfo(aSplittedLine(1).Trim, Val(aSplittedLine(0).Trim), Val(aSplittedLine(2).Trim), Val(aSplittedLine(3).Trim), Val(aSplittedLine(4).Trim), Val(aSplittedLine(5).Trim))
                                cCombo.Items.Add(cThreadInfo)
                                populateComboNPT = True
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

                If cCombo.Items.Count > 0 Then
                    cCombo.SelectedIndex = 0
                End If

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                populateComboNPT = False
            End Try


        End If

    End Function

    ''' <summary>
    ''' Shared loader behind the populate wrappers. It clears the combo and adds field idxField of
    ''' every data line as the raw, untrimmed string. Lines starting with "#" or "&lt;Toll&gt;" are
    ''' skipped.
    ''' </summary>
    Private Function populateCombo(ByVal cCombo As ComboBox, ByVal strFileName As String, ByVal idxField As Integer) As Boolean

        cCombo.Items.Clear()

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\" & strFileName

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' The "<Toll>" line is excluded because it holds column headings, not
                        ' values. Only getTollLabels reads that line.
                        If Not strLine.StartsWith("#") And Not strLine.StartsWith("<Toll>") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            ' Short rows are skipped instead of failing. A blank line splits into
                            ' zero fields, and with idxField 2 a row needs at least three fields.
                            If idxField < aSplittedLine.Length Then
                                cCombo.Items.Add(aSplittedLine(idxField))
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                populateCombo = False
            End Try

        End If

        populateCombo = True

    End Function

#End Region

#Region "DBFiles Values Extraction"

    ''' <summary>
    ''' Returns through dblDInc and dblDepth the columns 1 and 2 of the first CDiameters row whose
    ''' column 0 is at least dblDiam. If column 0 ascends through the file, this is the nearest row
    ''' at or above dblDiam. For example, with rows 5, 6 and 8, a dblDiam of 5.5 picks row 6. When
    ''' no row qualifies, the ByRef values are untouched and the result stays False.
    ''' </summary>
    Public Function getIncassoValue(ByVal dblDiam As Double, ByRef dblDInc As Double, ByRef dblDepth As Double, ByVal iUOM As Integer) As Boolean

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\CDiameters.dat"

        If iUOM = 1 Then
            strPath = GetLibraryDBFolder() & "\Holes\CDiameters_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            ' A data line needs at least three fields. A shorter or blank line
                            ' makes the indexing throw, which the Catch turns into a message box
                            ' and False.
                            If Val(aSplittedLine(0)) >= dblDiam Then
                                dblDInc = Val(aSplittedLine(1))
                                dblDepth = Val(aSplittedLine(2))
                                getIncassoValue = True
                                ' Stopping at the first qualifying row is what makes the file
                                ' order decide which row wins.
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

        End If

    End Function


    ''' <summary>
    ''' Returns a column from the metric thread table for the first row whose column 0 is at least
    ''' dblDiam. iIdxPasso 0 maps to column 1, the first column after the diameter. This function
    ''' always reads the metric file, and read errors are swallowed without a message.
    ''' </summary>
    Public Function getPassoFilettoValue(ByVal dblDiam As Double, ByVal iIdxPasso As Integer) As Double

        getPassoFilettoValue = 0.0

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\ThreadDiameters.dat"
        Dim aChar As Char() = {CChar(vbTab)}
        Dim aSplittedLine() As String

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            If Val(aSplittedLine(0)) >= dblDiam Then
                                ' A missing column throws inside the Try. The empty Catch then
                                ' leaves the result at 0, so the fallback below applies.
                                getPassoFilettoValue = Val(aSplittedLine(iIdxPasso + 1))
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception

            End Try

            If getPassoFilettoValue = 0.0 Then

                ' A zero result, from no matching row, a missing column or a stored 0, becomes
                ' dblDiam times 0.1111. For example, dblDiam 9 gives 0.9999. This fallback sits
                ' inside the FileExists block, so a missing file returns 0.
                getPassoFilettoValue = dblDiam * 0.1111

            End If

        End If

    End Function


    ''' <summary>
    ''' Finds the first GAS row whose trimmed column 1 equals strItem and returns Val of its column
    ''' 0. Only the file side is trimmed, so strItem must match exactly. With no match, or when the
    ''' file is missing, the result is 0.
    ''' </summary>
    Public Function getDiametroGasValue(ByVal strItem As String, ByVal iUOM As Integer) As Double

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\GASDiameters.dat"

        If iUOM = 1 Then
            strPath = GetLibraryDBFolder() & "\Holes\GASDiameters_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            ' A line with fewer than two fields throws here, and the Catch ends
                            ' the scan with the message box and a 0 result.
                            If aSplittedLine(1).Trim = strItem Then
                                getDiametroGasValue = Val(aSplittedLine(0))
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function


    ''' <summary>
    ''' Works like getDiametroGasValue but reads the GAS thread table, the file that
    ''' populateThreadDiameterGas takes its labels from.
    ''' </summary>
    Public Function getDiametroFilettatoGasValue(ByVal strItem As String, ByVal iUOM As Integer) As Double

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\GASThreadDiameters.dat"

        If iUOM = 1 Then
            strPath = GetLibraryDBFolder() & "\Holes\GASThreadDiameters_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            If aSplittedLine(1).Trim = strItem Then
                                getDiametroFilettatoGasValue = Val(aSplittedLine(0))
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function


    ''' <summary>
    ''' Returns column iIdxPasso + 2 of the first GAS thread row whose trimmed column 1 equals
    ''' strItem. The offset is 2 because columns 0 and 1 hold the value and the label. This function
    ''' always reads the base file, whatever the unit choice elsewhere.
    ''' </summary>
    Public Function getPassoFilettoGasValue(ByVal strItem As String, ByVal iIdxPasso As Integer) As Double

        getPassoFilettoGasValue = 0.0

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\GASThreadDiameters.dat"

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                            If aSplittedLine(1).Trim = strItem Then
                                getPassoFilettoGasValue = Val(aSplittedLine(iIdxPasso + 2))
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        ' This check is outside the FileExists block, so the constant 0.1111 is returned for a
        ' missing file, an unmatched label, a missing column or a stored 0. getPassoFilettoValue
        ' instead scales its fallback by the diameter and skips it when the file is missing.
        If getPassoFilettoGasValue = 0.0 Then

            getPassoFilettoGasValue = 0.1111

        End If

    End Function

    ''' <summary>
    ''' Fills the combo with the headings on the first line of the Diameters table that starts with
    ''' "&lt;Toll&gt;". Each token after the marker becomes one item. For example,
    ''' "&lt;Toll&gt;&lt;tab&gt;A&lt;tab&gt;B" gives the items A and B. The result is True only if
    ''' at least one heading is added.
    ''' </summary>
    Public Function getTollLabels(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\Diameters.dat"

        If iUOM = 1 Then
            strPath = GetLibraryDBFolder() & "\Holes\Diameters_ENG.dat"
        End If

        getTollLabels = False

        cCombo.Items.Clear()

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(" ")}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        ' Lines are trimmed first, so an indented "<Toll>" line is still found and
                        ' blank lines are passed over.
                        strLine = strLine.Trim
                        If Not strLine = "" Then
                            ' Tabs become spaces so that a heading line using tabs, spaces or both
                            ' splits the same way.
                            strLine = strLine.Replace(CChar(vbTab), CChar(" "))
                            If strLine.StartsWith("<Toll>") Then
                                aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                                For idx As Integer = 1 To aSplittedLine.Length - 1
                                    cCombo.Items.Add(aSplittedLine(idx))
                                    getTollLabels = True
                                Next
                                ' The scan ends at the first heading line, even when it has no
                                ' tokens after the marker.
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Returns the value under heading iIdxToll for the first data row of the Diameters table whose
    ''' column 0 is at least dblDiam. Heading k from getTollLabels sits in column k + 1 of data
    ''' rows. For example, the row "10 0.015 0.022" with dblDiam 9.5 and iIdxToll 1 returns 0.022.
    ''' </summary>
    Public Function getTollValue(ByVal dblDiam As Double, ByVal iIdxToll As Integer, ByVal iUOM As Integer) As Double

        ' A negative index, such as a combo's SelectedIndex of -1 when nothing is selected,
        ' returns 0 without opening the file.
        If iIdxToll >= 0 Then

            Dim strPath As String = GetLibraryDBFolder() & "\Holes\Diameters.dat"

            If iUOM = 1 Then
                strPath = GetLibraryDBFolder() & "\Holes\Diameters_ENG.dat"
            End If

            If My.Computer.FileSystem.FileExists(strPath) = True Then

                Try

                    Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                    Dim strLine As String
                    Dim aChar As Char() = {CChar(" ")}
                    Dim aSplittedLine() As String

                    Do
                        strLine = objReader.ReadLine()
                        If Not strLine Is Nothing Then
                            strLine = strLine.Trim
                            If Not strLine = "" Then
                                ' Trimming happens before this test, so indented "#" lines count
                                ' as comments too, unlike in the other readers.
                                If Not strLine.StartsWith("#") And Not strLine.StartsWith("<Toll>") Then
                                    strLine = strLine.Replace(CChar(vbTab), CChar(" "))
                                    aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                                    If Val(aSplittedLine(0)) >= dblDiam Then
                                        ' When the matched row is too short for the requested
                                        ' column, the result stays 0. The scan still stops there
                                        ' and does not look at later rows.
                                        If iIdxToll + 1 < aSplittedLine.Length Then
                                            getTollValue = Val(aSplittedLine(iIdxToll + 1))
                                        End If
                                        Exit Do
                                    End If
                                End If
                            End If
                        End If
                    Loop While Not strLine Is Nothing

                    objReader.Close()

                Catch Ex As Exception
                    MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

        End If

    End Function


#End Region

#Region "Settings Management"

    ''' <summary>
    ''' Lists every non-comment line of the hole-settings file as a SettingInfo built from the name
    ''' in column 1 and the ID in column 0. Lines are added in file order, which SaveHoleSettings
    ''' relies on to find the last ID. A line without a tab throws at column 1. The Catch then shows
    ''' the error and closes the reader, and items added before it stay in the combo.
    ''' </summary>
    Public Function populateComboSettings(ByVal cCombo As ComboBox, ByVal iUOM As Integer) As Boolean

        cCombo.Items.Clear()

        Dim strPath As String = GetPrefsFolder()

        ' A trailing separator is added only when it is missing, so the folder path works either
        ' way.
        If Not strPath.EndsWith("\") Then strPath &= "\"

        Dim strPathFile As String = strPath & "HoleSettings.dat"

        If iUOM = 1 Then
            strPathFile = strPath & "HoleSettings_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then

            Dim objReader As System.IO.StreamReader = Nothing
            Try

                objReader = New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            ' Empty fields are kept so that column numbers match what
                            ' SaveHoleSettings wrote, even when a text field such as the callout
                            ' is empty.
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.None)
                            cCombo.Items.Add(New SettingInfo(aSplittedLine(1), CInt(Val(aSplittedLine(0)))))
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not objReader Is Nothing Then objReader.Close()
            End Try

        End If

    End Function


    ''' <summary>
    ''' Appends one line describing the current state of cDlg to the hole-settings file for the
    ''' chosen unit. The file is created when it does not exist. The result is True after the write,
    ''' or False after a shown error.
    ''' </summary>
    Public Function SaveHoleSettings(ByVal strName As String, ByVal cDlg As dlgHoles, ByVal iUOM As Integer) As Boolean

        Dim strPrefsFolder As String = GetPrefsFolder()

        If Not strPrefsFolder.EndsWith("\") Then
            strPrefsFolder &= "\"
        End If

        Dim strPathFile As String = strPrefsFolder & "HoleSettings.dat"

        If iUOM = 1 Then
            strPathFile = strPrefsFolder & "HoleSettings_ENG.dat"
        End If

        Dim objWriter As System.IO.StreamWriter = Nothing
        Dim bAppend As Boolean

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then
            bAppend = True
        Else
            bAppend = False
        End If

        Try

            ' The encoding matches the one the readers use, so names with non-ASCII characters
            ' read back unchanged.
            objWriter = New System.IO.StreamWriter(strPathFile, bAppend, System.Text.Encoding.Default)

            Dim iNewId As Integer
            ' The new ID is the last combo item's ID plus one. For example, a last ID of 4 gives
            ' 5. This works only while the combo holds the lines in file order with the highest ID
            ' last, as populateComboSettings fills it and appends add to the end.
            If cDlg.ComboSettings.Items.Count > 0 Then
                Dim cI As SettingInfo = CType(cDlg.ComboSettings.Items.Item(cDlg.ComboSettings.Items.Count - 1), SettingInfo)
                iNewId = cI.ID
                iNewId += 1
            Else
                iNewId = 1
            End If

            Dim iHoleType As Integer
            ' The hole type is stored as 1 to 4 in the radio order Simple, CBore and CSink, with
            ' anything else stored as 4. getHoleSettings maps these codes back in the same order.
            If cDlg.OptHoleSimple.Checked Then
                iHoleType = 1
            Else
                If cDlg.OptHoleCBore.Checked Then
                    iHoleType = 2
                Else
                    If cDlg.OptHoleCSink.Checked Then
                        iHoleType = 3
                    Else
                        iHoleType = 4
                    End If
                End If
            End If

            Dim strToWrite As String

            ' The line has 27 tab-separated fields, indexes 0 to 26, matching the reads in
            ' getHoleSettings. strName and the callout text must not contain a tab, because a tab
            ' would shift every later column. Str writes a leading space for non-negative numbers,
            ' such as " 5", which Val ignores when the ID is read back.
            strToWrite = Str(iNewId) & vbTab & strName & vbTab & iHoleType & vbTab
            strToWrite &= cDlg.TabType.SelectedIndex & vbTab
            ' CInt(True) is -1 and CInt(False) is 0. Readers treat any nonzero value as checked,
            ' so -1 restores a checked toggle.
            strToWrite &= CInt(cDlg.ToggleGas.Checked) & vbTab
            ' Commas are replaced with dots so that stored decimals always use ".", for example
            ' "2,5" becomes "2.5". The callout text below is written unchanged.
            strToWrite &= cDlg.ComboSTDDim.Text.Replace(",", ".") & vbTab
            strToWrite &= cDlg.comboGasDim.Text.Replace(",", ".") & vbTab
            strToWrite &= CInt(cDlg.ToggleToll.Checked) & vbTab
            strToWrite &= cDlg.ComboToll.SelectedIndex & vbTab
            strToWrite &= cDlg.ComboLength.Text.Replace(",", ".") & vbTab
            strToWrite &= CInt(cDlg.ToggleThrough.Checked) & vbTab
            strToWrite &= CInt(cDlg.ToggleBottomFlat.Checked) & vbTab
            strToWrite &= cDlg.ComboCounterDiameter.Text.Replace(",", ".") & vbTab
            strToWrite &= cDlg.ComboCounterDepth.Text.Replace(",", ".") & vbTab
            strToWrite &= cDlg.ComboCounterAngle.Text.Replace(",", ".") & vbTab
            strToWrite &= cDlg.txtThreadDepth.Text.Replace(",", ".") & vbTab
            strToWrite &= cDlg.ComboPitch.SelectedIndex & vbTab
            strToWrite &= cDlg.txtPitch.Text.Replace(",", ".") & vbTab
            strToWrite &= CInt(cDlg.ToggleCallout.Checked) & vbTab
            strToWrite &= cDlg.txtCallout.Text & vbTab
            strToWrite &= CInt(cDlg.ToggleCalloutH.Checked) & vbTab
            strToWrite &= CInt(cDlg.ToggleCalloutTD.Checked) & vbTab
            strToWrite &= CInt(cDlg.toggleCalloutP.Checked) & vbTab
            strToWrite &= CInt(cDlg.ToggleCalloutD1.Checked) & vbTab
            strToWrite &= CInt(cDlg.ToggleApplyTaper.Checked) & vbTab
            strToWrite &= cDlg.ComboTaperAngle.Text.Replace(",", ".") & vbTab
            strToWrite &= CInt(cDlg.ToggleSetC.Checked)

            ' Flushing and closing before returning True makes the line visible to the next reader
            ' of the file.
            objWriter.WriteLine(strToWrite)
            objWriter.Flush()
            objWriter.Close()

            SaveHoleSettings = True

        Catch Ex As Exception
            SaveHoleSettings = False
            MessageBox.Show(Ex.ToString, "AlvaVia - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not objWriter Is Nothing Then objWriter.Close()
        End Try

    End Function

    ''' <summary>
    ''' Restores cDlg from the first settings line whose column 0 equals iID, using the column
    ''' layout written by SaveHoleSettings. Controls are set in column order. A line shorter than 27
    ''' fields throws partway through, leaving the earlier controls changed, and the Catch shows the
    ''' error. ComboToll and ComboPitch must already hold enough items, since assigning a
    ''' SelectedIndex beyond a combo's item count throws.
    ''' </summary>
    Public Function getHoleSettings(ByVal iID As Integer, ByVal cDlg As dlgHoles, ByVal iUOM As Integer) As Boolean

        Dim strPath As String = GetPrefsFolder()

        If Not strPath.EndsWith("\") Then strPath &= "\"

        Dim strPathFile As String = strPath & "HoleSettings.dat"

        If iUOM = 1 Then
            strPathFile = strPath & "HoleSettings_ENG.dat"
        End If

        If My.Computer.FileSystem.FileExists(strPathFile) = True Then

            Dim objReader As System.IO.StreamReader = Nothing
            Try

                objReader = New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aChar As Char() = {CChar(vbTab)}
                Dim aSplittedLine() As String
                Dim iHoleType As Integer

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.None)
                            ' Val of a "#" line or a blank field is 0, so such lines never match a
                            ' positive ID.
                            If Val(aSplittedLine(0)) = iID Then
                                iHoleType = CInt(Val(aSplittedLine(2)))
                                If iHoleType = 1 Then
                                    cDlg.OptHoleSimple.Checked = True
                                Else
                                    If iHoleType = 2 Then
                                        cDlg.OptHoleCBore.Checked = True
                                    Else
                                        If iHoleType = 3 Then
                                            cDlg.OptHoleCSink.Checked = True
                                        Else
                                            ' Any type code other than 1, 2 or 3 selects
                                            ' OptHoleCDrill. This includes 0 from an empty field.
                                            cDlg.OptHoleCDrill.Checked = True
                                        End If
                                    End If
                                End If
                                cDlg.TabType.SelectedIndex = CInt(Val(aSplittedLine(3)))
                                ' Flags are restored as checked for any nonzero value, matching
                                ' the -1 that SaveHoleSettings writes for True.
                                cDlg.ToggleGas.Checked = Not (Val(aSplittedLine(4)) = 0)
                                cDlg.ComboSTDDim.Text = aSplittedLine(5)
                                cDlg.comboGasDim.Text = aSplittedLine(6)
                                cDlg.ToggleToll.Checked = Not (Val(aSplittedLine(7)) = 0)
                                cDlg.ComboToll.SelectedIndex = CInt(Val(aSplittedLine(8)))
                                cDlg.ComboLength.Text = aSplittedLine(9)
                                cDlg.ToggleThrough.Checked = Not (Val(aSplittedLine(10)) = 0)
                                cDlg.ToggleBottomFlat.Checked = Not (Val(aSplittedLine(11)) = 0)
                                cDlg.ComboCounterDiameter.Text = aSplittedLine(12)
                                cDlg.ComboCounterDepth.Text = aSplittedLine(13)
                                cDlg.ComboCounterAngle.Text = aSplittedLine(14)
                                cDlg.txtThreadDepth.Text = aSplittedLine(15)
                                cDlg.ComboPitch.SelectedIndex = CInt(Val(aSplittedLine(16)))
                                cDlg.txtPitch.Text = aSplittedLine(17)
                                cDlg.ToggleCallout.Checked = Not (Val(aSplittedLine(18)) = 0)
                                cDlg.txtCallout.Text = aSplittedLine(19)
                                cDlg.ToggleCalloutH.Checked = Not (Val(aSplittedLine(20)) = 0)
                                cDlg.ToggleCalloutTD.Checked = Not (Val(aSplittedLine(21)) = 0)
                                cDlg.toggleCalloutP.Checked = Not (Val(aSplittedLine(22)) = 0)
                                cDlg.ToggleCalloutD1.Checked = Not (Val(aSplittedLine(23)) = 0)
                                cDlg.ToggleApplyTaper.Checked = Not (Val(aSplittedLine(24)) = 0)
                                cDlg.ComboTaperAngle.Text = aSplittedLine(25)
                                cDlg.ToggleSetC.Checked = Not (Val(aSplittedLine(26)) = 0)
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not objReader Is Nothing Then objReader.Close()
            End Try

        End If

    End Function


    ''' <summary>
    ''' Removes every settings line whose column 0 equals iID by copying the other lines into a .new
    ''' file. The current file is then renamed to .bak and the .new file takes its name. Duplicate
    ''' IDs are all removed. Comment and blank lines read as ID 0 through Val, so they are kept
    ''' unless iID is 0.
    ''' </summary>
    Public Function deleteHoleSettings(ByVal iID As Integer, ByVal iUOM As Integer) As Boolean

        Dim strPrefsFolder As String = GetPrefsFolder()

        If Not strPrefsFolder.EndsWith("\") Then
            strPrefsFolder &= "\"
        End If

        ' The data and backup names are bare file names while the .new path is full. RenameFile
        ' takes only a name as its second argument, so the folder is prepended only where a full
        ' path is needed.
        Dim strPathFile As String = "HoleSettings.dat"
        Dim strPathFileNew As String = strPrefsFolder & "HoleSettings.new"
        Dim strPathFileBAK As String = "HoleSettings.bak"

        If iUOM = 1 Then
            strPathFile = "HoleSettings_ENG.dat"
            strPathFileNew = strPrefsFolder & "HoleSettings_ENG.new"
            strPathFileBAK = "HoleSettings_ENG.bak"
        End If

        Dim objWriter As System.IO.StreamWriter = Nothing

        ' Leftover .new and .bak files are deleted first, because RenameFile fails when the target
        ' name already exists.
        If My.Computer.FileSystem.FileExists(strPathFileNew) Then
            My.Computer.FileSystem.DeleteFile(strPathFileNew)
        End If

        If My.Computer.FileSystem.FileExists(strPrefsFolder & strPathFileBAK) Then
            My.Computer.FileSystem.DeleteFile(strPrefsFolder & strPathFileBAK)
        End If

        ' The writer is created before the Try, so a failure to create the .new file reaches the
        ' caller as an exception instead of the message box.
        objWriter = New System.IO.StreamWriter(strPathFileNew, False, System.Text.Encoding.Default)

        Try

            Dim objReader As New System.IO.StreamReader(strPrefsFolder & strPathFile, System.Text.Encoding.Default)

            Dim strLine As String
            Dim aChar As Char() = {CChar(vbTab)}
            Dim aSplittedLine() As String

            Do
                strLine = objReader.ReadLine()
                If Not strLine Is Nothing Then
                    ' StringSplitOptions.None keeps a line with no tab as a single field, so its
                    ' column 0 is still defined.
                    aSplittedLine = strLine.Split(aChar, StringSplitOptions.None)
                    If Val(aSplittedLine(0)) <> iID Then
                        objWriter.WriteLine(strLine)
                    End If
                End If
            Loop While Not strLine Is Nothing

            ' Both streams are closed before renaming, since open handles would block renaming the
            ' files.
            objReader.Close()
            objWriter.Close()

            ' The previous contents survive as the .bak file until the next delete removes it.
            My.Computer.FileSystem.RenameFile(strPrefsFolder & strPathFile, strPathFileBAK)
            My.Computer.FileSystem.RenameFile(strPathFileNew, strPathFile)

            deleteHoleSettings = True

        Catch Ex As Exception
            MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

#End Region

#Region "NCThread"

    ''' <summary>
    ''' Lists the remaining columns of a row of the _ENG thread table, chosen by dDiam, so the combo
    ''' shows the values stored for that diameter. If a row's column 0 equals dDiam exactly, that
    ''' row is used. Otherwise rows larger than dDiam are remembered until the first smaller one,
    ''' and then the last remembered row is used. With rows ordered 1.0, 0.75, 0.5 and dDiam 0.6,
    ''' the 0.75 row is listed.
    ''' </summary>
    Public Function populateComboTreadPerInches(ByVal cCombo As ComboBox, ByVal dDiam As Double) As Boolean

        cCombo.Items.Clear()

        Dim strPath As String = GetLibraryDBFolder() & "\Holes\ThreadDiameters_ENG.dat"

        If My.Computer.FileSystem.FileExists(strPath) = True Then

            Try

                Dim objReader As New System.IO.StreamReader(strPath, System.Text.Encoding.Default)

                Dim strLine As String
                Dim aSplittedLine() As String
                Dim aSplittedLinePrevious() As String = Nothing

                Dim aChar As Char() = {CChar(vbTab)}

                Do
                    strLine = objReader.ReadLine()
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            aSplittedLine = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)

                            ' The exact Double comparison matches only when Val of column 0 gives
                            ' exactly dDiam, as with the diameters taken from this same table.
                            If dDiam = Val(aSplittedLine(0)) Then
                                For idx As Integer = 1 To aSplittedLine.Length - 1
                                    cCombo.Items.Add(aSplittedLine(idx))
                                Next
                                '' finito
                                Exit Do
                            Else
                                If dDiam > Val(aSplittedLine(0)) Then ' devo mostrare la precedente e avere i valori intermedi
                                    '' devo mostrare la precedente e terminare
                                    If Not aSplittedLinePrevious Is Nothing Then

                                        ' When the very first data row is already smaller than
                                        ' dDiam, nothing is remembered and the combo stays empty.
                                        For idx As Integer = 1 To aSplittedLinePrevious.Length - 1
                                            cCombo.Items.Add(aSplittedLinePrevious(idx))
                                        Next

                                    End If
                                    Exit Do
                                Else
                                    ' Only rows larger than dDiam reach this line, so the saved
                                    ' row is always the most recent one above dDiam. When every
                                    ' row is larger, the loop ends without adding anything.
                                    aSplittedLinePrevious = strLine.Split(aChar, StringSplitOptions.RemoveEmptyEntries)
                                End If
                            End If

                        End If
                    End If

                Loop While Not strLine Is Nothing

                objReader.Close()

            Catch Ex As Exception
                MessageBox.Show(Ex.ToString, "AlvaVia - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                populateComboTreadPerInches = False
            End Try

        End If

        populateComboTreadPerInches = True

    End Function

#End Region

End Module
