' Reads pipe-delimited text tables of spur, rack, bevel, sprocket, pulley, flange and material
' data and turns them into combo box items or ByRef dimension values. Most readers make the same
' pass: they open the file with the default encoding and read lines until ReadLine returns
' Nothing. Along the way they skip lines beginning with '#', strip tabs, split on '|' and parse
' numbers with Val. The populate functions fill a ComboBox, and the Get functions stop at the
' first row whose key fields match and return True only then. Paths are either passed in by the
' caller or built under the folders returned by GetNormeFolder or GetPrefsFolder.
Option Explicit On
Imports IPROMain
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.DocumentData
Imports System.IO
Friend Module DataUtils

	''' <summary>
	''' Populate the combo with the spur type data
	''' </summary>
	Public Function populateComboSpurType(ByVal cCombo As ComboBox) As Boolean
		' Clearing happens before the file check, so a missing or unreadable table leaves the
		' combo empty and the function returns False.
		cCombo.Items.Clear()
		Dim bRet As Boolean
		' The root gets a trailing backslash only when it lacks one, so a root "X" and a root "X\"
		' both lead to "X\Norme\Gears\Spurs\Main_Spurs.ini".
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the file
		Dim strFilePath As String = strRoot & "Norme\Gears\Spurs\Main_Spurs.ini"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				' Files without a byte order mark are decoded with the system default code page
				' rather than UTF-8.
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						' Trimming before the '#' test means indented comment lines are skipped as
						' well.
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							' Tabs are removed from the whole row, not only around separators, so
							' the file may align columns with tabs, but a tab inside a field value
							' disappears.
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Only rows with exactly five fields become items. A blank line splits
							' into one empty field and a row with a trailing '|' splits into six,
							' so both are ignored silently; "a|b|c|d|1.5" gives five.
							If (objFields.Length = 5) Then
								' The constructor receives field 1 before field 0. Field 4 goes
								' through Val, which reads a leading number with a period as the
								' decimal separator and yields 0 for non-numeric text.
								cCombo.Items.Add(New NormativeDataSpur(objFields(1), objFields(0), objFields(2), objFields(3), Val(objFields(4))))
								' bRet turns True on the first added row and stays True; reading
								' still continues to the end of the file.
								bRet = True
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				' Items added before an exception stay in the combo while the function reports
				' False.
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the racks type data
	''' </summary>
	Public Function populateComboRackType(ByVal cCombo As ComboBox) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the file
		Dim strFilePath As String = strRoot & "Norme\Gears\Racks\Main_Racks.ini"
		' The rack table has the same five-field layout as the spur table, read from the Racks
		' folder instead.
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							If (objFields.Length = 5) Then
								' Arguments follow the spur order: field 1, field 0, fields 2 and
								' 3 as text, and field 4 as a number.
								cCombo.Items.Add(New NormativeDataRack(objFields(1), objFields(0), objFields(2), objFields(3), Val(objFields(4))))
								bRet = True
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the bevel type data
	''' </summary>
	Public Function populateComboBevelType(ByVal cCombo As ComboBox) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the file
		Dim strFilePath As String = strRoot & "Norme\Gears\Bevels\Main_Bevels.ini"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Bevel rows need exactly six fields; five-field rows in this file are
							' ignored.
							If (objFields.Length = 6) Then
								' CInt after Val rounds a fractional value to the nearest integer
								' with halves going to the even neighbour, so "2.5" gives 2 and
								' "3.5" gives 4.
								cCombo.Items.Add(New NormativeDataBevel(objFields(1), objFields(0), objFields(2), objFields(3), Val(objFields(4)), CInt(Val(objFields(5)))))
								bRet = True
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Reads eleven-field sprocket rows from a path supplied by the caller and keeps only rows
	''' whose last field equals iNumCorone.
	''' </summary>
	Public Function populateComboSprocketType(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal iNumCorone As Integer) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							If (objFields.Length = 11) Then
								' Field 10 is both the filter and the last constructor argument,
								' so every added item carries the requested value. For example,
								' with iNumCorone 2, a row ending in "|2" is added and a row
								' ending in "|1" is skipped.
								If (iNumCorone = Val(objFields(10))) Then
									cCombo.Items.Add(New NormativeDataSprocket(objFields(1), objFields(0), objFields(2), objFields(3), Val(objFields(4)), Val(objFields(5)), Val(objFields(6)), Val(objFields(7)), Val(objFields(8)), Val(objFields(9)), Val(objFields(10))))
									' True means at least one row passed the filter; a file whose
									' valid rows all carry other values still returns False.
									bRet = True
								End If
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the pulley family
	''' </summary>
	Public Function populateComboPulleyFamily(ByVal cCombo As ComboBox) As Boolean
		Dim bRet As Boolean
		cCombo.Items.Clear()
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the folder
		Dim strPath As String = strRoot & "Norme\Gears\Pulleys\"
		' The families are the names of the immediate subfolders of Norme\Gears\Pulleys; files
		' lying directly in that folder are not listed.
		If (My.Computer.FileSystem.DirectoryExists(strPath)) Then
			Dim objRoot As New DirectoryInfo(strPath)
			If Not (objRoot Is Nothing) Then
				Try
					' Names are added in the order the file system returns them, without sorting.
					Dim objDirs() As DirectoryInfo = objRoot.GetDirectories()
					Dim objCurrentDir As DirectoryInfo
					Dim strName As String
					For i As Integer = 0 To objDirs.Length - 1
						objCurrentDir = objDirs(i)
						strName = objCurrentDir.Name
						' Each name listed here fits the strFamily argument of
						' populateComboPulleyType, which builds its path from the same Pulleys
						' folder plus the family name.
						cCombo.Items.Add(strName) : bRet = True
					Next
				Catch ex As Exception
					bRet = False
				End Try
			End If
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the pulley type data
	''' </summary>
	Public Function populateComboPulleyType(ByVal cCombo As ComboBox, ByVal strFamily As String) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the file
		Dim strFilePath As String = strRoot & "Norme\Gears\Pulleys\" & strFamily & "\Main_Pulleys.ini"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Pulley rows use the same five-field layout and argument order as
							' spur rows.
							If (objFields.Length = 5) Then
								cCombo.Items.Add(New NormativeDataPulley(objFields(1), objFields(0), objFields(2), objFields(3), Val(objFields(4))))
								bRet = True
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the Rate Bevel Gear numerator
	''' </summary>
	Public Function populateComboBevelRate(ByVal cCombo As ComboBox, ByVal strPathFile As String) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Rate rows need exactly three fields: field 1 and field 0 as text, in
							' that order, then field 2 as a number.
							If (objFields.Length = 3) Then
								cCombo.Items.Add(New DimRatioBevel(objFields(1), objFields(0), Val(objFields(2))))
								bRet = True
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the passed file - Accept only a constant field
	''' </summary>
	Public Function populateCombo(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal iFieldIndex As Integer, ByRef iUnit As ICUnit) As Boolean
		' iUnit is reset to millimetres on every call, so a missing file or a file without a
		' <UNIT> line reports millimetres.
		iUnit = ICUnit.UNIT_MILLIMETERS
		cCombo.Items.Clear()
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						' The <UNIT> test runs before the comment test. A later <UNIT> line
						' overrides an earlier one, and the unit applies to the whole file
						' wherever it appears.
						If (objRow.StartsWith("<UNIT>")) Then
							'Check Unit
							Dim strU As String
							' For example, "<UNIT> INCHES" leaves " INCHES", which trims to
							' "INCHES" and sets UNIT_INCHES; an unknown word leaves iUnit at its
							' previous value.
							strU = objRow.Replace("<UNIT>", "")
							If (strU.Trim = "INCHES") Then
								iUnit = ICUnit.UNIT_INCHES
							ElseIf (strU.Trim = "MILLIMETERS" Or strU.Trim = "MM") Then
								iUnit = ICUnit.UNIT_MILLIMETERS
							ElseIf (strU.Trim = "FEET") Then
								iUnit = ICUnit.UNIT_FEET
							End If
						ElseIf (Not (objRow.StartsWith("#")) And (Not (objRow.StartsWith("<")))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Dim strD As String = ""
							' This inner Try covers rows with fewer than iFieldIndex+1 fields: the
							' index exception is swallowed and only that row is skipped.
							Try
								strD = objFields(iFieldIndex).Trim
								If (strD <> "") Then
									' FindStringExact returns -1 when no item has that text, so
									' each distinct value appears once, in first-seen order.
									' Column values 10, 12, 10 give the items 10 and 12.
									If (cCombo.FindStringExact(strD) < 0) Then
										cCombo.Items.Add(strD)
										bRet = True
									End If
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the Z
	''' </summary>
	Public Function populateComboZ(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal dblM As Double) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' The key is an exact Double comparison of Val(field 0) with dblM,
								' so dblM must equal the number parsed from the file text; row
								' "1.5|20" with dblM 1.5 adds "20". A blank line parses as 0, so
								' with dblM 0 it matches, and the missing field 1 throws into the
								' empty catch.
								If (Val(objFields(0)) = dblM) Then
									' Field 1 is added as trimmed text, not parsed, and duplicates
									' are kept.
									cCombo.Items.Add(objFields(1).Trim)
									bRet = True
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the Rack Dimension
	''' </summary>
	Public Function populateComboRackDim(ByVal cCombo As ComboBox, ByVal strPathFile As String, ByVal dblM As Double) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' The key is the same as in populateComboZ; each matching row adds
								' a DimDataRack built from fields 1 and 2 as numbers, so several
								' rows for one key give several entries.
								If (Val(objFields(0)) = dblM) Then
									cCombo.Items.Add(New DimDataRack(Val(objFields(1)), Val(objFields(2))))
									bRet = True
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Retrieve gear spur dimensions
	''' </summary>
	Public Function GetSpurDimensions(ByVal strPathFile As String, ByVal dM As Double, ByVal dZ As Double, ByRef dblD1 As Double, ByRef dblDM As Double, ByRef dblB As Double, ByRef dblA As Double) As Boolean
		' bRet starts False, and the ByRef outputs keep the caller's values unless a row matches.
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' The first row with field 0 equal to dM and field 1 equal to dZ
								' wins, and later rows are never read.
								If (Val(objFields(0)) = dM And Val(objFields(1)) = dZ) Then
									' If a matching row has fewer than six fields, outputs before
									' the missing field are overwritten, the catch leaves bRet
									' False and the search goes on with the next row.
									dblD1 = Val(objFields(2))
									dblDM = Val(objFields(3))
									dblB = Val(objFields(4))
									dblA = Val(objFields(5))
									bRet = True
									' Exit Do leaves the loop but still reaches objReader.Close
									' below.
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Retrieve Racks Spur dimensions
	''' </summary>
	''' <param name="strPathFile"></param>
	''' <param name="dM"></param>
	''' <param name="dB"></param>
	''' <param name="dH"></param>
	Public Function GetRackDimensions(ByVal strPathFile As String, ByVal dM As Double, ByVal dB As Double, ByVal dH As Double, ByRef dHo As Double) As Boolean
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' All three keys in fields 0 to 2 must equal dM, dB and dH
								' exactly; only field 3 is returned, in dHo.
								If (Val(objFields(0)) = dM And Val(objFields(1)) = dB And Val(objFields(2)) = dH) Then
									dHo = Val(objFields(3))
									bRet = True
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Retrieve gear bevel dimensions
	''' </summary>
	Public Function GetBevelDimensions(ByVal strPathFile As String, ByVal dblM As Double, ByVal dblZ As Double, ByRef d1 As Double, ByRef d2 As Double, ByRef d3 As Double, ByRef d4 As Double, ByRef d5 As Double, ByRef d6 As Double, ByRef d7 As Double, ByRef d8 As Double, ByRef d9 As Double) As Boolean
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' A match on fields 0 and 1 fills the nine outputs from fields 2
								' to 10 in order, so a matching row needs eleven fields to return
								' True.
								If (Val(objFields(0)) = dblM And Val(objFields(1)) = dblZ) Then
									d1 = Val(objFields(2))
									d2 = Val(objFields(3))
									d3 = Val(objFields(4))
									d4 = Val(objFields(5))
									d5 = Val(objFields(6))
									d6 = Val(objFields(7))
									d7 = Val(objFields(8))
									d8 = Val(objFields(9))
									d9 = Val(objFields(10))
									bRet = True
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Retrieve gear sprocket dimensions
	''' </summary>
	Public Function GetSprocketDimensions(ByVal strPathFile As String, ByVal dblZ As Double, ByRef dblDe As Double, ByRef dblDP As Double, ByRef dblD1 As Double, ByRef dblDm As Double, ByRef dblA As Double, ByRef dblLCava As Double, ByRef dblPCava As Double, ByRef dblDVite As Double) As Boolean
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' Sprocket rows are keyed on field 0 alone.
								If (Val(objFields(0)) = dblZ) Then
									' Fields 1 to 3 are required: a matching row with fewer than
									' four fields throws here, the per-row catch skips it and the
									' search continues.
									dblDe = Val(objFields(1))
									dblDP = Val(objFields(2))
									dblD1 = Val(objFields(3))
									' Fields 4 to 8 are optional, and the inner catch stops at the
									' first missing one. A matching six-field row sets dblDm and
									' dblA, leaves dblLCava, dblPCava and dblDVite as the caller
									' passed them, and still returns True.
									Try
										dblDm = Val(objFields(4))
										dblA = Val(objFields(5))
										dblLCava = Val(objFields(6))
										dblPCava = Val(objFields(7))
										dblDVite = Val(objFields(8))
									Catch ex As Exception
									End Try
									bRet = True
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Retrieve pulley dimensions
	''' </summary>
	Public Function GetPulleyDimensions(ByVal strPathFile As String, ByVal dblZ As Double, ByRef dDP As Double, ByRef dDe As Double, ByRef dDf As Double, ByRef dDm As Double, ByRef dDi As Double, ByRef dF As Double, ByRef dL As Double, ByRef dD As Double, ByRef iFln As Integer, ByRef dDens As Double) As Boolean
		Dim bRet As Boolean
		'Test if we can read the file
		If (My.Computer.FileSystem.FileExists(strPathFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' Pulley rows are keyed on field 0 and need eleven fields for a
								' match to return True.
								If (Val(objFields(0)) = dblZ) Then
									dDP = Val(objFields(1))
									dDe = Val(objFields(2))
									dDf = Val(objFields(3))
									dDm = Val(objFields(4))
									dDi = Val(objFields(5))
									dF = Val(objFields(6))
									dL = Val(objFields(7))
									dD = Val(objFields(8))
									' Val then CInt rounds, so "4" gives 4 and "4.6" gives 5.
									iFln = CInt(Val(objFields(9)))
									dDens = Val(objFields(10))
									bRet = True
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Looks up one flange row by number in FlangesPulleys.uni under the Norme folder and returns
	''' fields 1 to 4 through the ByRef arguments.
	''' </summary>
	Public Function getFlangesDimensions(ByVal iNumFlangia As Integer, ByRef dE As Double, ByRef dI As Double, ByRef dM As Double, ByRef dTh As Double) As Boolean
		Dim bRet As Boolean
		Dim strRoot As String = GetNormeFolder()
		If Not (strRoot.EndsWith("\")) Then strRoot = strRoot & "\"
		'Test if we can read the file
		Dim strFilePath As String = strRoot & "Norme\Gears\Pulleys\FlangesPulleys.uni"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						objRow = objRow.Trim
						If (Not (objRow.StartsWith("#"))) Then
							objRow = objRow.Replace(Chr(9), "")
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							Try
								' The Integer key is widened to Double for the comparison, so a
								' file key of "3" or "3.0" matches 3, while "3.5" matches nothing.
								If (Val(objFields(0)) = iNumFlangia) Then
									dE = Val(objFields(1))
									dI = Val(objFields(2))
									dM = Val(objFields(3))
									dTh = Val(objFields(4))
									bRet = True
									Exit Do
								End If
							Catch ex As Exception
							End Try
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the available materials in readfiles data
	''' </summary>
	Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		If (My.Computer.FileSystem.FileExists(strFileData)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Dim strContent As String = ""
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						' Tabs are stripped but the row is not trimmed, so a comment line that
						' starts with spaces is not treated as a comment.
						objRow = objRow.Replace(Chr(9), "")
						If (Not (objRow Is Nothing)) Then
							If (Not (objRow.StartsWith("#"))) Then
								objFields = objRow.Split(splitterRow, StringSplitOptions.None)
								' The material name is field 0; a row without any '|' is a single
								' field and still counts.
								If (objFields(0) <> "") Then
									' Only the last added name is compared, so duplicates are
									' dropped only when they are consecutive: names A, A, B, A
									' give A, B, A.
									If (objFields(0).Trim() <> strContent) Then
										cCombo.Items.Add(objFields(0).Trim())
										strContent = objFields(0).Trim()
										bRet = True
									End If
								End If
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				bRet = False
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the available custom names in readfiles data 
	''' DO NOT call OverRide method
	''' </summary>
	Public Function populateGridComboWithCustomNames(ByVal cCombo As ComboBox) As Boolean
		cCombo.Items.Clear()
		Dim bRet As Boolean
		' A backslash is appended to the preferences folder without checking for one already
		' there.
		Dim strFilePath As String = GetPrefsFolder() & "\Customs\Titles.dat"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				' This file splits on tab rather than '|', and tabs are not stripped first; the
				' first tab-separated column is the name.
				Dim splitterRow() As Char = {Chr(9)}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						If (Not (objRow.StartsWith("#"))) Then
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Every non-comment line adds an entry, and a blank line adds an empty
							' string.
							cCombo.Items.Add(objFields(0).Trim())
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
				' Read errors are shown to the user in a message box rather than swallowed.
				MessageBox.Show(ex.ToString, "IPROGears - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If
		Return bRet
	End Function

	''' <summary>
	''' Populate the combo with the available items by customs list name
	''' </summary>
	Public Sub populateComboItems(ByVal strTitle As String, ByVal cCombo As ComboBox)
		' strTitle names a .dat file in the same Customs folder as Titles.dat, so a name listed by
		' populateGridComboWithCustomNames fits here.
		Dim strFilePath As String = GetPrefsFolder() & "\Customs\" & strTitle & ".dat"
		If (My.Computer.FileSystem.FileExists(strFilePath)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strFilePath, System.Text.Encoding.Default)
				Dim strRow As String
				' The combo is cleared only after the file has been opened, so a missing file
				' leaves the previous items in place.
				cCombo.Items.Clear()
				Do
					strRow = objReader.ReadLine
					If (Not (strRow Is Nothing)) Then
						If (Not (strRow.StartsWith("#"))) Then
							' Each whole line becomes one trimmed item, with no splitting and no
							' removal of duplicates.
							cCombo.Items.Add(strRow.Trim)
						End If
					End If
				Loop Until (strRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
			End Try
		End If
	End Sub


	''' <summary>
	''' Get the material density for the special material specified in 
	''' a single material file density
	''' </summary>
	Public Function GetMaterialDensity(ByVal strPathMatFile As String, ByVal strMaterial As String) As Double
		' The function returns 0 when the file is missing, the material is absent or reading
		' fails, so callers cannot tell those cases from a stored density of 0.
		Dim dRet As Double
		If (My.Computer.FileSystem.FileExists(strPathMatFile)) Then
			Try
				Dim objReader As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
				Dim objRow As String
				Dim objFields() As String
				Dim splitterRow() As Char = {"|"}
				Do
					objRow = objReader.ReadLine
					If (Not (objRow Is Nothing)) Then
						If (Not (objRow.StartsWith("#"))) Then
							objFields = objRow.Split(splitterRow, StringSplitOptions.None)
							' Rows need at least two fields; shorter rows are skipped before the
							' name test.
							If (objFields.Length > 1) Then
								' The name must match exactly after trimming field 0, with case
								' taken into account.
								If (objFields(0).Trim = strMaterial) Then
									' Commas become periods because Val only accepts a period as
									' the decimal separator: "7,85" would read as 7, but after the
									' replacement it reads as 7.85.
									dRet = Val(objFields(1).Trim.Replace(",", "."))
									Exit Do
								End If
							End If
						End If
					End If
				Loop Until (objRow Is Nothing)
				objReader.Close()
			Catch ex As Exception
			End Try
		End If
		Return dRet
	End Function

End Module
