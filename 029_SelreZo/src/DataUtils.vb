#Region " Imports "

Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinListView

#End Region ' Imports

Module DataUtils

	''' <summary>
	''' Populates a combo with the group directory in the Profiles folder 
	''' </summary>
	Public Function populateComboGroup(cCombo As ComboBox) As Boolean

		populateComboGroup = False
		cCombo.Items.Clear()

		Try

			' The path is built by plain concatenation, so the library folder value has to end
			' with a separator.
			Dim strGroupFolder As String = GetLibraryFolder() + "Profiles\"

			If My.Computer.FileSystem.DirectoryExists(strGroupFolder) Then

				Dim infoDir As New DirectoryInfo(strGroupFolder)
				If infoDir IsNot Nothing Then
					Dim arrsubDir() As DirectoryInfo = infoDir.GetDirectories()
					For I As Integer = 0 To arrsubDir.Length - 1
						cCombo.Items.Add(arrsubDir(I).Name)
					Next
					' True even when Profiles has no subfolders; False when the folder is missing
					' or cannot be read.
					populateComboGroup = True
					Exit Function
				End If
			End If

		Catch ex As Exception
			populateComboGroup = False
			Exit Function
		End Try

	End Function

	''' <summary>
	''' Populates the listview with the files Ics and Jpg in the Profiles folder
	''' </summary>
	Public Function populateListView(cUltraLV As UltraListView, strFolder As String) As Boolean

		populateListView = False
		' A failure while clearing is ignored and the fill still goes ahead.
		If cUltraLV.Items.Count > 0 Then
			Try
				For Each oItem As UltraListViewItem In cUltraLV.Items
					Dim oImg As Drawing.Image = TryCast(oItem.Appearance.Image, Drawing.Image)
					If oImg IsNot Nothing Then oImg.Dispose()
				Next
				cUltraLV.Items.Clear()
			Catch ex As Exception
			End Try
		End If

		' Decided once per fill, before the loop; it selects which fallback preview image is used.
		Dim bVellavik As Boolean = IsICVellavik()

		Try

			Dim strGroupFolder As String = GetLibraryFolder() + "Profiles\" + strFolder
			If My.Computer.FileSystem.DirectoryExists(strGroupFolder) Then

				Dim infoDir As New DirectoryInfo(strGroupFolder)
				If infoDir IsNot Nothing Then
					Dim arrsubDir() As FileInfo = infoDir.GetFiles("*.ics")

					For I As Integer = 0 To arrsubDir.Length - 1
						Dim strTitle As String = Path.GetFileNameWithoutExtension(arrsubDir(I).Name)
						' The preview image must share the part file's name, with .jpg in place of
						' .ics, in the same folder.
						Dim strPreview As String = Path.ChangeExtension(arrsubDir(I).FullName, ".jpg")

						Dim ultraLVI As New Infragistics.Win.UltraWinListView.UltraListViewItem
						ultraLVI.Value = strTitle

						If IO.File.Exists(strPreview) Then
							Using imgFile As Drawing.Image = Drawing.Image.FromFile(strPreview)
								ultraLVI.Appearance.Image = New Drawing.Bitmap(imgFile)
							End Using
						Else
							If bVellavik Then
								ultraLVI.Appearance.Image = My.Resources.PreviewNotFoundPL
							Else
								ultraLVI.Appearance.Image = My.Resources.PreviewNotFound
							End If
						End If
						cUltraLV.Items.Add(ultraLVI)

					Next

					' True also when the folder holds no part files; False only when the folder is
					' missing or enumeration fails.
					populateListView = True
					Exit Function
				End If
			End If

		Catch ex As Exception
		End Try

	End Function

	''' <summary>
	''' Populates the combo with the Ics files in the substructure directory
	''' </summary>
	Public Function populateComboElements(cCombo As ComboBox, strFolder As String) As Boolean

		populateComboElements = False
		cCombo.Items.Clear()

		Try

			Dim strGroupFolder As String = GetLibraryFolder() + "Profiles\" + strFolder
			If My.Computer.FileSystem.DirectoryExists(strGroupFolder) Then

				Dim infoDir As New DirectoryInfo(strGroupFolder)
				If infoDir IsNot Nothing Then
					Dim arrsubDir() As FileInfo = infoDir.GetFiles("*.ics")
					For I As Integer = 0 To arrsubDir.Length - 1
						cCombo.Items.Add(Path.GetFileNameWithoutExtension(arrsubDir(I).Name))
					Next
					populateComboElements = True
					Exit Function
				End If
			End If

		Catch ex As Exception
			populateComboElements = False
			Exit Function
		End Try

	End Function

	''' <summary>
	''' Populates the combo with the Materials (GARSAVIKLib.dat)
	''' </summary>
	Public Function populateComboMaterial(ByVal strFileData As String, ByVal cCombo As ComboBox) As Boolean

		cCombo.Items.Clear()
		Dim bFound As Boolean

		If My.Computer.FileSystem.FileExists(strFileData) Then
			' regardless  file open and get info.
			Try
				Dim sr As New System.IO.StreamReader(strFileData, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {"|"c}
				Dim strLine As String
				Dim strTmp As String
				Dim strValues As String()

				strTmp = ""

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						strLine = strLine.Replace(vbTab, "")
						If strLine IsNot Nothing Then
							'check whether line starts with # (comment character)
							If Not strLine.StartsWith("#") And Not strLine.StartsWith("@") Then
								'Line is not a comment so do something with it.
								strValues = strLine.Split(SplitChar)
								' Line has correct data.
								If Not strValues(0) = "" Then
									' Do not enter empty line.
									If Not strValues(0).Trim = strTmp Then
										cCombo.Items.Add(strValues(0).Trim)
										strTmp = strValues(0).Trim
										bFound = True
									End If
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
			Catch ex As Exception
				' Items added before a read error stay in the combo while the result is False.
				bFound = False
			End Try
		End If
		' True only when at least one material name was added.
		Return bFound
	End Function

	''' <summary>
	''' Returns true if material was found.
	''' And also Pt.no an Description to be used.
	''' </summary>
	Function GetMaterialInfo(strPathMatFile As String, strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean

		If My.Computer.FileSystem.FileExists(strPathMatFile) Then
			' regardless  file open and get info.
			Try
				Dim sr As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {";"c}
				Dim strLine As String
				Dim strValues As String()

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar)
							If strValues.Length = 3 Then
								' The material name is compared exactly, without trimming or case
								' folding, and only rows with exactly three ";" fields are
								' considered.
								If strValues(0) = strMaterial Then
									strDescr = strValues(2).Trim
									strPN = strValues(1).Trim
									' found it...
									GetMaterialInfo = True
									Exit Do
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
			Catch ex As Exception
			End Try
		End If
	End Function

    ''' <summary>
    ''' Populates the grid with the names of the Titles saved in customs.
    ''' </summary>
	Public Function populateGridComboWithCustomNames(cCombo As ComboBox) As Boolean

		cCombo.Items.Clear()
		' Here the opposite convention applies: the prefs folder is joined with a leading
		' backslash.
		Dim strFile As String = GetPrefsFolder() + "\Customs\Titles.dat"
		If My.Computer.FileSystem.FileExists(strFile) Then
			' regardless  file open and get info.
			Try
				Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {vbTab}
				Dim strLine As String
				Dim strValues As String()

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar)
							' Only the first tab-separated field of each line becomes an item;
							' blank lines add empty items.
							cCombo.Items.Add(strValues(0).Trim)
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
				populateGridComboWithCustomNames = True
			Catch ex As Exception
				MessageBox.Show(ex.ToString, "SelreZo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If

	End Function

	''' <summary>
	''' Populates Combo with the data of the custom file selected (.dat)
	''' </summary>
	Public Sub populateComboItems(strTitle As String, cCombo As ComboBox)

		Dim strFile As String = GetPrefsFolder() + "\Customs\" + strTitle + ".dat"
		If My.Computer.FileSystem.FileExists(strFile) Then
			' regardless  file open and get info.
			Try
				Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.Default)
				Dim strLine As String

				' The combo is cleared only when the file exists, so a missing file leaves the
				' previous items in place.
				cCombo.Items.Clear()

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							cCombo.Items.Add(strLine.Trim)
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
			Catch ex As Exception
			End Try
		End If
	End Sub

	Public Function GetMaterialDensity(strPathMatFile As String, strMaterial As String) As Double
		If My.Computer.FileSystem.FileExists(strPathMatFile) Then
			' regardless  file open and get info.
			Try
				Dim sr As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {"|"c}
				Dim strLine As String
				Dim strValues As String()

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar)
							If strValues.Length > 1 Then
								' The first matching row wins; names are trimmed but compared
								' case-sensitively.
								If strValues(0).Trim = strMaterial Then
									' Val reads only a dot as decimal separator and stops at the
									' first character it cannot parse, so "7,85 kg" gives 7.85.
									' The result is 0 when the material is missing or the file
									' cannot be read.
									GetMaterialDensity = Val(strValues(1).Trim.Replace(",", "."))
									' found it...
									Exit Do
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
			Catch ex As Exception
			End Try
		End If
	End Function

	Function GetMaterialFiniture(strPathMatFile As String, strMaterial As String) As String
		' An empty string is returned when the material is not found or the file cannot be read.
		GetMaterialFiniture = ""
		If My.Computer.FileSystem.FileExists(strPathMatFile) Then
			' regardless  file open and get info.
			Try
				Using sr As New System.IO.StreamReader(strPathMatFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {"|"c}
				Dim strLine As String
				Dim strValues As String()

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then
						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar)
							If strValues.Length > 2 Then
								If strValues(0).Trim = strMaterial Then
									GetMaterialFiniture = strValues(2).Trim
									' found it...
									Exit Do
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
				End Using
			Catch ex As Exception
			End Try
		End If
	End Function

	''' <summary>
	''' Extracts the Pt.no and Description according to the structure and component selected.
	''' </summary>
	Public Function GetPartNumberAndDescription(strFolderName As String, strCompName As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
		' Rows of a group must sit together in this file: once a group's rows have started, the
		' first row of another group ends the search.
		Dim strFile As String = GetLibraryFolder() + "Profiles\GARSAVIKLib_BOM.ini"
		Dim bFound As Boolean
		If My.Computer.FileSystem.FileExists(strFile) Then
			' regardless  file open and get info.
			Try
				Using sr As New System.IO.StreamReader(strFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {";"c}
				Dim strLine As String
				Dim strValues As String()
				bFound = False

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then

						' Tabs are removed from the whole line, including inside values, before
						' the split.
						strLine = strLine.Replace(vbTab, "")

						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar, StringSplitOptions.RemoveEmptyEntries)

							' Line has correct data.
							If strValues.Length >= 2 Then
								' Folder and component names are matched case-insensitively here,
								' unlike the material lookups.
								If strValues(0).Trim.ToUpper = strFolderName.ToUpper Then
									bFound = True
									' belongs to same Root folder (GROUP).
									If (strValues(1).Trim.ToUpper = strCompName.ToUpper Or strValues(1).Trim.ToUpper = "<DEFAULT>") AndAlso strValues.Length >= 4 Then
										strDescr = strValues(3).Trim
										strPN = strValues(2).Trim
										GetPartNumberAndDescription = True
									End If
								Else
									If bFound Then
										'entry not found...completed Group...exit
										Exit Do
									End If
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()
				End Using
			Catch ex As Exception
				MessageBox.Show(ex.ToString, "SelreZo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If

	End Function

	''' <summary>
	''' Reads the file custom defined and populates the data array with the values.
	''' </summary>
	Public Function GetCustomDefined(strFolderName As String, strComponent As String, ByRef tCustoms() As tCustomData, iStartIndex As Integer) As Boolean
		Dim strFile As String = GetLibraryFolder() + "Profiles\GARSAVIKLib_BOM.ini"
		Dim bFound As Boolean
		If My.Computer.FileSystem.FileExists(strFile) Then
			' regardless  file open and get info.
			Dim strFileCustom As String = ""
			Try
				Dim sr As New System.IO.StreamReader(strFile, System.Text.Encoding.Default)
				Dim SplitChar As Char() = {";"c}
				Dim strLine As String
				Dim strValues As String()
				bFound = False

				' do Read loop till end 
				Do
					strLine = sr.ReadLine
					If strLine IsNot Nothing Then

						strLine = strLine.Replace(vbTab, "")

						'check whether line starts with # (comment character)
						If Not strLine.StartsWith("#") Then
							'Line is not a comment so do something with it.
							strValues = strLine.Split(SplitChar, StringSplitOptions.RemoveEmptyEntries)

							' Line has correct data.
							If strValues.Length >= 3 Then
								If strValues(0).Trim.ToUpper = strFolderName.ToUpper Then
									bFound = True
									' belongs to same Root folder (GROUP).
									If strValues(1).Trim.ToUpper = strComponent.ToUpper Or strValues(1).Trim.ToUpper = "<DEFAULT>" Then
										' The custom file name is the fifth field and is read only
										' when a row has at least five non-empty fields; as above,
										' the last matching row wins.
										If strValues.Length > 4 Then
											strFileCustom = strValues(4).Trim
										End If
									End If
								Else
									If bFound Then
										'entry not found...completed Group...exit
										Exit Do
									End If
								End If
							End If
						End If
					End If
				Loop Until strLine Is Nothing
				' close file
				sr.Close()

				' Read Data From File and populate Array.
				If Not strFileCustom = "" Then
					' The custom file name is relative to the Profiles folder.
					If My.Computer.FileSystem.FileExists(GetLibraryFolder() + "Profiles\" + strFileCustom) Then
						sr = New System.IO.StreamReader(GetLibraryFolder() + "Profiles\" + strFileCustom, System.Text.Encoding.Default)
						Using sr
						SplitChar = {"="c}
						Do
							strLine = sr.ReadLine
							If strLine IsNot Nothing Then

								strLine = strLine.Replace(vbTab, "")

								'check whether line starts with # (comment character)
								If Not strLine.StartsWith("#") Then
									'Line is not a comment so do something with it.
									strValues = strLine.Split(SplitChar, StringSplitOptions.RemoveEmptyEntries)

									' Line has correct data.
									If strValues.Length > 1 Then

										' Resize the array if we need more space.
										If iStartIndex = tCustoms.Length - 1 Then
											Array.Resize(tCustoms, iStartIndex + 10)
										End If

										If Not tCustoms(iStartIndex).strTitle = strValues(0).Trim Then
											tCustoms(iStartIndex).strTitle = strValues(0).Trim
											tCustoms(iStartIndex).strValue = strValues(1).Trim
										End If
										iStartIndex += 1
										' The result is True only when at least one key/value line
										' was read; otherwise it stays False.
										GetCustomDefined = True
									End If
								End If
							End If
						Loop Until strLine Is Nothing
						' close file
						sr.Close()
						End Using

					End If
				End If

			Catch ex As Exception
				MessageBox.Show(ex.ToString, "SelreZo - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End If

	End Function
 End Module
